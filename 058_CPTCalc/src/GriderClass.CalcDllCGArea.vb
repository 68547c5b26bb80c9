' Works out the formwork area of the current girder's side and bottom faces for a quantity-takeoff
' result, and writes the formula text, remarks and characteristic into the CalcResult passed in.
' The rule list first decides which neighbouring element collections take part. Those collections
' are loaded into a GirderModuleInterElem and into local collections. Two paths follow. If some
' special intersecting elements exist, a simple girder-perimeter-times-length figure is handed to
' CalcGirderMould and the method returns. Otherwise a chain of deduction helpers fills shared area
' variables, parameter collections and colDeduct in a fixed order, and the gross area minus all
' deductions is assembled at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CadLib.BasicDrawClass
Imports CadLib.ConstClass
Imports CadLib.DefineClass
Imports CadLib.Element_Class
Imports CadLib.FormsClass
Imports CadLib.PlineClass
Imports CptLib
Imports ElevationLib
Imports BaseControlLib
Imports CadLib.CommonClass
Imports CadLib.CurveClass
Imports CadLib.Element_Class.GraphiesPlotClass
Imports ElementChangeSignature

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "构件扩展参数"
    '高

    '宽

    '长

    '下翻高度

#End Region

#Region "构件集合"

    '与板相交

    '楼梯平台

    '楼梯

