' Computes a pole's area quantity for one element and writes the formula text, numeric result,
' remark and characteristic into the caller's CalcResult. It first decides whether to calculate at
' all and derives the working height. It then turns the keywords in arrRule into collections of
' deducting elements held in one PoleAreaInterElem. Depending on the area mode, it does one of
' three things: it hands off to CalcKJZSplitCGArea, it subtracts solid-based deductions from
' GetPoleSubArea, or it subtracts millimetre overlap areas from the wall, girder and board
' helpers. Every exit except the block-mode hand-off ends by writing the deduction text gathered
' in colInterFrom.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit
Imports System.Windows.Forms
Imports System.Math

Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Lengths and heights are in millimetres, and len is the length that multiplies the height
    ''' span. calcResult is ByRef and receives every output. The helpers inspect the class field
    ''' curEle, while elem is passed only to CalcKJZSplitCGArea.
    ''' </summary>
    Private Sub CalcGZZPolyCGArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal len As Double, ByVal zcHeight As Double, ByVal zcUpHeight As Double, ByVal arrRule As ArrayList, ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, _
                                ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Holds one collection per rule keyword of elements that reduce the area; it is passed
        ' whole to GetPoleSubArea and CalcKJZSplitCGArea.
        Dim CGinterelem As New PoleAreaInterElem
        ' Becomes True only through the filtered-intersection rules and the three slab-rebar
        ' rules; plain assignments such as 天棚, 承台梁 or 竖筋 leave it unchanged.
        Dim isHaveinterelem As Boolean = False

        Dim colInterbottomBoard As Collection = Nothing
        Dim colInterbottomGirder As Collection = Nothing
        Dim listOverGirder As List(Of CptLib.OverObjClass) = Nothing

        ' Accumulates deduction sources from the helpers; GetDedectionsCheckContent reads it at
        ' every exit that records deductions.
        Dim colInterFrom As Collection = New Collection
        ' dKZLen and nKZNum stay zero throughout this method, so (len + dKZLen * nKZNum) reduces
        ' to len in both formulas.
        Dim dKZLen As Double = 0
        Dim nKZNum As Integer = 0
        ' Set by the 卡扣 rule; in the solid path it enables adding the side area from
        ' GetMCDSideArea.
        Dim isMCD As Boolean = False

        ' With CGCondition at zero and a rule name lacking 塔吊基础, no area is calculated: only the
        ' deduction text is written, and calcResult.result keeps whatever the caller had.
        If Not curCalcRuleName.Contains("塔吊基础") AndAlso CGCondition = 0 Then
            GetDedectionsCheckContent(curEle, colInterFrom, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult) '获取扣除信息的文字描述
            Return
        End If

        ' The default span is upheight minus zcDownHeight; when IsHaveCTDownPiller reports true,
        ' the absolute top and bottom from GetPoleAbsoluteUDHeight replace it.
        Dim dDGHeight As Integer = upheight - zcDownHeight
        '获取绝对标高
        If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
            Dim iDgUpHeight As Integer = 0
            Dim iDGDownHeight As Integer = 0
            GetPoleAbsoluteUDHeight(m_doc, curEle, iDgUpHeight, iDGDownHeight)
            dDGHeight = iDgUpHeight - iDGDownHeight
        End If
        Dim dToDownHeight As Double = 0
        Dim bIsAddDg As Boolean = False
        ' Mode 不扣承台梁 keeps the full span; any other mode removes CGCondition from it, e.g. a span
        ' of 3000 with CGCondition 200 becomes 2800. bIsAddDg passes the same choice to the
        ' overlap helpers.
        If CGAreaMethod.mode = "不扣承台梁" Then
            dToDownHeight = 0
            bIsAddDg = False
        Else
            dToDownHeight = CGCondition
            bIsAddDg = True
        End If

        ' A Nothing or empty arrRule skips all deduction gathering, leaving CGinterelem empty and
        ' isHaveinterelem False.
        If Not (arrRule Is Nothing OrElse arrRule.Count <= 0) Then
            '构件相交
            '构件相交
            If arrRule.Contains("构造柱") Then
                ' FilterIntersectElement narrows the class-wide collection to elements touching
                ' curEle; the same pattern repeats for the rules below, and any non-empty result
                ' selects the solid path.
                CGinterelem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If CGinterelem.colInterZM IsNot Nothing AndAlso CGinterelem.colInterZM.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If
            If arrRule.Contains("构造边") Then
                CGinterelem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If CGinterelem.colInterZD IsNot Nothing AndAlso CGinterelem.colInterZD.Count > 0 Then
                    isHaveinterelem = True
                End If

            End If
            If arrRule.Contains("门头缴") Then
                CGinterelem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If CGinterelem.colInterMTJ IsNot Nothing AndAlso CGinterelem.colInterMTJ.Count > 0 Then
                    isHaveinterelem = True
                End If

            End If
            If arrRule.Contains("吊顶夹层") OrElse arrRule.Contains("吊顶") Then
                CGinterelem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If CGinterelem.colInterDLJC IsNot Nothing AndAlso CGinterelem.colInterDLJC.Count > 0 Then
                    isHaveinterelem = True
                End If

            End If
            If arrRule.Contains("设备夹层") Then
                CGinterelem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If CGinterelem.colInterSBJC IsNot Nothing AndAlso CGinterelem.colInterSBJC.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If

            If arrRule.Contains("检查孔") Then
                CGinterelem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If CGinterelem.colInterJCL IsNot Nothing AndAlso CGinterelem.colInterJCL.Count > 0 Then
                    isHaveinterelem = True
                End If

            End If
            If arrRule.Contains("套箱夹层") OrElse arrRule.Contains("套箱") Then
                CGinterelem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If CGinterelem.colInterTXJC IsNot Nothing AndAlso CGinterelem.colInterTXJC.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If

            ' From here on, collections are assigned whole without an intersection filter, so they
            ' do not set isHaveinterelem.
            If arrRule.Contains("天棚") Then
                CGinterelem.colInterTWall = colTwall
            End If
            If arrRule.Contains("墙裙") Then
                CGinterelem.colinterQwall = colQwall
            End If

            If arrRule.Contains("承台梁") Then
                CGinterelem.colInterGirder = colGirder
                CGinterelem.listInterRFQGirder = colRFQGirder
            End If

            ' Must run after both the 承台梁 and 检查孔 assignments, because it merges their collections
            ' into colInterbottomGirder for the girder/board helper and CalcKJZSplitCGArea.
            AddTwoCollection(CGinterelem.colInterGirder, CGinterelem.colInterJCL, colInterbottomGirder)

            If arrRule.Contains("承台板") Then
                CGinterelem.colInterBoard = colFloor
            End If


            AddTwoCollection(CGinterelem.colInterTWall, CGinterelem.colinterQwall, colInterbottomBoard)
            If arrRule.Contains("楼梯休息板") Then
                CGinterelem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("卡扣") Then
                isMCD = True
                CGinterelem.colInterMCD = colMCD
            End If
            If arrRule.Contains("竖筋") Then
                CGinterelem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("拉筋") Then
                CGinterelem.colInterYZL = colYZL
            End If
            ' Both 箍筋 and 内圈箍筋 copy into the same colInterYZQ through CopyCollection.
            If arrRule.Contains("箍筋") Then
                CopyCollection(colYZQ, CGinterelem.colInterYZQ)
            End If
            If arrRule.Contains("内圈箍筋") Then
                CopyCollection(colYZNEQ, CGinterelem.colInterYZQ)
            End If
            If arrRule.Contains("板筋") Then
                CGinterelem.colInterYZB = colYZB
            End If
            ' Unlike the other plain assignments, 圆台板筋, 空腔板筋 and 楞体板筋 set isHaveinterelem when
            ' their collection is non-empty.
            If arrRule.Contains("圆台板筋") Then
                CGinterelem.colInterYZYTB = colYZYTB
                If CGinterelem.colInterYZYTB IsNot Nothing AndAlso CGinterelem.colInterYZYTB.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If
            If arrRule.Contains("空腔板筋") Then
                CGinterelem.colInterYZKTB = colYZKTB
                If CGinterelem.colInterYZKTB IsNot Nothing AndAlso CGinterelem.colInterYZKTB.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If

            If arrRule.Contains("楞体板筋") Then
                CGinterelem.colInterYZLT = colYZLT
                If CGinterelem.colInterYZLT IsNot Nothing AndAlso CGinterelem.colInterYZLT.Count > 0 Then
                    isHaveinterelem = True
                End If
            End If
        End If
        ' Computed on every calculating path, but subtracted only in the overlap branch below.
        Dim dWallArea As Double = CalcCoverLB(curEle, True)


        ' Area is calculated only when the height exceeds CGCondition and the mode is not 仅扣承台板;
        ' otherwise control drops to the deduction text and no result is set here.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "仅扣承台板" Then
            ' Block mode is delegated completely and returns early, so this method writes no
            ' deduction text on that path.
            If CGAreaMethod.mode = "按块状" Then
                '按块状计算支架浇捣面积

                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, isHaveinterelem, CGinterelem, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, listOverGirder, mbGirderCondition, Nothing, colInterbottomGirder)
                Return
            Else
                If isPoleAmountByHeight Then
                    calcResult.remark += "，区间高度：" & CTDbl(zcHeight) & "m"
                End If
                Dim dadd As Integer = 0
                ' GetAddfloor returns the remark text and sets dadd through its last argument;
                ' when ZJCCondition is zero or negative, dadd stays 0.
                If ZJCCondition > 0 Then
                    calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, dadd) & "m渲染"
                    calcResult.characteristic = characteristic & "，" & dadd & "道加浇捣面积"
                End If
                ' Real intersections, or a generic-model element, select the solid-based
                ' deductions; otherwise the area-overlap helpers are used.
                If isHaveinterelem OrElse isGenericModel Then
                    Dim subSolid As Solid = cursolid  '此entelem用于计算相交构件
                    Dim subFaceArr As FaceArray = curFaceArr
                    If CGAreaMethod.mode = "仅扣承台梁" Then
                        ' Dividing by 304.8 converts millimetres to Revit's internal feet.
                        ' CutWithHalfSpace keeps the part of the solid on the side the +Z normal
                        ' points to, i.e. above zcDownHeight + CGCondition, and the faces are then
                        ' re-read from the cut solid.
                        Dim HalfSpacePlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8)) '根据厚度创建截取平面
                        subSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, HalfSpacePlane) '切割实体
                        '获取三个面
                        subFaceArr = GetPoleMoudle(subSolid)
                    End If
                    Dim ptpAreaInfo As PoleModuleInfo = GetPoleSubArea(subSolid, subFaceArr, False, CGinterelem, colInterFrom, countItem)
                    Dim dMCDSideArea As Double = 0
                    If isMCD Then
                        ' Uses the uncut cursolid even when subSolid was cut.
                        dMCDSideArea = GetMCDSideArea(cursolid, colMCD)
                    End If
                    ' The formula string lists the same terms as the result below but in a
                    ' different order, so any term change must be made in both.
                    calcResult.formula = "立柱高度" & "（" & CTDbl(len / 1000) & "+" & CTDbl(dKZLen / 1000) & "*" & nKZNum & "）" & "*" & "(" & CTDbl(dDGHeight / 1000) & "-" & CTDbl(dToDownHeight / 1000) & ")" & _
                    "-" & CTDbl(ptpAreaInfo.InterYZZModule) & "-" & CTDbl(ptpAreaInfo.InterYZLModule) & "-" & CTDbl(ptpAreaInfo.InterYZQModule) & "-" & CTDbl(ptpAreaInfo.InterYZNEQModule) & "-" & CTDbl(ptpAreaInfo.InterYZBModule) & "-" & CTDbl(ptpAreaInfo.InterYZYTBModule) & "-" & CTDbl(ptpAreaInfo.InterYZKTBModule) & "-" & CTDbl(ptpAreaInfo.InterYZLTModule) & "-" & CTDbl(ptpAreaInfo.InterZDModule) & "-" & CTDbl(ptpAreaInfo.InterZMModule) & "-" & CTDbl(ptpAreaInfo.InterDLJCModule) & "-" & CTDbl(ptpAreaInfo.InterMTJModule) & "-" & CTDbl(ptpAreaInfo.InterTXJCModule) & "-" & CTDbl(ptpAreaInfo.InterSBJCModule) & "-" & CTDbl(ptpAreaInfo.InterPoleModule) & "-" & CTDbl(ptpAreaInfo.InterTWallModule) & _
                    "-" & CTDbl(ptpAreaInfo.InterGirderModule) & "-" & CTDbl(ptpAreaInfo.InterRFQGirderModule) & "-" & CTDbl(ptpAreaInfo.InterJCLModule) & "-" & CTDbl(ptpAreaInfo.InterBoardModule) & "-" & CTDbl(ptpAreaInfo.InterStairsLandingModule) & "-" & CTDbl(ptpAreaInfo.InterMCDModule) & "-" & CTDbl(ptpAreaInfo.InterLJYModule) & "-" & CTDbl(ptpAreaInfo.InterQWallModule) & "+" & CTDbl(dMCDSideArea)
                    ' The gross term is converted from mm² by dividing by 1000 twice, while the
                    ' modules are subtracted without conversion. For example, len 2400 and a span
                    ' of 2800 give 6.72; subtracting modules totalling 0.5 leaves 6.22, plus
                    ' dMCDSideArea.
                    calcResult.result = CDbl((len + dKZLen * nKZNum) * (dDGHeight - dToDownHeight) / 1000 / 1000 - (ptpAreaInfo.InterYZZModule + ptpAreaInfo.InterYZLModule + ptpAreaInfo.InterYZQModule + ptpAreaInfo.InterYZNEQModule + ptpAreaInfo.InterYZBModule + ptpAreaInfo.InterYZYTBModule + ptpAreaInfo.InterYZKTBModule + ptpAreaInfo.InterYZLTModule + ptpAreaInfo.InterZDModule + ptpAreaInfo.InterZMModule + ptpAreaInfo.InterPoleModule + ptpAreaInfo.InterTWallModule + ptpAreaInfo.InterGirderModule + ptpAreaInfo.InterRFQGirderModule + ptpAreaInfo.InterJCLModule + ptpAreaInfo.InterBoardModule + ptpAreaInfo.InterStairsLandingModule + ptpAreaInfo.InterMCDModule + ptpAreaInfo.InterLJYModule + ptpAreaInfo.InterQWallModule + ptpAreaInfo.InterDLJCModule + ptpAreaInfo.InterMTJModule + ptpAreaInfo.InterTXJCModule + ptpAreaInfo.InterSBJCModule)) + dMCDSideArea
                Else
                    ' These helper outputs are in mm² and are all divided by 1000 twice in the
                    ' result.
                    Dim resultLJYarea As Double = 0
                    Dim resultTargetArea As Double = 0
                    Dim resultWallArea As Double = 0
                    Dim resultSplitLJYArea As Double = 0
                    Dim resultStairsArea As Double = 0
                    Dim resultCGGirderArea As Double = 0
                    Dim resultCGBoarderArea As Double = 0
                    ' The first pass covers the rebar and 天棚 collections, and its return value
                    ' starts moduleWallArea.
                    Dim moduleWallArea As Double = GetPoleModuleOverWallArea(curEle, CGinterelem.colInterYZZ, CGinterelem.colInterYZL, CGinterelem.colInterTWall, Nothing, Nothing, False, True, Nothing, bIsAddDg, CGCondition, listOverGirder, resultTargetArea, resultLJYarea, resultSplitLJYArea, colInterFrom, resultWallArea, CGinterelem.colInterYZQ, resultStairsArea, CGinterelem.colInterYZB, resultCGBoarderArea, resultCGGirderArea)
                    ' Seeded after the first wall call with whatever entries listOverGirder holds
                    ' at that point, then passed to the girder/board helper and to the second wall
                    ' call.
                    Dim ColinterbottomGirder2 As List(Of OverObjClass) = New List(Of OverObjClass)
                    If listOverGirder IsNot Nothing AndAlso listOverGirder.Count > 0 Then
                        ColinterbottomGirder2.AddRange(listOverGirder)
                    End If

                    Dim dGirderStairsArea As Double = 0
                    Dim dGirderArea As Double = 0
                    Dim dBoardArea As Double = 0
                    Dim dGirderRFQArea As Double = 0
                    Dim dGmcdArea As Double = 0
                    ' Computes overlaps with 承台板, the merged girder/检查孔 collection, the RFQ
                    ' girders and stair landings, using the same bIsAddDg and CGCondition as the
                    ' wall calls.
                    GetPoleModuleOverGirderAndBoardArea(curEle, 0, CGinterelem.colInterBoard, colInterbottomGirder, CGinterelem.listInterRFQGirder, CGinterelem.colInterStairsLanding, True, True, bIsAddDg, CGCondition, listOverGirder, Nothing, ColinterbottomGirder2, dBoardArea, dGirderArea, dGirderRFQArea, dGirderStairsArea, dGmcdArea, 0, colInterFrom)

                    ' The second pass adds the 墙裙 and 卡扣 overlaps to moduleWallArea, so both
                    ' passes are subtracted as one term.
                    moduleWallArea = moduleWallArea + GetPoleModuleOverWallArea(curEle, Nothing, Nothing, CGinterelem.colinterQwall, Nothing, CGinterelem.colInterMCD, True, True, ColinterbottomGirder2, bIsAddDg, CGCondition, Nothing, 0, 0, resultSplitLJYArea, colInterFrom, 0, Nothing, 0, Nothing, 0, resultCGGirderArea)

                    calcResult.formula = "立柱高度" & "（" & CTDbl(len / 1000) & "+" & CTDbl(dKZLen / 1000) & "*" & nKZNum & "）" & "*" & "(" & CTDbl(dDGHeight / 1000) & "-" & CTDbl(dToDownHeight / 1000) & ")" & "-" & CTDbl(resultTargetArea / 1000 / 1000) & "-" & CTDbl(resultLJYarea / 1000 / 1000) & "-" & CTDbl(resultWallArea / 1000 / 1000) & "-" & CTDbl(resultCGBoarderArea / 1000 / 1000) & "-" & CTDbl(resultStairsArea / 1000 / 1000) & "-" & CTDbl(dWallArea / 1000 / 1000) & "-" & CTDbl(moduleWallArea / 1000 / 1000) & "-" & CTDbl(dGirderArea / 1000 / 1000) & "-" & CTDbl(dGirderRFQArea / 1000 / 1000) & "-" & CTDbl(dGmcdArea / 1000 / 1000) & "-" & CTDbl(dBoardArea / 1000 / 1000) & "-" & CTDbl(dGirderStairsArea / 1000 / 1000) & "-" & CTDbl(resultCGGirderArea / 1000 / 1000) & "+" & CTDbl(resultSplitLJYArea / 1000 / 1000)
                    ' Example: len 2400 and a span of 2800 give 6,720,000 mm²; overlaps totalling
                    ' 720,000 leave 6,000,000, which is 6.0 after the two divisions.
                    calcResult.result = CDbl(((len + dKZLen * nKZNum) * (dDGHeight - dToDownHeight) - resultTargetArea - resultLJYarea - resultWallArea - resultCGBoarderArea - resultStairsArea - dWallArea - moduleWallArea - dGirderArea - dGmcdArea - dBoardArea - dGirderStairsArea - resultCGGirderArea + resultSplitLJYArea - dGirderRFQArea) / 1000 / 1000)
                End If
                ' With CGSplitMethod 仅扣承台梁, the area is multiplied by dadd from GetAddfloor, e.g.
                ' 6.0 with dadd 2 becomes 12.0. When ZJCCondition was not positive, dadd is 0 and
                ' the result becomes 0.
                If CGSplitMethod.mode = "仅扣承台梁" Then
                    calcResult.formula = "按块状，" & calcResult.formula & "*" & dadd
                    calcResult.result *= dadd

                End If
            End If
        End If
        ' Reached after every non-block path, including when the height condition fails; it passes
        ' the face array rather than the element used at the early exit.
        GetDedectionsCheckContent(curFaceArr, colInterFrom, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult) '获取扣除信息的文字描述
    End Sub


End Class
