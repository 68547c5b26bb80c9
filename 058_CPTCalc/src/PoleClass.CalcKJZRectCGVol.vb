' Works out the over-height volume of a rectangular frame column and writes its formula text,
' numeric result, remark and characteristic into calcResult. The height comes from the column's
' top and bottom, or from its absolute heights when IsHaveCTDownPiller holds. Rule tags in arrRule
' decide which neighbouring element collections are loaded into a PoleVolInterElem. The code then
' takes one of three paths. A 吊杆 rule gets its own simple formula, 图形拆分 mode is handed to
' CalcKJZSplitCGVol, and otherwise the part above the CGCondition threshold is computed either by
' solid subtraction or by section area times height. Lengths are in millimetres and volumes are
' reported in cubic metres by dividing by 1000 three times.
Imports Autodesk.Revit.DB
Imports BaseControlLib.ControlUtil
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports RevitLib

Partial Public Class PoleClass : Inherits BaseGraphy

    ''' <summary>
    ''' 计算框架柱矩形类型的工程量
    ''' </summary>
    Private Sub CalcKJZRectCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double,
                                 ByVal arrRule As ArrayList, ByVal CGVolMethod As CalcMethod,
                                 ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
                                 ByVal curXGAreaObj As GraphicsBlock, ByVal thickestBoardPly As Double,
                                 ByRef calcResult As CalcResult, ByVal countItem As String,
                                 ByVal characteristic As String)

        '----------------------------------
        '计算超高
        Dim cgHeight As Integer = upheight - zcDownHeight '使用超高计算的高度
        ' The default height is the column's top minus zcDownHeight. When this check holds, the
        ' height is replaced by the absolute top minus the absolute bottom that
        ' GetPoleAbsoluteUDHeight reads back into upHeight1 and downHeight1.
        If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
            Dim upHeight1 As Integer = 0, downHeight1 As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, upHeight1, downHeight1)
            cgHeight = upHeight1 - downHeight1

        End If

        ' Everything below runs only for modes other than 浇筑体积; in that mode calcResult is left
        ' exactly as it came in.
        If CGVolMethod.mode <> "浇筑体积" Then

            '----------------------------------
            '计算超高
            GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

            '图形类型
            Dim PoleVolInter As New PoleVolInterElem()
            Dim pCADObj As GraphicsBlock = Nothing
            Dim interXGVol As Double = 0
            Dim calcXG As Boolean = False '是否含镶贴（保温）
            Dim calcByGraphy As Boolean = False '以图形计算
            Dim boardTakeingUp As Double = 0
            ' YZTK gathers deduction details from GetPoleWallVolume, GetPoleBoardAverPly,
            ' GetPoleSubVol or the split path, and all of it is handed to
            ' GetDedectionsCheckContent at the end.
            Dim YZTK As Collection = New Collection()
            ' The threshold is subtracted from the height later, so only the part of the column
            ' above CGCondition is measured.
            Dim CgHeightQD As Double = CGCondition
            Dim calcByCGHeight As Boolean = True
            If CGVolMethod.mode = "浇筑体积" Then
                CgHeightQD = 0
                calcByCGHeight = False
            End If

            ' Each rule tag fills one collection on PoleVolInter. calcXG becomes True when a
            ' filtered collection is non-empty, and that later selects the solid-subtraction
            ' method. A null or empty arrRule leaves every collection unset and calcXG False.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
    
                ' The decoration rule is the only one that sets calcByGraphy and pCADObj. pCADObj
                ' later supplies the decoration area that is subtracted from the section in the
                ' area-based method.
                If arrRule.Contains("装饰") Then
                    calcByGraphy = True '属性条件的满足采用图形计算工程量的方法
                    pCADObj = curXGAreaObj
                    PoleVolInter.colInterXG = FilterIntersectElement(curEle, colXG, True)
                    ' isNotStanderXG forces calcXG to True even when no decoration elements
                    ' intersect the column.
                    If isNotStanderXG OrElse (Not PoleVolInter.colInterXG Is Nothing AndAlso PoleVolInter.colInterXG.Count > 0) Then
                        calcXG = True
                    End If
                End If

                If arrRule.Contains("镶贴") Then
                    PoleVolInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not PoleVolInter.colInterZM Is Nothing AndAlso PoleVolInter.colInterZM.Count > 0 _
                        Then calcXG = True
                End If

                If arrRule.Contains("找平") Then
                    PoleVolInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not PoleVolInter.colInterZD Is Nothing AndAlso PoleVolInter.colInterZD.Count > 0 _
                Then calcXG = True
                End If

                ' Only the 吊杆 branch reads boardTakeingUp. The area-based method uses
                ' colInterBoard to get an average board thickness instead.
                If arrRule.Contains("贴板") Then
                    PoleVolInter.colInterBoard = colFloor
                    boardTakeingUp = thickestBoardPly

                End If

                If arrRule.Contains("明龙骨") Then
                    PoleVolInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not PoleVolInter.colInterMTJ Is Nothing AndAlso PoleVolInter.colInterMTJ.Count > 0 _
                        Then calcXG = True
                End If

                If arrRule.Contains("吊棚") OrElse arrRule.Contains("吊杆") Then
                    PoleVolInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not PoleVolInter.colInterDLJC Is Nothing AndAlso PoleVolInter.colInterDLJC.Count > 0 _
                        Then calcXG = True
                End If

                If arrRule.Contains("基层板") Then
                    PoleVolInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If Not PoleVolInter.colInterJSJ Is Nothing AndAlso PoleVolInter.colInterJSJ.Count > 0 _
                Then calcXG = True
                End If

                If arrRule.Contains("基层龙骨") Then
                    PoleVolInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not PoleVolInter.colInterJCL Is Nothing AndAlso PoleVolInter.colInterJCL.Count > 0 _
                Then calcXG = True
                End If

                If arrRule.Contains("填充") OrElse arrRule.Contains("面板") Then
                    PoleVolInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If Not PoleVolInter.colInterTXJC Is Nothing AndAlso PoleVolInter.colInterTXJC.Count > 0 _
                            Then calcXG = True
                End If

                If arrRule.Contains("设备盒") Then
                    PoleVolInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If Not PoleVolInter.colInterSBJC Is Nothing AndAlso PoleVolInter.colInterSBJC.Count > 0 _
Then calcXG = True
                End If

                ' The air-layer, hidden-board, hidden-keel and hidden-angle collections are
                ' assigned whole without filtering, and they never set calcXG.
                If arrRule.Contains("空气分布层") Then
                    PoleVolInter.colInterPole = colKQPole1
                End If

                If arrRule.Contains("隐藏板") Then
                    PoleVolInter.colInterYZZ = colYZZ
                End If

                If arrRule.Contains("隐藏龙骨") Then
                    PoleVolInter.colInterYZL = colYZL
                End If

                If arrRule.Contains("隐藏边框") Then
                    ' Both the 隐藏边框 and 隐藏槽形龙骨 rules feed the same colInterYZQ collection.
                    CopyCollection(colYZQ, PoleVolInter.colInterYZQ)
                End If

                If arrRule.Contains("隐藏槽形龙骨") Then
                    CopyCollection(colYZNEQ, PoleVolInter.colInterYZQ)
                End If

                If arrRule.Contains("隐藏角铁") Then
                    PoleVolInter.colInterYZB = colYZB
                End If

                ' These last three hidden collections are also assigned unfiltered, but unlike the
                ' others a non-empty one does set calcXG.
                If arrRule.Contains("隐藏异形边框") Then
                    PoleVolInter.colInterYZYTB = colYZYTB
                    If Not PoleVolInter.colInterYZYTB Is Nothing AndAlso PoleVolInter.colInterYZYTB.Count > 0 _
                       Then calcXG = True
                End If

                If arrRule.Contains("隐藏圆角边框") Then
                    PoleVolInter.colInterYZKTB = colYZKTB
                    If Not PoleVolInter.colInterYZKTB Is Nothing AndAlso PoleVolInter.colInterYZKTB.Count > 0 _
                           Then calcXG = True
                End If

                If arrRule.Contains("隐藏龙头") Then
                    PoleVolInter.colInterYZLT = colYZLT
                    If Not PoleVolInter.colInterYZLT Is Nothing AndAlso PoleVolInter.colInterYZLT.Count > 0 _
                              Then calcXG = True
                End If

            End If

            ' addfloor stays 0 unless GetAddfloor assigns it. In that case any 图形拆分 multiplication
            ' below turns the result into 0.
            Dim addfloor As Integer = 0
            ' The 吊杆 branch does not test the threshold and returns after its own check content.
            If curCalcRuleName.Contains("吊杆") Then
                ' The floor count is computed only when zcHeight is positive and ZJCCondition is
                ' positive. The remark gets GetAddfloor's text, and the characteristic is rebuilt
                ' from the characteristic argument rather than appended.
                If zcHeight > 0 AndAlso ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor) & ";"
                    calcResult.characteristic = characteristic & "浇筑超高：" & addfloor & "层"
                End If

                calcResult.formula = "柱的长度*宽度*高度=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(cgHeight / 1000) & "-" & CTDbl(boardTakeingUp / 1000) & ")"
                ' The volume is length × width × (height − thickest board), in cubic metres. For
                ' example, 600 × 500 × (1200 − 100) / 10⁹ = 0.33.
                calcResult.result = xVal * yVal * (cgHeight - boardTakeingUp) / 1000 / 1000 / 1000
                ' In split mode the single-layer volume is multiplied by the number of added
                ' floors, and the formula text is wrapped in brackets to match.
                If CGSplitMethod.mode = "图形拆分" Then
                    calcResult.formula = "（" & calcResult.formula & "）*" & addfloor
                    calcResult.result *= addfloor
                End If

                GetDedectionsCheckContent(curEle, YZTK, MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            ElseIf CGVolMethod.mode = "图形拆分" Then

                '拆分计算
                CalcKJZSplitCGVol(elem, cursolid, zcHeight, calcXG, calcByGraphy, PoleVolInter, CGVolMethod, CGAddFloorMethod, CGSplitMethod, pCADObj, calcResult, countItem, characteristic)
                ' CalcKJZSplitCGVol does all the work for split mode, including its own result and
                ' deduction handling, so this path skips the shared check at the end.
                Return

            End If
            ' A column no taller than the threshold gets no formula or result here, yet still
            ' reaches the deduction check below.
            If zcHeight > CGCondition Then
                '直接计算
                If ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addfloor) & ";"
                    calcResult.characteristic = characteristic & "浇筑超高：" & addfloor & "层"
                End If

                ' With intersecting finishes present, or with a generic model, the volume comes
                ' from solid subtraction. Otherwise it comes from the gross section area times the
                ' net height.
                If calcXG OrElse isGenericModel = True Then
                    Dim solidTemp As Solid = cursolid
                    If CGVolMethod.mode = "图形拆分" Then
                        '开始实体截取
                        Dim pl As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        solidTemp = BooleanOperationsUtils.CutWithHalfSpace(cursolid, pl)
                    End If
                    ' GetPoleSubVol measures each kind of intersecting element against the solid
                    ' and returns the volumes in cubic millimetres, which is why each one is
                    ' divided by 1000 three times.
                    Dim SubMtlVol As PoleVolInfo = GetPoleSubVol(solidTemp, calcByGraphy, PoleVolInter, YZTK, countItem)
                    calcResult.formula = "柱的长度*宽度*高度-隐藏封板-隐藏龙骨-隐藏组缝-隐藏三角条-隐藏边框-隐藏槽型龙骨-隐藏角铁-隐藏异形边框-隐藏圆角边框-隐藏龙头-明龙骨-吊顶基层-吊棚镙栓-吊棚-基层板-基层龙骨-填充-设备盒-装饰-镶贴-结构梁-结构吊杆-找平-贴板-板块-超高" &
                                           "=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*(" & CTDbl(cgHeight / 1000) & "-" & CTDbl(CgHeightQD / 1000) &
                                            ")-" & CTDbl(SubMtlVol.InterYZZVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterYZLVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterYZQVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterYZNEQVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterYZBVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterYZYTBVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterYZKTBVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterYZLTVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterXGVol / 1000 / 1000 / 1000) &
                                             "-" & CTDbl(SubMtlVol.InterMTJVol / 1000 / 1000 / 1000) &
                                             "-" & CTDbl(SubMtlVol.InterDLJCVol / 1000 / 1000 / 1000) &
                                               "-" & CTDbl(SubMtlVol.InterZDVol / 1000 / 1000 / 1000) &
                                               "-" & CTDbl(SubMtlVol.InterJSJVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterJCLVol / 1000 / 1000 / 1000) &
                                               "-" & CTDbl(SubMtlVol.InterTXJCVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterSBJCVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterZMVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterPoleVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterTWallVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterGirderVol / 1000 / 1000 / 1000) &
                                            "-" & CTDbl(SubMtlVol.InterRFQGirderVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterBoardVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(SubMtlVol.InterMCDVol / 1000 / 1000 / 1000) &
                                                             "-" & CTDbl(SubMtlVol.InterQLVol / 1000 / 1000 / 1000)

                    ' Gross volume above the threshold minus every intersected volume. For
                    ' example, 600 × 500 × (4500 − 3600) / 10⁹ = 0.27 m³, before deductions.
                    calcResult.result = xVal * yVal * (cgHeight - CgHeightQD) / 1000 / 1000 / 1000 -
                                            (SubMtlVol.InterYZZVol + SubMtlVol.InterYZLVol + SubMtlVol.InterYZQVol + SubMtlVol.InterYZNEQVol + SubMtlVol.InterYZBVol +
                                            SubMtlVol.InterYZYTBVol + SubMtlVol.InterYZKTBVol + SubMtlVol.InterYZLTVol + SubMtlVol.InterXGVol +
                                            SubMtlVol.InterMTJVol + SubMtlVol.InterDLJCVol + SubMtlVol.InterZDVol + SubMtlVol.InterJSJVol + SubMtlVol.InterJCLVol + SubMtlVol.InterTXJCVol + SubMtlVol.InterSBJCVol + SubMtlVol.InterZMVol + SubMtlVol.InterPoleVol + SubMtlVol.InterTWallVol + SubMtlVol.InterGirderVol +
                                             SubMtlVol.InterBoardVol + SubMtlVol.InterMCDVol + SubMtlVol.InterRFQGirderVol + SubMtlVol.InterQLVol) / 1000 / 1000 / 1000
                Else
                    Dim arrOverLapObjInfos As New List(Of OverObjClass)

                    ' Only the decoration rule sets pCADObj. Its outline is registered as an
                    ' overlap object with the column's heights and id, so the helper calls below
                    ' can take it into account.
                    If Not pCADObj Is Nothing Then
                        Dim curFloorSlab As New OverObjClass()
                        curFloorSlab.obj = pCADObj
                        curFloorSlab.upHeight = upheight
                        curFloorSlab.downHeight = downHeight
                        curFloorSlab.id = curEle.Id.IntegerValue
                        arrOverLapObjInfos.Add(curFloorSlab)
                        ' Despite its name, interXGVol holds an area in square millimetres, which
                        ' is why the formula divides it by 1000 only twice. It is subtracted from
                        ' the section area.
                        interXGVol = pCADObj.CalcArea()
                    End If

                    Dim interYZZVol As Double = 0 : Dim interYZLVol As Double = 0 : Dim interYZQVol As Double = 0 : Dim interYZBVol As Double = 0
                    Dim interQLVol As Double = 0
                    Dim InterYZNEQVol As Double = 0
                    ' Fills the hidden-board, hidden-keel, hidden-frame, hidden-angle and 结构
                    ' volumes against the overlap list. The threshold and calcByCGHeight are
                    ' passed so the measurement can follow the over-height rule.
                    GetPoleWallVolume(curEle, CurGraphy, PoleVolInter.colInterYZZ, PoleVolInter.colInterYZL, PoleVolInter.colInterYZQ, PoleVolInter.colInterPole, PoleVolInter.colInterTWall, _
                                                                                    calcByCGHeight, CGCondition, arrOverLapObjInfos, interYZZVol, interYZLVol, interYZQVol, InterYZNEQVol, 0, YZTK, interQLVol, PoleVolInter.colInterYZB, interYZBVol)
                    Dim interMCDVol As Double = 0
                    ' Returns the average board thickness, which is removed from the height. It
                    ' also reports a volume into interMCDVol, but that value is not used in this
                    ' branch.
                    Dim InterAverBoardPly As Double = GetPoleBoardAverPly(curEle, CurGraphy, PoleVolInter.colInterBoard, Nothing, Nothing, _
                                                                                      arrOverLapObjInfos, calcByCGHeight, CGCondition, interMCDVol, 0, , , YZTK)

                    calcResult.formula = "（柱体积等于底*高-装饰-板块-隐藏组缝-隐藏三角-空气分布层）=(" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "-" &
                                          CTDbl(interXGVol / 1000 / 1000) & ")*(" & CTDbl(cgHeight / 1000) & "-" & CTDbl(InterAverBoardPly / 1000) & "-" & CTDbl(CgHeightQD / 1000) &
                                          ")-" & CTDbl(interYZZVol / 1000 / 1000 / 1000) & "-" & CTDbl(interYZLVol / 1000 / 1000 / 1000) & "-" & CTDbl(interYZQVol / 1000 / 1000 / 1000) &
                                           "-" & CTDbl(interYZBVol / 1000 / 1000 / 1000) & "-" & CTDbl(interQLVol / 1000 / 1000 / 1000) & "-" & CTDbl(InterYZNEQVol / 1000 / 1000 / 1000)

                    ' Net section times net height, minus the hidden volumes. For example, (300000
                    ' − 20000) × (4500 − 100 − 3600) / 10⁹ = 0.224 m³, before subtracting the
                    ' hidden volumes.
                    calcResult.result = ((xVal * yVal - interXGVol) * (cgHeight - InterAverBoardPly - CgHeightQD) - interYZZVol - interYZLVol - interQLVol - interYZQVol - InterYZNEQVol - interYZBVol) / 1000 / 1000 / 1000
                End If
                ' The same floor multiplier as in the 吊杆 branch applies to both direct methods.
                ' Without a positive ZJCCondition, addfloor stays 0 and the result becomes 0.
                If CGSplitMethod.mode = "图形拆分" Then
                    calcResult.formula = "（" & calcResult.formula & "）*" & addfloor
                    calcResult.result *= addfloor
                End If
            End If

            ' Every path that is not 吊杆 or split reaches this check, whether or not a volume was
            ' written above.
            GetDedectionsCheckContent(curEle, YZTK, MemoryProperDataClass.CurType, countItem, calcResult)
        End If
    End Sub

End Class