#End Region

    ''' <summary>
    ''' Source collections that are read here only through FilterIntersectElement with curEle, so
    ''' only members intersecting the current girder reach interElem.
    ''' </summary>
    Private colMtj As Collection,
        colDLJC As Collection,
        colJSJ As Collection,
        colTXJC As Collection,
        colSBJC As Collection

    '计算梁方法：梁侧面面积=（梁宽+梁高*2）*长度-所有构件所占面积
    Private Sub CalcDllCGArea(listSideFace As List(Of Face), bottom As Face, girderSides() As GraphicsBlock, dtLines() As GraphicsBlock,
                               ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal zcHeight As Double,
                               ByVal arrRule As ArrayList,
                               ByVal thickestBoardPly As Double,
                               ByVal colParallelGirder As Collection,
                               ByVal colParallelGirderParam As Collection,
                               ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByVal endCrossGirder As Collection,
                               ByVal colEndCrossWall As Collection,
                               ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection,
                               ByVal cgSplitMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod,
                               ByRef calcResult As CalcResult,
                               ByVal countItem As String,
                               ByVal zcHeightCondition As Double,
                               ByVal plyCondition As Double,
                               ByVal crossCondition As Double,
                               ByVal sizeCondition As Boolean,
                               ByVal characteristic As String)
        ' VB initialises these Doubles to 0, so the += accumulations below (sideSubArea,
        ' bottomArea, crossArea, crossArea2) start from zero on each call.
        Dim crossLength, crossArea, addArea, crossLength2, crossLength1, polygonArea, sideArea1, sideArea2, bottomArea, sideArea3, hjdLength, sideSubArea As Double
        Dim crossArea2, crossValue, crossValue2, endValue As Double
        ' Gathers every neighbour collection the rules enable; this is what the early
        ' CalcGirderMould path and the polygon path consume.
        Dim interElem As New GirderModuleInterElem
        ' Shared across every deduction helper below and finally passed to
        ' GetDedectionsCheckContent, so each helper adds to the same list rather than replacing
        ' it.
        Dim colDeduct As New Collection
        Dim hasInterElem As Boolean = False
        Dim colYPInter As Collection = Nothing
        Dim colPoleInter As Collection = Nothing
        Dim colGirderInter As Collection = Nothing
        Dim colParallelParam As Collection = Nothing
        Dim colBoardInter As Collection = Nothing
        Dim colWallInter As Collection = Nothing
        Dim colHJDInter As Collection = Nothing
        Dim colTYTGInter As Collection = Nothing
        Dim colLJYParamInter As Collection = Nothing
        Dim colLJYInter As Collection = Nothing
        Dim colLandingInter As Collection = Nothing
        Dim isCrossGirder2017 As Boolean = False
        Dim isCrossGirder As Boolean = False
        Dim hasBottom As Boolean = True
        Dim isPolygon As Boolean = False
        Dim wallRule1 As Boolean = True
        Dim wallRule2 As Boolean = True
        Dim wallRule3 As Boolean = True
        Dim wallRule4 As Boolean = True
        Dim subArea1, subArea2, subArea3, subArea4, subArea5, subArea6, subArea7 As Double
        Dim addFloorCount As Integer
        Dim slantedCount As Double

        ' Each matching rule entry switches on one kind of neighbour. A null or empty arrRule
        ' leaves all of interElem empty and hasInterElem False, so the detailed deduction path is
        ' taken.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("") Then
                colPoleInter = colKQZ
                interElem.colInterPole = colKQZ
                slantedCount = 0
                ' Only slanted column family instances count here. Plain columns are still handed
                ' on as colPoleInter but do not, by themselves, force the early path.
                For Each elem As Element In colKQZ
                    If TypeOf elem Is FamilyInstance AndAlso CType(elem, FamilyInstance).IsSlantedColumn Then
                        slantedCount += 1
                    End If
                Next
                If slantedCount > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                ' Passing True to FilterIntersectElement narrows this collection to elements
                ' meeting curEle. A non-empty result routes the calculation to CalcGirderMould.
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterStairs = colStairs
                If interElem.colInterStairs IsNot Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            ' All four wall rules share the same colWallInter source. The flags only tell
            ' CalcModulePoleWallArea and the polygon step which wall cases to apply.
            If arrRule.Contains("") Then
                colWallInter = colTwall
                wallRule1 = True
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                colWallInter = colTwall
                wallRule2 = True
            End If
            If arrRule.Contains("") Then
                colWallInter = colTwall
                wallRule3 = True
            End If
            If arrRule.Contains("") Then
                colWallInter = colTwall
                wallRule4 = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
                colGirderInter = colGirder
            End If
            If arrRule.Contains("") Then
                colBoardInter = colFloor
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("") Then
                colHJDInter = colHJD
                interElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("") Then
                colTYTGInter = colTYTGParam
                interElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("") Then
                hasBottom = True
            End If
            ' Unlike the rule just above, this one also supplies the parallel-girder parameters
            ' and selects GetCrossGirderLengthArea2017_New later on. That changes which cross
            ' length (crossLength versus crossLength1/2) appears in the final result.
            If arrRule.Contains("") Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
                colGirderInter = colGirder
                colParallelParam = colParallelGirderParam
                isCrossGirder2017 = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterGirder1 = colCrossGirder1
                colGirderInter = colGirder
                colParallelParam = colParallelGirderParam
                isCrossGirder = True
            End If
            If arrRule.Contains("") Then
                isPolygon = True
            End If
            If arrRule.Contains("") Then
                colLandingInter = colStairsLanding
                interElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("") Then
                interElem.colInterYX = colYX
            End If
            If arrRule.Contains("") Then
                colLJYParamInter = colLJYParam
                colLJYInter = colLJY
                interElem.colInterLJY = colLJY
            End If
            If arrRule.Contains("") Then
                colYPInter = colYP
                interElem.colInterYP = colYP
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("") Then
                ' Both this rule and the next copy into the same colInterYZQ, so enabling both
                ' merges the two sources into one collection.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInterElem = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    hasInterElem = True
                End If
            End If
        End If

        ' Reset before any helper writes to them, because the result formulas subtract every
        ' subArea whether or not the step that fills it ran.
        subArea1 = 0
        subArea2 = 0
        subArea3 = 0
        subArea4 = 0
        subArea5 = 0
        subArea6 = 0
        subArea7 = 0
        addFloorCount = 0
        ' Called before anything compares against PubModule.CGCondition or uses
        ' PubModule.ZJCCondition, both of which the gate and the floor count rely on.
        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)

        Dim girderBlocks() As GraphicsBlock
        Dim colBottomParam, colSideParam1, colSideParam2, colHJDParam, colCrossParam As Collection
        Dim girderInterArea As Double

        ' Area is only produced when zcHeight lies in (CGCondition, zcHeightCondition], the
        ' section width*height is at most crossCondition, and sizeCondition is off. For example,
        ' 200 by 500 gives 100000, which must not exceed crossCondition.
        If zcHeight > PubModule.CGCondition AndAlso zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then
            ' Fast path when a special intersecting element was found. The gross figure is
            ' delegated to CalcGirderMould, and the detailed deductions below are skipped.
            If hasInterElem AndAlso Not isAnGirder Then
                If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                    calcResult.remark &= "" & CTDbl(zcHeight) & ""
                End If
                If PubModule.ZJCCondition > 0 Then
                    ' CInt rounds to the nearest integer, with halves going to the even number,
                    ' before GetAddfloor sees the heights. addFloorCount stays 0 when ZJCCondition
                    ' is not positive.
                    calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, addFloorCount) & ""
                    calcResult.characteristic = characteristic & "" & addFloorCount & ""
                End If
                If hasBottom Then
                    ' With width 200, height 500 and length 6000, the result is (2*0.5+0.2)*6 =
                    ' 7.2. Without a bottom it would be 2*0.5*6 = 6.0.
                    calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000)
                    calcResult.result = 2 * (height / 1000) * (length / 1000)
                End If
                ' CalcGirderMould receives the raw calcResult and adjusts it using the gathered
                ' neighbours and the wall, bottom and polygon flags.
                CalcGirderMould(interElem, wallRule1, wallRule2, wallRule3, wallRule4, hasBottom, isPolygon, countItem, calcResult)
                ' The split mode multiplies the whole area by addFloorCount. If GetAddfloor was
                ' not called, the count is 0 and the result becomes 0.
                If cgSplitMethod.mode = "" Then
                    calcResult.formula = "" & calcResult.formula & "" & addFloorCount
                    calcResult.result *= addFloorCount
                End If
                ' Returning here means GetDedectionsCheckContent and GetSideFaceCheckContent at
                ' the end are not run for this path.
                Return
            End If
            If isGirderAmountByHeight Then
                calcResult.remark &= "" & CTDbl(zcHeight) & ""
            End If
            ' These start as Nothing and are handed through the helpers below in order. The hole
            ' length step and the pole/wall step run before the cross-girder and side-face steps
            ' that take the same girderBlocks and parameter collections.
            girderBlocks = Nothing
            colBottomParam = Nothing
            colSideParam1 = Nothing
            colSideParam2 = Nothing
            colHJDParam = Nothing
            ' The returned length is later subtracted from the girder length, so the whole
            ' perimeter band over that length is removed: (width+2*height)*hjdLength.
            hjdLength = CalcHJDLen1(colHJDInter, girderBlocks, colBottomParam, colHJDParam, colDeduct)
            ' Fills subArea1 to subArea7 for the columns, walls and other structural neighbours,
            ' and adds the matching bottom and side parameters and deductions that later steps
            ' read.
            CalcModulePoleWallArea(curEle, girderSides, hasBottom, False, wallRule1, wallRule2, wallRule3, wallRule4, interElem.colInterYZL, colPoleInter, colWallInter, False, PubModule.CGCondition, zcDownHeight, girderBlocks, subArea2, subArea6, subArea7, colBottomParam, colSideParam1, colSideParam2, colDeduct, subArea3, interElem.colInterYZQ, subArea5, interElem.colInterYZB, subArea4, subArea1, interElem.colInterYZZ)
            hasBottom = True
            colCrossParam = Nothing
            ' Yields crossLength, crossArea and addArea. The 2017 branch of the final formula
            ' subtracts the first two and adds addArea back.
            If isCrossGirder2017 Then
                GetCrossGirderLengthArea2017_New(curEle, girderSides, hasBottom, False, girderBlocks, colSideParam1, colSideParam2, colGirderInter, crossLength, crossArea, crossValue, colCrossParam, addArea, 0, colDeduct)
                ' The cross-girder parameters are merged into the bottom collection and both side
                ' collections, so later side and bottom deductions take them into account.
                AddParam(colBottomParam, colCrossParam)
                AddParam(colSideParam1, colCrossParam)
                AddParam(colSideParam2, colCrossParam)
            End If
            ' Forced on here, so whenever the 2017 rule is absent, GetCrossGirderLength and
            ' SubEndPointGirder run regardless of the rule list.
            isCrossGirder = True
            If Not isCrossGirder2017 Then
                If isCrossGirder Then
                    Dim crossElems1 As New ElementArray
                    Dim crossElems2 As New ElementArray
                    Dim colEndParam As Collection = Nothing
                    GetCrossGirderLength(colGirderInter, girderSides, hasBottom, colSideParam1, colSideParam2, girderBlocks, crossLength1, crossLength2, crossElems1, crossElems2, colCrossParam, crossValue2, crossArea2, colEndParam, colDeduct)
                    ' Adjusts crossLength1/crossLength2 for girders met at the girder's end
                    ' points, using the elements GetCrossGirderLength collected for each side.
                    SubEndPointGirder(curEle, girderBlocks, crossElems1, crossElems2, crossLength2, crossLength1, endValue, colCrossParam, colEndParam, colDeduct)
                    AddParam(colBottomParam, colCrossParam)
                    AddParam(colSideParam1, colCrossParam)
                    AddParam(colSideParam2, colCrossParam)
                End If
            End If
            ' girderInterArea is shared by both side calls and the bottom call, so it collects
            ' their girder-overlap share before being folded into crossArea.
            girderInterArea = 0
            If girderSides IsNot Nothing Then
                ' girderSides needs at least two entries; index 0 pairs with colSideParam1 and
                ' index 1 with colSideParam2. sideArea1, sideArea2, sideArea3 and bottomArea are
                ' passed to both calls.
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colBoardInter, colLandingInter, colParallelGirder, colParallelParam, colSideParam1, colTYTGInter, Nothing, colLJYParamInter, colYPInter, False, girderInterArea, sideArea1, sideArea2, 0, bottomArea, sideArea3, colDeduct)
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colBoardInter, colLandingInter, colParallelGirder, colParallelParam, colSideParam2, colTYTGInter, Nothing, colLJYParamInter, colYPInter, False, girderInterArea, sideArea1, sideArea2, 0, bottomArea, sideArea3, colDeduct)
            End If
            If hasBottom Then
                ' Adds the bottom-face deduction for floors, the parameters in colLJYInter and
                ' parallel girders, using the parameters gathered for the bottom.
                bottomArea += GetGirderBottomSubArea(colLJYInter, colBottomParam, colBoardInter, colParallelParam, colParallelParam, girderInterArea, sideSubArea, colDeduct)
            End If
            ' Only the 2017 formula subtracts crossArea. The other formula relies on
            ' crossLength1/crossLength2 instead.
            crossArea += girderInterArea
            crossArea2 += girderInterArea
            ' For polygon-section girders, polygonArea is recomputed from the real side faces and
            ' added back in the final result.
            If isPolygon Then
                polygonArea = 0
                Dim mbLength As Double = 0
                Dim mbLength2 As Double = 0
                Dim colPolygonParam As Collection = Nothing
                Dim polygonBottom As Face = Nothing
                Dim polygonValue1 As Double = 0
                Dim polygonValue2 As Double = 0
                Dim listFace As New List(Of Face)
                GetPolygonGirderMBLength(PubModule.m_app, curEle, mbLength, 0, mbLength2, colPolygonParam, polygonBottom, polygonValue1, polygonValue2, listSideFace, listFace)
                Dim isInter As Boolean = False
                GetPolygonGirderIntersectMouldArea2(curEle, wallRule1, wallRule2, wallRule3, wallRule4, isPolygon, colPolygonParam, interElem, hasBottom, polygonBottom, polygonArea, colDeduct, countItem, isInter)
            End If
        End If

        ' Both branches repeat the gate and also require Not isAnGirder. For such girders the
        ' deductions are computed but no formula or result is written; only the check content
        ' below is added.
        If isCrossGirder2017 Then
            If Not isAnGirder AndAlso zcHeight > PubModule.CGCondition AndAlso zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then
                If PubModule.ZJCCondition > 0 Then
                    calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, addFloorCount) & ""
                    calcResult.characteristic = characteristic & "" & addFloorCount & ""
                End If
                calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000) &
                    "" & CTDbl(hjdLength / 1000) & "" & CTDbl(crossLength / 1000) &
                    "" & CTDbl(polygonArea / 1000 / 1000) & "" & CTDbl(crossArea / 1000 / 1000) &
                    "" & CTDbl(subArea1 / 1000 / 1000) & "" & CTDbl(subArea2 / 1000 / 1000) &
                    "" & CTDbl(subArea3 / 1000 / 1000) & "" & CTDbl(subArea4 / 1000 / 1000) &
                    "" & CTDbl(subArea5 / 1000 / 1000) & "" & CTDbl(subArea6 / 1000 / 1000) &
                    "" & CTDbl(subArea7 / 1000 / 1000) & "" & CTDbl(sideArea1 / 1000 / 1000) &
                    "" & CTDbl(sideArea2 / 1000 / 1000) & "" & CTDbl(sideSubArea / 1000 / 1000) &
                    "" & CTDbl(sideArea3 / 1000 / 1000) & "" & CTDbl(bottomArea / 1000 / 1000) &
                    "" & CTDbl(addArea / 1000 / 1000)
                ' Example with width 200, height 500, length 6000, crossLength 300 and all other
                ' terms 0: 1200*5700/1e6 = 6.84. Every area term is divided by 1000*1000, the same
                ' scale as the displayed formula.
                calcResult.result = ((width + height * 2) * (length - crossLength - hjdLength) + addArea + polygonArea - subArea1 - subArea2 - subArea3 - subArea4 - subArea5 - crossArea - subArea6 - subArea7 - sideArea1 - sideSubArea - sideArea2 - sideArea3 - bottomArea) / 1000 / 1000
                If cgSplitMethod.mode = "" Then
                    calcResult.formula = "" & calcResult.formula & "" & addFloorCount
                    calcResult.result *= addFloorCount
                End If
            End If
        ElseIf Not isAnGirder AndAlso zcHeight > PubModule.CGCondition AndAlso zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then
            If PubModule.ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, cgAddFloorMethod.mode, addFloorCount) & ""
                calcResult.characteristic = characteristic & "" & addFloorCount & ""
            End If
            calcResult.formula = "" & CTDbl(width / 1000) & "" & CTDbl(height / 1000) & "" & CTDbl(length / 1000) &
                "" & CTDbl(hjdLength / 1000) & "" & CTDbl(crossLength1 / 1000) & "" & CTDbl(crossLength2 / 1000) &
                "" & CTDbl(subArea2 / 1000 / 1000) & "" & CTDbl(subArea6 / 1000 / 1000) &
                "" & CTDbl(polygonArea / 1000 / 1000) & "" & CTDbl(sideSubArea / 1000 / 1000) &
                "" & CTDbl(sideArea1 / 1000 / 1000) & "" & CTDbl(sideArea2 / 1000 / 1000) &
                "" & CTDbl(sideArea3 / 1000 / 1000) & "" & CTDbl(bottomArea / 1000 / 1000)
            ' This version subtracts both cross lengths and leaves out crossArea and addArea.
            ' Example: 200, 500, 6000 with crossLength1 = crossLength2 = 250 gives 1200*5500/1e6 =
            ' 6.6.
            calcResult.result = ((width + height * 2) * (length - crossLength1 - crossLength2 - hjdLength) + polygonArea - subArea1 - subArea2 - subArea3 - subArea4 - subArea5 - subArea6 - subArea7 - sideArea1 - sideSubArea - sideArea2 - sideArea3 - bottomArea) / 1000 / 1000
            ' Same floor multiplier as the fast path; it is applied after the formula text is
            ' built, so the count is appended to the text.
            If cgSplitMethod.mode = "" Then
                calcResult.formula = "" & calcResult.formula & "" & addFloorCount
                calcResult.result *= addFloorCount
            End If
        End If
        ' Builds the check content from the accumulated colDeduct and the side faces. It runs
        ' whether or not a result was written above.
        GetDedectionsCheckContent(listSideFace, colDeduct, MemoryProperDataClass.CurType, countItem, calcResult)
        GetSideFaceCheckContent(False, isPolygon, Nothing, calcResult)
    End Sub
End Class
