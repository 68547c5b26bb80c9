' Works out a pole element's side/bottom area, net of deductions, and writes both a readable
' formula string and the numeric result into calcResult. CalcKJZPolyArea first turns each rule
' name in arrRule into class-level element collections held in a PoleAreaInterElem. It then takes
' one of three paths: summing the solid's sloped faces when IsUD is False, taking len times height
' minus GetPoleSubArea deductions when a filtered intersecting set is non-empty or isGenericModel
' is set, or else taking len times height minus areas from two overlap helpers. CalcKJZPolyJSJ
' widens the length by a fixed 3600 and shortens the height by an average board thickness.
' colSpace is filled by the area helpers and then handed to GetDedectionsCheckContent at the end
' of each method, except on the sloped-face path, which returns first.
Imports BaseControlLib
Imports Func
Imports LockClass
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports CadLib.CadCommonClass
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitGeometryLib
Imports ComponentLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 扣减修改值
    ''' </summary>
    Private Sub CalcKJZPolyArea(elem As Element,
                              cursolid As Solid,
                              curFaceArr As FaceArray,
                              len As Double,
                              zcHeight As Double,
                              arrRule As ArrayList,
                              mbGirderCondition As Double,
                              colLJYParam As Collection,
                              ByRef calcResult As CptLib.CalcResult,
                              countItem As String)
        '定义相交构件的参数
        Dim paraArea As New PoleAreaInterElem
        ' colTemp, colBZJ and colTempZJ stay Nothing unless their rule is present, so
        ' AddTwoCollection below can receive Nothing for either source.
        Dim colTemp As Collection
        '立柱八字角构件
        Dim colBZJ As Collection
        Dim colTempZJ As Collection
        ''如果有相交图元：True，无相交图元：False
        Dim flag As Boolean = False
        ''过滤后的板类型集合
        Dim filterFloorCol As List(Of CptLib.OverObjClass) = Nothing
        ' Girder and rib collections merged for the overlap helper. Stays Nothing when neither
        ' rule is set.
        Dim filterGirderCol As Collection = Nothing
        Dim filterBoardCol As Collection = Nothing
        Dim insectGirderArea As Double = 0.0
        Dim insectQKArea As Double = 0.0
        Dim insectBoardArea1 As Double = 0.0
        Dim insectQPArea As Double = 0.0
        Dim feasolid As Double = 0.0
        Dim outQPLArea As Double = 0.0
        ' Shared across the helper calls below; each area routine adds to it, and
        ' GetDedectionsCheckContent reads it at the end.
        Dim colSpace As New Collection
        If Not (arrRule Is Nothing) Then
            ' ArrayList.Contains compares whole elements, so each rule must match an entry
            ' exactly. For example, "板" does not match an entry "砌体平台板", and "梁" does not match
            ' "圈梁".
            If arrRule.Count > 0 Then
                '模板面积要扣减相交构件：立柱
                If arrRule.Contains("立柱") Then
                    ' The pole rule sets both the RFQ pole list and the source that is later
                    ' merged into colInterPole.
                    paraArea.listInterRFQPole = colRFQPole
                    colTemp = colKPole
                End If
                If arrRule.Contains("构造柱") Then
                    colBZJ = colGPole
                End If
                If arrRule.Contains("圈梁") Then
                    colTempZJ = colQPole
                End If
                ' Runs after all three pole-like rules are checked, so the merge into
                ' paraArea.colInterPole sees whichever of the three sources were set.
                AddTwoCollection(colTemp, colBZJ, paraArea.colInterPole)
                AddTwoCollection(colTempZJ, Nothing, paraArea.colInterPole)
                If arrRule.Contains("立线") Then
                    ' Plain assignment replaces the reference that the two AddTwoCollection calls
                    ' above filled. When "立线" is present, colInterPole becomes colPole alone.
                    paraArea.colInterPole = colPole
                    paraArea.listInterRFQPole = colRFQPole
                End If
                If arrRule.Contains("造型墙") Then
                    ' Only this rule and the following FilterIntersectElement rules, plus the
                    ' three later precast rules, raise flag. flag then routes the calculation
                    ' through GetPoleSubArea when IsUD is not False. Assignments such as pole,
                    ' girder or board never set it.
                    paraArea.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not paraArea.colInterZM Is Nothing Then
                        If paraArea.colInterZM.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("门套筋") Then
                    paraArea.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not paraArea.colInterMTJ Is Nothing Then
                        If paraArea.colInterMTJ.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                ' Either of the two rule names fills the same colInterDLJC collection.
                If arrRule.Contains("吊筋架") OrElse arrRule.Contains("吊筋") Then
                    paraArea.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not paraArea.colInterDLJC Is Nothing Then
                        If paraArea.colInterDLJC.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("箍筋架") Then
                    paraArea.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If Not paraArea.colInterJSJ Is Nothing Then
                        If paraArea.colInterJSJ.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("石膏板企口加强筋") Then
                    paraArea.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If Not paraArea.colInterSBJC Is Nothing Then
                        If paraArea.colInterSBJC.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("肋筋") Then
                    paraArea.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not paraArea.colInterJCL Is Nothing Then
                        If paraArea.colInterJCL.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                ' Either rule name fills colInterTXJC from colTxjc.
                If arrRule.Contains("套筋") OrElse arrRule.Contains("水平筋") Then
                    paraArea.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If Not paraArea.colInterTXJC Is Nothing Then
                        If paraArea.colInterTXJC.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("柱帽") Then
                    paraArea.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not paraArea.colInterZD Is Nothing Then
                        If paraArea.colInterZD.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("墙体") Then  ''浇筑体
                    paraArea.colInterTWall = colTwall
                End If
                If arrRule.Contains("梁") Then
                    paraArea.colInterGirder = colGirder
                    paraArea.listInterRFQGirder = colRFQGirder
                End If
                If arrRule.Contains("板") Then
                    paraArea.colInterBoard = colFloor
                End If

                If arrRule.Contains("砌体平台板") Then    ''楼梯间砌体平台板
                    paraArea.colInterStairsLanding = colStairsLanding
                End If
                ' Must come after both the rib rule and the girder rule above, because it reads
                ' paraArea.colInterGirder and paraArea.colInterJCL once they have been set.
                AddTwoCollection(paraArea.colInterGirder, paraArea.colInterJCL, filterGirderCol)
                If arrRule.Contains("拉接钥") Then
                    ' filterBoardCol comes from the caller's colLJYParam only under this rule;
                    ' otherwise it reaches GetPoleModuleOverGirderAndBoardArea as Nothing.
                    filterBoardCol = colLJYParam
                    paraArea.colInterLJY = colLJY
                End If
                If arrRule.Contains("预制砖主体") Then
                    paraArea.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("预制砖垫块") Then
                    paraArea.colInterYZL = colYZL
                End If
                If arrRule.Contains("预制砖加强肋") Then
                    ' The reinforcing-rib rule and the heating-slot rule below both copy into the
                    ' same colInterYZQ collection.
                    CopyCollection(colYZQ, paraArea.colInterYZQ)
                End If
                If arrRule.Contains("预制砖暖气槽") Then
                    CopyCollection(colYZNEQ, paraArea.colInterYZQ)
                End If
                If arrRule.Contains("预制砖板") Then
                    paraArea.colInterYZB = colYZB
                End If
                If arrRule.Contains("预制砖压条板") Then
                    ' These three precast rules assign directly without filtering, and any
                    ' non-empty result still sets flag.
                    paraArea.colInterYZYTB = colYZYTB
                    If Not paraArea.colInterYZYTB Is Nothing Then
                        If paraArea.colInterYZYTB.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("预制砖卡条板") Then
                    paraArea.colInterYZKTB = colYZKTB
                    If Not paraArea.colInterYZKTB Is Nothing Then
                        If paraArea.colInterYZKTB.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
                If arrRule.Contains("预制砖洞圈梁") Then
                    paraArea.colInterYZLT = colYZLT
                    If Not paraArea.colInterYZLT Is Nothing Then
                        If paraArea.colInterYZLT.Count > 0 Then
                            flag = True
                        End If
                    End If
                End If
            End If
        End If
        ' The outcome of IsUD for the class's current element and graphy decides the path. False
        ' means measuring the solid's sloped faces; otherwise the nominal len times height
        ' rectangle is used.
        Dim feaArr As FaceArray
        If IsUD(PubModule.m_doc, curEle, CurGraphy) = False Then
            feaArr = New FaceArray
            Dim bounderyface As Double = 0
            ' Each face's normal is sampled at the middle of its UV range.
            For Each fea As Face In cursolid.Faces
                Dim xyz1 As XYZ = fea.ComputeNormal(New UV(0.5, 0.5))
                ' Keeps only faces whose normal Z lies strictly between 0 and 0.99 in magnitude. A
                ' face tilted with Z = 0.5 is kept, while vertical faces (Z = 0) and horizontal
                ' faces (|Z| ≥ 0.99) are skipped.
                If xyz1.Z < 0.99 And xyz1.Z > 0 Then
                    feaArr.Append(fea)
                ElseIf xyz1.Z > -0.99 And xyz1.Z < 0 Then
                    feaArr.Append(fea)
                End If
            Next
            If Not (feaArr Is Nothing) Then
                For Each fea As Face In feaArr
                    ' Revit areas are in square feet; multiplying by 304.8 squared gives square
                    ' millimetres. For example, 10 ft² becomes 929030.4 mm², which is shown as
                    ' 0.929 m² after the two divisions by 1000.
                    bounderyface += fea.Area * 304.8 * 304.8
                Next
            End If
            ' GetPoleSubArea returns one deduction per element kind in PoleModuleInfo. These are
            ' subtracted as they stand from a value already in square metres.
            Dim modInfo As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, paraArea, colSpace, countItem)
            calcResult.formula = "墙/柱窗间墙(窗间柱)侧/底面积=" + CTDbl(bounderyface / 1000 / 1000) _
                             + "-预制砖主体=" + CTDbl(modInfo.InterYZZModule) _
                             + "-预制砖垫块=" + CTDbl(modInfo.InterYZLModule) _
                             + "-预制砖加强肋=" + CTDbl(modInfo.InterYZQModule) _
                             + "-预制砖暖气槽=" + CTDbl(modInfo.InterYZNEQModule) _
                             + "-预制砖板=" + CTDbl(modInfo.InterYZBModule) _
                             + "-预制砖压条板=" + CTDbl(modInfo.InterYZYTBModule) _
                             + "-预制砖卡条板=" + CTDbl(modInfo.InterYZKTBModule) _
                             + "-预制砖洞圈梁=" + CTDbl(modInfo.InterYZLTModule) _
                             + "-门套筋=" + CTDbl(modInfo.InterMTJModule) _
                             + "-吊筋架=" + CTDbl(modInfo.InterDLJCModule) _
                             + "-柱帽=" + CTDbl(modInfo.InterZDModule) _
                             + "-箍筋架=" + CTDbl(modInfo.InterJSJModule) _
                             + "-肋筋=" + CTDbl(modInfo.InterJCLModule) _
                             + "-套筋=" + CTDbl(modInfo.InterTXJCModule) _
                             + "-石膏板企口加强筋=" + CTDbl(modInfo.InterSBJCModule) _
                             + "-造型墙=" + CTDbl(modInfo.InterZMModule) _
                             + "-立柱=" + CTDbl(modInfo.InterPoleModule) _
                             + "-扣梯形墙=" + CTDbl(modInfo.InterTWallModule) _
                             + "-梁=" + CTDbl(modInfo.InterGirderModule) _
                             + "-扣梯形梁=" + CTDbl(modInfo.InterRFQGirderModule) _
                             + "-板=" + CTDbl(modInfo.InterBoardModule) _
                             + "-砌体平台板=" + CTDbl(modInfo.InterStairsLandingModule) _
                             + "-地梁=" + CTDbl(modInfo.InterMCDModule) _
                             + "-拉接钥=" + CTDbl(modInfo.InterLJYModule)
            ' The net area in m² is the summed sloped-face area minus the sum of all 24
            ' deductions. The terms appear in the same order as in the formula text above.
            calcResult.result = (bounderyface / 1000 / 1000) - _
                              (modInfo.InterYZZModule +
                               modInfo.InterYZLModule +
                               modInfo.InterYZQModule +
                               modInfo.InterYZNEQModule +
                               modInfo.InterYZBModule +
                               modInfo.InterYZYTBModule +
                               modInfo.InterYZKTBModule +
                               modInfo.InterYZLTModule +
                               modInfo.InterMTJModule +
                               modInfo.InterDLJCModule +
                               modInfo.InterZDModule +
                               modInfo.InterJSJModule +
                               modInfo.InterJCLModule +
                               modInfo.InterTXJCModule +
                               modInfo.InterSBJCModule +
                               modInfo.InterZMModule +
                               modInfo.InterPoleModule +
                               modInfo.InterTWallModule +
                               modInfo.InterGirderModule +
                               modInfo.InterRFQGirderModule +
                               modInfo.InterBoardModule +
                               modInfo.InterStairsLandingModule +
                               modInfo.InterMCDModule +
                               modInfo.InterLJYModule)
            ' Leaves the method here, so GetDedectionsCheckContent at the end is not called on
            ' this path.
            Return
        Else
            ' isGenericModel also forces the GetPoleSubArea path, even when no filtered
            ' intersecting set was found.
            If flag OrElse isGenericModel Then

                Dim modInfo As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, paraArea, colSpace, countItem)
                calcResult.formula = "墙/柱窗间墙(窗间柱)侧/底面积=" + CTDbl(len / 1000) + "*" + CTDbl(height / 1000) + _
                    "-预制砖主体=" + CTDbl(modInfo.InterYZZModule) + _
                    "-预制砖垫块=" + CTDbl(modInfo.InterYZLModule) + _
                    "-预制砖加强肋=" + CTDbl(modInfo.InterYZQModule) + _
                     "-预制砖暖气槽=" + CTDbl(modInfo.InterYZNEQModule) + _
                    "-预制砖板=" + CTDbl(modInfo.InterYZBModule) + _
                     "-预制砖压条板=" + CTDbl(modInfo.InterYZYTBModule) + _
                    "-预制砖卡条板=" + CTDbl(modInfo.InterYZKTBModule) + _
                    "-预制砖洞圈梁=" + CTDbl(modInfo.InterYZLTModule) + _
                    "-门套筋=" + CTDbl(modInfo.InterMTJModule) + _
                    "-吊筋架=" + CTDbl(modInfo.InterDLJCModule) + _
                    "-柱帽=" + CTDbl(modInfo.InterZDModule) + _
                    "-箍筋架=" + CTDbl(modInfo.InterJSJModule) + _
                    "-肋筋=" + CTDbl(modInfo.InterJCLModule) + _
                    "-套筋=" + CTDbl(modInfo.InterTXJCModule) + _
                     "-石膏板企口加强筋=" + CTDbl(modInfo.InterSBJCModule) + _
                       "-造型墙=" + CTDbl(modInfo.InterZMModule) + _
                    "-立柱=" + CTDbl(modInfo.InterPoleModule) + _
                     "-扣梯形墙=" + CTDbl(modInfo.InterTWallModule) + _
                    "-梁=" + CTDbl(modInfo.InterGirderModule) + _
                   "-扣梯形梁=" + CTDbl(modInfo.InterRFQGirderModule) + _
                    "-板=" + CTDbl(modInfo.InterBoardModule) + _
                      "-砌体平台板=" + CTDbl(modInfo.InterStairsLandingModule) + _
                       "-地梁=" + CTDbl(modInfo.InterMCDModule) + _
                    "-拉接钥=" + CTDbl(modInfo.InterLJYModule)
                ' len and height are in millimetres and the deductions are not divided again. For
                ' example, len 3000 and height 2800 give 8.4 m² before deductions.
                calcResult.result = (len * height / 1000 / 1000) - _
                                  (modInfo.InterYZZModule +
                                   modInfo.InterYZLModule +
                                   modInfo.InterYZQModule +
                                   modInfo.InterYZNEQModule +
                                   modInfo.InterYZBModule +
                                   modInfo.InterYZYTBModule +
                                   modInfo.InterYZKTBModule +
                                   modInfo.InterYZLTModule +
                                   modInfo.InterMTJModule +
                                   modInfo.InterDLJCModule +
                                   modInfo.InterZDModule +
                                   modInfo.InterJSJModule +
                                   modInfo.InterJCLModule +
                                   modInfo.InterTXJCModule +
                                   modInfo.InterSBJCModule +
                                   modInfo.InterZMModule +
                                   modInfo.InterPoleModule +
                                   modInfo.InterTWallModule +
                                   modInfo.InterGirderModule +
                                   modInfo.InterRFQGirderModule +
                                   modInfo.InterBoardModule +
                                   modInfo.InterStairsLandingModule +
                                    modInfo.InterMCDModule +
                                   modInfo.InterLJYModule)
            Else

                '相交构件的面积
                Dim insectPoleArea As Double = 0
                ' These accumulators are passed ByRef into the two overlap helpers below and stay
                ' 0 for any overlap the helpers do not report.
                Dim insectZDArea As Double = 0
                Dim insectFloorArea As Double = 0
                Dim insectYZBArea As Double = 0
                Dim insectStairsLandingArea As Double = 0
                Dim featemp As Double = 0
                Dim insectRFQGirderArea As Double = 0
                ' Besides the value it returns, this call fills insectPoleArea, insectZDArea,
                ' insectFloorArea, feasolid, featemp, insectStairsLandingArea and insectYZBArea
                ' through ByRef parameters, using the wall, pole, precast and board collections
                ' gathered above.
                Dim mtjLength As Double = GetPoleModuleOverWallPoleArea(curEle, paraArea.colInterYZZ, paraArea.colInterYZL, paraArea.colInterYZQ,
                                                                        paraArea.colInterTWall, paraArea.colInterPole,
                                                                        paraArea.listInterRFQPole, Nothing, False, False, Nothing, False,
                                                                        PubModule.CGCondition, filterFloorCol, insectPoleArea, insectZDArea, insectFloorArea, feasolid,
                                                                        featemp, colSpace, insectStairsLandingArea, paraArea.colInterYZB, insectYZBArea)
                ' Fills insectBoardArea1, insectGirderArea, insectRFQGirderArea, insectQPArea,
                ' insectQKArea and outQPLArea, using the merged girder/rib collection, the board
                ' and landing collections, and mbGirderCondition.
                GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, paraArea.colInterBoard, filterGirderCol, paraArea.listInterRFQGirder,
                                                         paraArea.colInterStairsLanding,
                                                         False, False, False,
                                                   PubModule.CGCondition, filterFloorCol, filterBoardCol, Nothing, insectBoardArea1, insectGirderArea, insectRFQGirderArea, insectQPArea, insectQKArea, outQPLArea, colSpace)
                ' Each value is converted from mm² to m² only for display. The text lists the same
                ' terms subtracted in the result below.
                calcResult.formula = "墙/柱窗间墙(窗间柱)侧/底面积=" + CTDbl(len / 1000) + "*" + CTDbl(height / 1000) + "-" + CTDbl(insectPoleArea / 1000 / 1000) + "-" + CTDbl(insectZDArea / 1000 / 1000) + _
                                     "-" + CTDbl(insectFloorArea / 1000 / 1000) + "-" + CTDbl(insectYZBArea / 1000 / 1000) + "-" + CTDbl(insectStairsLandingArea / 1000 / 1000) + _
                                     "-" + CTDbl(feasolid / 1000 / 1000) + "-拉接钥=" + CTDbl(featemp / 1000 / 1000) + _
                                     "-" + CTDbl(mtjLength / 1000 / 1000) + "-柱帽=" + CTDbl(insectGirderArea / 1000 / 1000) + _
                                     "-扣梯形梁=" + CTDbl(insectRFQGirderArea / 1000 / 1000) + "-" + CTDbl(insectQKArea / 1000 / 1000) + "-" + CTDbl(insectBoardArea1 / 1000 / 1000) + _
                                     "-" + CTDbl(insectQPArea / 1000 / 1000) + "-砌体平台板=" + CTDbl(outQPLArea / 1000 / 1000)
                ' Every term here is in mm², so the subtraction is done first and the difference
                ' is divided by 1000 twice at the end to give m².
                calcResult.result = (len * height - _
                                  insectPoleArea - _
                                  insectZDArea - _
                                  insectFloorArea - _
                                  insectYZBArea - _
                                  insectStairsLandingArea - _
                                  feasolid - _
                                  featemp - _
                                  mtjLength - _
                                  insectGirderArea - _
                                  insectQKArea - _
                                  insectBoardArea1 - _
                                  insectQPArea - _
                                  outQPLArea - _
                                  insectRFQGirderArea) / 1000 / 1000
            End If
        End If
        '添加给墙身加绘制
        GetDedectionsCheckContent(curFaceArr, colSpace, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算矩形柱多边形面
    ''' </summary>
    Private Sub CalcKJZPolyJSJ(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)

        ''计算程序中选择的板平均厚度
        Dim colFloor1 As Collection = Nothing
        ' Filled by GetPoleBoardAverPly and passed on to GetDedectionsCheckContent.
        Dim colSpace As New Collection
        ' Boards are taken into account only when the exact "板" rule is present. Otherwise
        ' colFloor1 stays Nothing when it is passed to the thickness helper.
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("板") Then
                colFloor1 = colFloor
            End If
        End If
        ' Average board thickness in millimetres, computed from the current element against the
        ' selected boards. It is subtracted from height below.
        Dim averPly = GetPoleBoardAverPly(curEle, CurGraphy, colFloor1, Nothing, Nothing, Nothing, False, PubModule.CGCondition, Nothing,
                                          Nothing, Nothing, Nothing, colSpace)
        ' Shows the same widened length and reduced height used in the result, each converted to
        ' metres.
        calcResult.formula = "墙/柱窗间墙(窗间柱)侧/底面积=(" +
            CTDbl((len) / 1000) + "+" + CTDbl(3600 / 1000) + ")*(" + CTDbl(height / 1000) + "-" +
            CTDbl(averPly / 1000) + ")"
        ' The length is widened by a fixed 3600 mm and the height is reduced by the average board
        ' thickness. For example, len 2400, height 3000 and averPly 120 give 6000 × 2880 / 1000000
        ' = 17.28 m².
        calcResult.result = (len + 3600) * (height - averPly) / 1000 / 1000
        ''给墙身加绘制
        GetDedectionsCheckContent(curFaceArr, colSpace,
                                  CurType, countItem, calcResult)
    End Sub
End Class
