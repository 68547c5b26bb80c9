' Computes an area quantity for a pole-type element and writes both a readable formula string and
' a numeric result into the CalcResult. CalcQZPolyArea first turns the rule list into a
' PoleAreaInterElem that holds the element sets to deduct. It then takes one of three paths: the
' summed inclined-face area of the solid when IsUD is False; len times height minus module
' deductions when openings or a generic model are present; or len times height minus overlap areas
' from the wall/pole and girder/board helpers. CalcQZPolyJSJ uses only the board rule and computes
' (len + 3600) times height less the GetPoleBoardAverPly value. In both methods one collOverElem
' collection is passed to the helpers and finally to GetDedectionsCheckContent, which runs last.
Imports Autodesk.Revit.DB
Imports CADLib.Element.CommonClass
Imports CADLib.Element
Imports CADLib.FileOperation
Imports CPTCalc.Common
Imports Func
Imports ElevationLib
Imports RevitLib
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    '2022.1.8 add 切非对应的异形柱，砼柱，钢筋砼柱

    '切非砼梁


    '注意，栏杆判断使用isGenericModel
    '切割相关的：支撑蓝色柱
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcQZPolyArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double,
                               arrRule As ArrayList, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, countItem As String)

        ' Gathers, per category, the element sets that the deduction helpers subtract; a category
        ' whose rule is absent keeps whatever PoleAreaInterElem starts with.
        Dim inter As New PoleAreaInterElem
        ' These locals share their names with class members, so the Me. prefix below is what reads
        ' the member; without a matching rule the local stays Nothing.
        Dim colKPole As Collection '2022.1.13 add
        Dim colGPole As Collection '2022.1.13 add
        Dim colQPole As Collection '2022.1.15 add
        ' Set True when any filtered opening-like set below is non-empty; it selects the
        ' module-deduction path over the overlap path when IsUD is True.
        Dim isHasDoorWindow As Boolean = False
        ' The same list is handed first to the wall/pole overlap helper and then to the
        ' girder/board helper, in that order.
        Dim colOverGirder As List(Of CptLib.OverObjClass) = Nothing '存放梁遮挡对象
        Dim colJCLOverLJY As Collection = Nothing
        Dim colLJYOverGirder As Collection = Nothing

        ' These accumulators are declared at method level and passed ByRef to the helpers in the
        ' last branch; starting at zero means a helper that leaves one untouched contributes
        ' nothing.
        Dim jfmGirder As Double = 0
        Dim nAreaOverStairsLanding As Double = 0
        Dim jfmFloor As Double = 0
        Dim nAreaOverJCL As Double = 0
        Dim nAreaOverPole As Double = 0
        Dim jfmLJY As Double = 0
        ' One instance is shared by every deduction helper and by GetDedectionsCheckContent, so
        ' any entries the helpers add are what the check content receives.
        Dim collOverElem As New Collection '遮挡要素  判断遮挡用 (要素再向上扩展到遮挡要素后进行判断)
        ' ArrayList.Contains compares whole elements, so "柱" matches only an exact "柱" entry and
        ' never "砼柱" or "墙上柱"; with a Nothing or empty list no category is selected.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("砼柱") Then
                '切非砼柱
                inter.listInterRFQPole = colRFQPole
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("钢筋砼柱") Then
                colGPole = Me.colGPole '2022.1.13
            End If
            If arrRule.Contains("墙上柱") Then
                colQPole = Me.colQPole '2022.1.15
            End If
            ' Merges the two concrete-pole sets into inter.colInterPole; either source may be
            ' Nothing when its rule is absent.
            AddTwoCollection(colKPole, colGPole, inter.colInterPole)  '2022.1.13 modify 合并砼柱集合
            AddTwoCollection(colQPole, Nothing, inter.colInterPole)  '2022.1.15 add 合并墙上柱集合
            If arrRule.Contains("柱") Then
                ' Assigns colPole outright, so with the "柱" rule present the set merged above is
                ' replaced rather than extended.
                inter.colInterPole = colPole
                inter.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("砖墙砖柱") Then
                ' Filters colZM against the member curEle rather than the elem parameter; only a
                ' non-empty result raises isHasDoorWindow.
                inter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not inter.colInterZM Is Nothing AndAlso inter.colInterZM.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("门垛（边柱）") Then
                inter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True) 'colMtj
                If Not inter.colInterMTJ Is Nothing AndAlso inter.colInterMTJ.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("砌墙洞口") OrElse arrRule.Contains("门窗垛") Then
                inter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True) 'colDLJC
                If Not inter.colInterDLJC Is Nothing AndAlso inter.colInterDLJC.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("机电井") Then
                inter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True) 'colJsj
                If Not inter.colInterJSJ Is Nothing AndAlso inter.colInterJSJ.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("集丛坑") Then
                inter.colInterJCL = FilterIntersectElement(curEle, colJCL, True) 'colJCL
                If Not inter.colInterJCL Is Nothing AndAlso inter.colInterJCL.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("设备基础") Then
                inter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True) 'colSbjc
                If Not inter.colInterSBJC Is Nothing AndAlso inter.colInterSBJC.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("填芯井") OrElse arrRule.Contains("填芯坑") Then
                inter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True) 'colTxjc
                If Not inter.colInterTXJC Is Nothing AndAlso inter.colInterTXJC.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("构造柱") Then
                inter.colInterZD = FilterIntersectElement(curEle, colZD, True) 'colZD
                If Not inter.colInterZD Is Nothing AndAlso inter.colInterZD.Count > 0 Then isHasDoorWindow = True
            End If
            ' Wall, girder, board, stair-landing and later sets are assigned whole without
            ' intersection filtering and do not affect isHasDoorWindow.
            If arrRule.Contains("墙") Then
                inter.colInterTWall = colTwall 'colTwall
            End If
            If arrRule.Contains("梁") Then
                inter.colInterGirder = colGirder 'colGirder
                inter.listInterRFQGirder = colRFQGirder '2022.1.8 add 切非梁
            End If
            If arrRule.Contains("现浇板及现浇空心板") Then
                inter.colInterBoard = colFloor
            End If
            If arrRule.Contains("楼梯平台") Then
                inter.colInterStairsLanding = colStairsLanding
            End If
            ' Assigns the full colJCL, replacing the filtered set from the earlier "集丛坑" check;
            ' isHasDoorWindow still reflects only that filtered result.
            If arrRule.Contains("集丛坑") Then
                inter.colInterJCL = colJCL
            End If
            ' Combines girders and pits into colJCLOverLJY for the girder/board helper, so this
            ' line must follow both assignments above.
            AddTwoCollection(inter.colInterGirder, inter.colInterJCL, colJCLOverLJY)
            If arrRule.Contains("栏杆板") Then
                ' The colLJYParam argument is used only when the "栏杆板" rule is present; otherwise
                ' colLJYOverGirder stays Nothing.
                colLJYOverGirder = colLJYParam
                inter.colInterLJY = colLJY
            End If
            If arrRule.Contains("圆柱帽") Then
                inter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("圆柱榫") Then
                inter.colInterYZL = colYZL
            End If
            If arrRule.Contains("圆柱墩") Then
                ' "圆柱墩" and "托板" both copy into the same inter.colInterYZQ target.
                CopyCollection(colYZQ, inter.colInterYZQ)
            End If
            If arrRule.Contains("托板") Then
                CopyCollection(colYZNEQ, inter.colInterYZQ)
            End If
            If arrRule.Contains("圆柱壁") Then
                inter.colInterYZB = colYZB
            End If
            ' The three tenon/mortise-head categories count as openings, so a non-empty set sends
            ' the IsUD path to the module deductions.
            If arrRule.Contains("圆柱榫头") Then
                inter.colInterYZYTB = colYZYTB
                If Not inter.colInterYZYTB Is Nothing AndAlso inter.colInterYZYTB.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("圆柱卯头") Then
                inter.colInterYZKTB = colYZKTB
                If Not inter.colInterYZKTB Is Nothing AndAlso inter.colInterYZKTB.Count > 0 Then isHasDoorWindow = True
            End If
            If arrRule.Contains("异形圆柱榫") Then
                inter.colInterYZLT = colYZLT
                If Not inter.colInterYZLT Is Nothing AndAlso inter.colInterYZLT.Count > 0 Then isHasDoorWindow = True
            End If
        End If

        '判断是否是上宽下窄
        If IsUD(PubModule.m_doc, curEle, CurGraphy) = False Then
            ' Used when IsUD is False: the gross area is taken from the solid's inclined faces and
            ' not from len times height.
            Dim FaceArr As FaceArray = New FaceArray '单位：平方米
            Dim nValue As Double = 0
            For Each solidFace As Face In cursolid.Faces
                ' The normal is sampled at parameter point (0.5, 0.5); for a planar face it is the
                ' same everywhere.
                Dim norVal As XYZ = solidFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                ' Keeps faces whose normal Z lies strictly between 0 and 0.99 in either sign: Z =
                ' 0.5 or -0.5 is kept, while vertical faces (Z = 0) and nearly horizontal ones (Z
                ' = 0.995 or 1) are excluded.
                If norVal.Z < 0.99 And norVal.Z > 0 Then
                    FaceArr.Append(solidFace) '增加几何面
                ElseIf norVal.Z > -0.99 And norVal.Z < 0 Then
                    FaceArr.Append(solidFace)
                End If
            Next
            If Not FaceArr Is Nothing Then
                For Each solidFace As Face In FaceArr
                    ' Revit reports face area in square feet; multiplying by 304.8 squared gives
                    ' square millimetres, e.g. 10 ft² becomes 929,030.4 mm², which is 0.929 m²
                    ' after the later division by 1,000,000.
                    nValue = nValue + solidFace.Area * 304.8 * 304.8
                Next
            End If
            ' The module values are subtracted directly from the square-metre gross area, so they
            ' are used as already converted.
            Dim jfmInfoArea As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, inter, collOverElem, countItem)

            ' The formula string and the result below use the same 24 module terms but in a
            ' different order (YZLT is placed differently); adding or removing a term needs the
            ' change in both places.
            calcResult.formula = "Vj=Sj*h" + vbCrLf + "=" + CTDbl(nValue / 1000 / 1000) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZZModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZLModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZQModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZNEQModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZBModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZYTBModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZKTBModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterYZLTModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterMTJModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterDLJCModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterZDModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterJSJModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterJCLModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterTXJCModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterSBJCModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterZMModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterPoleModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterTWallModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterGirderModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterRFQGirderModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterBoardModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterStairsLandingModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterMCDModule) +
                                                        "-" + CTDbl(jfmInfoArea.InterLJYModule)
            ' Gross inclined-face area in square metres minus the sum of every module deduction;
            ' nothing is divided again here.
            calcResult.result = nValue / 1000 / 1000 - (jfmInfoArea.InterYZZModule +
                    jfmInfoArea.InterYZLTModule +
                    jfmInfoArea.InterYZLModule +
                    jfmInfoArea.InterYZQModule +
                    jfmInfoArea.InterYZNEQModule +
                    jfmInfoArea.InterYZBModule +
                    jfmInfoArea.InterYZYTBModule +
                    jfmInfoArea.InterYZKTBModule +
                    jfmInfoArea.InterMTJModule +
                    jfmInfoArea.InterDLJCModule +
                    jfmInfoArea.InterZDModule +
                    jfmInfoArea.InterJSJModule +
                    jfmInfoArea.InterJCLModule +
                    jfmInfoArea.InterTXJCModule +
                    jfmInfoArea.InterSBJCModule +
                    jfmInfoArea.InterZMModule +
                    jfmInfoArea.InterPoleModule +
                    jfmInfoArea.InterTWallModule +
                    jfmInfoArea.InterGirderModule +
                    jfmInfoArea.InterRFQGirderModule +
                    jfmInfoArea.InterBoardModule +
                    jfmInfoArea.InterStairsLandingModule +
                    jfmInfoArea.InterMCDModule +
                    jfmInfoArea.InterLJYModule)
        Else
            ' Openings or a generic model route the calculation to module deductions; otherwise
            ' the overlap helpers are used.
            If isHasDoorWindow OrElse isGenericModel Then
                '砌墙洞口、门垛（边柱）、门窗垛、构造柱、柱、圆柱帽、圆柱榫、圆柱壁、集丛坑 计算上宽下窄数据时需要扣除相应模块 （不带05的）
                Dim jfmInfoArea As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, inter, collOverElem, countItem)
                ' Uses the member height, not the zcHeight parameter; for len 3600 and height 2800
                ' the gross term shows as 3.6 and 2.8.
                calcResult.formula = "Vj=S1*h" + vbCrLf +
                                    "=" + CTDbl(len / 1000) +
                                    conMulti + CTDbl(height / 1000) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZZModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZLModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZQModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZNEQModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZBModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZYTBModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZKTBModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterYZLTModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterMTJModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterDLJCModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterZDModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterJSJModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterJCLModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterTXJCModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterSBJCModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterZMModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterPoleModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterTWallModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterGirderModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterRFQGirderModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterBoardModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterStairsLandingModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterMCDModule) +
                                                            "-" + CTDbl(jfmInfoArea.InterLJYModule)
                ' Gross len*height in mm² converted to m², e.g. 3600*2800 = 10,080,000 mm² = 10.08
                ' m², minus module values that are already in m².
                calcResult.result = len * height / 1000 / 1000 - (jfmInfoArea.InterYZZModule +
                    jfmInfoArea.InterYZLTModule +
                    jfmInfoArea.InterYZLModule +
                    jfmInfoArea.InterYZQModule +
                    jfmInfoArea.InterYZNEQModule +
                    jfmInfoArea.InterYZBModule +
                    jfmInfoArea.InterYZYTBModule +
                    jfmInfoArea.InterYZKTBModule +
                    jfmInfoArea.InterMTJModule +
                    jfmInfoArea.InterDLJCModule +
                    jfmInfoArea.InterZDModule +
                    jfmInfoArea.InterJSJModule +
                    jfmInfoArea.InterJCLModule +
                    jfmInfoArea.InterTXJCModule +
                    jfmInfoArea.InterSBJCModule +
                    jfmInfoArea.InterZMModule +
                    jfmInfoArea.InterPoleModule +
                    jfmInfoArea.InterTWallModule +
                    jfmInfoArea.InterGirderModule +
                    jfmInfoArea.InterRFQGirderModule +
                    jfmInfoArea.InterBoardModule +
                    jfmInfoArea.InterStairsLandingModule +
                    jfmInfoArea.InterMCDModule +
                    jfmInfoArea.InterLJYModule)
            Else


                ' Overlap areas filled ByRef by the wall/pole helper, in mm²; the helper's return
                ' value becomes nAreaOverYZZ.
                Dim nAreaOverGirder As Double = 0
                Dim nAreaOverDoor As Double = 0
                Dim nAreaOverWindown As Double = 0
                Dim nAreaOverYZB As Double = 0
                Dim nAreaOverTwall As Double = 0 '3.5更新
                Dim nAreaOverRFQPole As Double = 0 '3.5更新
                ' The wall/pole helper must run before the girder/board helper because both
                ' receive colOverGirder and collOverElem in that sequence.
                Dim nAreaOverRFQGirder As Double = 0
                '找遮挡要素
                Dim nAreaOverYZZ As Double = GetPoleModuleOverWallPoleArea(curEle, inter.colInterYZZ, inter.colInterYZL, inter.colInterYZQ, inter.colInterTWall,
                                                                           inter.colInterPole, inter.listInterRFQPole, Nothing, False, False, Nothing, False, PubModule.CGCondition,
                                                                           colOverGirder, nAreaOverGirder, nAreaOverDoor, nAreaOverWindown, nAreaOverPole, nAreaOverRFQPole,
                                                                           collOverElem, nAreaOverTwall, inter.colInterYZB, nAreaOverYZB)

                ' Fills jfmFloor, jfmGirder, nAreaOverRFQGirder, nAreaOverJCL,
                ' nAreaOverStairsLanding and jfmLJY ByRef, also in mm².
                GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, inter.colInterBoard, colJCLOverLJY,
                                                    inter.listInterRFQGirder, inter.colInterStairsLanding, False, False, False, PubModule.CGCondition, colOverGirder, colLJYOverGirder,
                                                    Nothing, jfmFloor, jfmGirder, nAreaOverRFQGirder, nAreaOverJCL, nAreaOverStairsLanding, jfmLJY, collOverElem)

                '上窄下宽 减去模块
                calcResult.formula = "Vj=S1*h" + vbCrLf +
                    "=" + CTDbl(len / 1000) + conMulti + CTDbl(height / 1000) +
                                                               "-" + CTDbl(nAreaOverGirder / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverDoor / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverWindown / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverYZB / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverTwall / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverPole / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverRFQPole / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverYZZ / 1000 / 1000) +
                                                               "-" + CTDbl(jfmGirder / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverRFQGirder / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverStairsLanding / 1000 / 1000) +
                                                               "-" + CTDbl(jfmFloor / 1000 / 1000) +
                                                               "-" + CTDbl(nAreaOverJCL / 1000 / 1000) +
                                                               "-" + CTDbl(jfmLJY / 1000 / 1000)
                ' All terms are in mm², so the conversion happens once at the end, e.g. 3000*3000
                ' = 9,000,000 minus a 600,000 girder overlap gives 8.4 m²; the formula lists the
                ' same 14 deductions, with RFQGirder in a different position.
                calcResult.result = (len * height -
                                                                 nAreaOverGirder -
                                                                 nAreaOverDoor -
                                                                 nAreaOverWindown -
                                                                 nAreaOverYZB -
                                                                 nAreaOverTwall -
                                                                 nAreaOverPole -
                                                                 nAreaOverRFQPole -
                                                                 nAreaOverYZZ -
                                                                 jfmGirder -
                                                                 nAreaOverStairsLanding -
                                                                 jfmFloor -
                                                                 nAreaOverJCL -
                                                                 jfmLJY -
                                                                 nAreaOverRFQGirder) / 1000 / 1000
            End If
        End If


        ' Runs after whichever branch was taken, once collOverElem holds the obstructing elements
        ' the helpers gathered.
        GetDedectionsCheckContent(curFaceArr, collOverElem, MemoryProperDataClass.CurType, countItem, calcResult)
        '结束计算
    End Sub
    ''' <summary>
    ''' Computes the JSJ variant: only the "现浇板及现浇空心板" rule is read, and with any other rule list
    ''' the board set passed on is Nothing.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcQZPolyJSJ(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double,
                               arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim colInterBoard As Collection = Nothing
        Dim collOverElem As New Collection '遮挡要素

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("现浇板及现浇空心板") Then
                colInterBoard = colFloor
            End If
        End If

        ' Passed ByRef to GetPoleBoardAverPly; its value is not used after the call.
        Dim nValue As Double = 0
        ' The returned value is subtracted from height, so it is used in the same millimetre unit
        ' as height.
        Dim jfmBoard As Double = GetPoleBoardAverPly(curEle, CurGraphy, colInterBoard, Nothing, Nothing, Nothing, False, PubModule.CGCondition, nValue, Nothing, Nothing, Nothing, collOverElem)

        calcResult.formula = "Vj=(L+3600)*(H-h)" + vbCrLf + conLeft +
                                                       CTDbl(len / 1000) +
                                                       conByEquation +
                                                       CTDbl(height / 1000) +
                                                       "-" + CTDbl(jfmBoard / 1000) + conRight
        ' Widens len by a fixed 3600 before multiplying, e.g. len 2000, height 3000 and board 120
        ' give 5600 * 2880 = 16,128,000 mm², or 16.128.
        calcResult.result = (len + 3600) * (height - jfmBoard) / 1000 / 1000

        ' Called after the board helper, as in CalcQZPolyArea, so collOverElem holds whatever that
        ' helper added.
        GetDedectionsCheckContent(curFaceArr, collOverElem, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
