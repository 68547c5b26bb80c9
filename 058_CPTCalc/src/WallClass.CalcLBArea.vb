' Computes a surface area in square metres for the current element, curEle, and writes both a
' readable formula and the numeric value into calcResult. The matched rule list decides which of
' the class's neighbour collections (columns, walls, girders, ring beams, openings, floors,
' boards) take part as deductions. Walls take a dedicated path. It measures one side as (length +
' half the ceiling term) × net height, subtracts openings and the skirting strips, doubles that,
' adds length × ply, subtracts the accumulated contact areas and then exits. Any other element
' takes its mould faces from its solid and subtracts the intersection areas from them. All inputs
' are in millimetres, so every area is divided by 1000 twice.
Imports Autodesk.Revit.DB

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算基于自己的面积，
    ''' </summary>
    ''' <param name="thisLen">墙长度</param>
    ''' <param name="arrRule">匹配上的模数规则索引</param>
    ''' <param name="mcdArea">模数面厚投影面积(或者立模面投影面积)</param>
    ''' <param name="doorFormula">门洞面积公式</param>
    ''' <param name="holeFormula">孔空洞面积公式</param>
    ''' <param name="bayFormula">窗洞面积公式</param>
    ''' <param name="windowFormula">窗户面积公式</param>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcLBArea(ByVal thisLen As Double, ByVal arrRule As System.Collections.ArrayList, ByVal mcdArea As Double,
                       ByVal doorFormula As String, ByVal holeFormula As String, ByVal bayFormula As String, ByVal windowFormula As String,
                       ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' These stay empty, and mcdArea1 stays 0, unless a door/window or hole rule matched at
        ' 225, so the opening deduction text and value are blank in every other case.
        Dim windowFormula1 As String = String.Empty
        Dim doorFormula1 As String = String.Empty
        Dim holeFormula1 As String = String.Empty
        Dim bayFormula1 As String = String.Empty
        Dim mcdArea1 As Double = 0.0
        Dim thisSld As Autodesk.Revit.DB.Solid = Nothing
        ' Filled only on the non-wall path, where GetLBMouldFaces receives it and it becomes the
        ' base term of the formula at 365.
        Dim lbArea As Double = 0
        Dim colLBmould As Microsoft.VisualBasic.Collection = Nothing

        '墙扣减墙面积
        Dim twanArea As Double = 0.0
        '墙扣减圈梁梁面积
        Dim girderArea As Double = 0.0
        '墙扣减圈梁构造柱面积
        Dim gpoleArea As Double = 0.0
        '墙扣减圈梁圈梁面积
        Dim qlArea As Double = 0.0

        '墙D碰到的板厚+墙厚
        Dim damaodvd1 As Double = 0
        '是否有吊顶
        Dim isHaveCeiling As Boolean = False

        ' This single ceiling collection goes to nearly every helper below and to
        ' GetDedectionsCheckContent at the end, so anything one call stores in it is visible to
        ' the calls after it.
        Dim colCeiling As New Microsoft.VisualBasic.Collection
        ' Both of these are built from the ring-beam group at 114–115 and then consumed by
        ' CalcSubLTJ, GetCrossGirderModule1 and GetIntersectModuleNotTangent.
        Dim colTwallQL As New Microsoft.VisualBasic.Collection
        Dim colTwallQLFL As New Microsoft.VisualBasic.Collection

        ' With a null or empty rule list nothing is computed and calcResult is left exactly as the
        ' caller passed it.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colRuleKPole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleQPole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleKQPole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleGPole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRulePole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleTwall As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleQwall As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleWall As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleGirder As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleGirderQLFL As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleQL As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleFL As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleQLFL As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleGL As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleCT As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleFloor As Microsoft.VisualBasic.Collection = Nothing
            '墙面层带面积
            Dim ctArea As Double = 0.0
            Dim colRuleLB As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleLB1 As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleLB2 As Microsoft.VisualBasic.Collection = Nothing
            '墙面栏板面积
            Dim flArea As Double = 0.0
            '墙扣减圈梁过梁面积
            Dim glArea As Double = 0.0
            Dim colRuleMCHole As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleMC As Microsoft.VisualBasic.Collection = Nothing
            Dim colRuleHole As Microsoft.VisualBasic.Collection = Nothing
            Dim isRuleMC As Boolean = False
            Dim isRuleHole As Boolean = False

            ' Each check points a local alias at the class-level collection only when its rule key
            ' is present. The alias refers to the same Collection object and is not a copy, and an
            ' absent key leaves it Nothing so that category adds no deduction.
            If arrRule.Contains("") Then
                colRuleKPole = colKPole
            End If
            If arrRule.Contains("") Then
                colRuleQPole = colQPole
            End If
            If arrRule.Contains("") Then
                colRuleGPole = colGPole
            End If
            ' Two chained merges fold the up-to-three column groups into colRulePole, which is the
            ' only column set the area helpers receive.
            AddTwoCollection(colRuleKPole, colRuleQPole, colRuleKQPole)
            AddTwoCollection(colRuleKQPole, colRuleGPole, colRulePole)
            If arrRule.Contains("") Then
                colRuleTwall = colTwall
            End If
            If arrRule.Contains("") Then
                colRuleQwall = colQwall
            End If
            ' The two wall groups are merged into colRuleWall, which is handed to the sub-length,
            ' ceiling and side-face helpers.
            AddTwoCollection(colRuleTwall, colRuleQwall, colRuleWall)
            If arrRule.Contains("") Then
                colRuleGirder = colGirder
            End If
            If arrRule.Contains("") Then
                colRuleQL = colQL
            End If
            If arrRule.Contains("") Then
                colRuleFL = colFL
            End If
            If arrRule.Contains("") Then
                colRuleGL = colGL
            End If
            If arrRule.Contains("") Then
                colRuleCT = colCT
            End If
            ' The chain builds QL+FL, then adds GL to give colTwallQL, then adds CT to give
            ' colTwallQLFL. The girder group is merged separately with QL+FL for the over-girder
            ' ply at 223.
            AddTwoCollection(colRuleQL, colRuleFL, colRuleQLFL)
            AddTwoCollection(colRuleQLFL, colRuleGL, colTwallQL)
            AddTwoCollection(colTwallQL, colRuleCT, colTwallQLFL)
            AddTwoCollection(colRuleGirder, colRuleQLFL, colRuleGirderQLFL)
            ' Either of two keys enables openings, and isRuleMC records that so that the opening
            ' formulas and mcdArea are subtracted at 225.
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                colRuleMC = colMC
                isRuleMC = True
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                colRuleHole = colHole
                isRuleHole = True
            End If
            AddTwoCollection(colRuleMC, colRuleHole, colRuleMCHole)
            ' The ceiling flag gates the two edge faces (189, 200) and the CalcDTLen term. Without
            ' it, damaodvd1 is zero.
            If arrRule.Contains("") Then
                isHaveCeiling = True
            End If
            If arrRule.Contains("") Then
                colRuleFloor = colFloor
            End If
            ' The three board collections are enabled together. colRuleLB feeds the side-face
            ' helper, colRuleLB1 feeds both paths, and colRuleLB2 is used only on the solid path.
            If arrRule.Contains("") Then
                colRuleLB = colLB
                colRuleLB1 = colLB1
                colRuleLB2 = colLB2
            End If

            ' The wall path ends in Exit Sub at 349, so the solid-based calculation from 352 on
            ' runs only for non-wall elements.
            If TypeOf curEle Is Autodesk.Revit.DB.Wall Then  '如果是墙体特殊处理，因为要计算墙体侧面面积。

                Dim wallSideThickness As Double = 0.0
                Dim sldsMCObj() As CadLib.GraphicsBlock = Nothing
                Dim sideMCObjs As New Microsoft.VisualBasic.Collection '墙体造型体侧面的面
                ' Side faces are measured below only when exactly two are returned. Any other
                ' count skips both side deductions.
                Dim wallSideObjs As Microsoft.VisualBasic.Collection = GetWallSideObj(curEle, False)
                Dim mouldDaoMaoMCObjs As New Microsoft.VisualBasic.Collection '条带面

                Dim side1Obj As CadLib.GraphicsBlock = Nothing
                Dim side2Obj As CadLib.GraphicsBlock = Nothing
                Dim edge1Obj As CadLib.GraphicsBlock = Nothing
                Dim edge2Obj As CadLib.GraphicsBlock = Nothing
                Dim extrusionLen As Double = 0.0
                Dim outsideWallAreas As Double = 0.0
                Dim colNotParallelHZ As Microsoft.VisualBasic.Collection = Nothing
                Dim colNotParallelEdges As Microsoft.VisualBasic.Collection = GetNotParallelEdges(curEle, False) '非平行于外壳面的两或四条边之中单根边的宽度

                '墙扣减圈梁面积
                Dim qwanArea As Double = 0.0
                Dim wallGpoleArea As Double = 0.0
                Dim wallQlArea As Double = 0.0

                '计算吊顶裸露的面积
                CalcSubLen(colRuleWall, CurGraphy, sldsMCObj, outsideWallAreas, mouldDaoMaoMCObjs)
                '计算柱面积
                CalcPoleLen(colRulePole, CurGraphy, False, sldsMCObj, wallSideThickness, sideMCObjs, colCeiling)

                ' Collection indexing is 1-based here, so items 1 and 2 are the two wall faces.
                If wallSideObjs IsNot Nothing AndAlso wallSideObjs.Count = 2 Then
                    side1Obj = wallSideObjs(1)

                    If TypeOf side1Obj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then

                        ' A polyline side is replaced by the GetIntOutWallObj1 result before it is
                        ' measured, and any other shape is passed through as is.
                        side1Obj = GetIntOutWallObj1(curEle, side1Obj)

                    End If

                    ' The same girderArea, twanArea, qwanArea, wallGpoleArea and wallQlArea
                    ' variables go to every side and edge call and are subtracted once at 342. A
                    ' fresh empty collection is passed as the last argument on each call.
                    GetWQMAreaBoardAreaByEntity(curEle, side1Obj, 1, colRulePole, colRuleWall, colNotParallelHZ, colRuleFloor, colRuleLB, Nothing, girderArea, twanArea, qwanArea, wallGpoleArea, wallQlArea, colCeiling, New Microsoft.VisualBasic.Collection)
                End If
                If wallSideObjs IsNot Nothing AndAlso wallSideObjs.Count = 2 Then
                    side2Obj = wallSideObjs(2)

                    If TypeOf side2Obj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then

                        side2Obj = GetIntOutWallObj1(curEle, side2Obj)

                    End If
                    GetWQMAreaBoardAreaByEntity(curEle, side2Obj, 1, colRulePole, colRuleWall, colNotParallelHZ, colRuleFloor, colRuleLB, Nothing, girderArea, twanArea, qwanArea, wallGpoleArea, wallQlArea, colCeiling, New Microsoft.VisualBasic.Collection)
                End If

                ' The non-parallel edges are fetched again here, and this value replaces the one
                ' from 153 before the edge checks use it.
                colNotParallelEdges = GetNotParallelEdges(curEle, False) '非平行于外壳面的两或四条边之中单根边的宽度

                ' The end edges count toward deductions only when a ceiling rule matched and
                ' exactly two edges exist.
                If isHaveCeiling AndAlso colNotParallelEdges IsNot Nothing AndAlso colNotParallelEdges.Count = 2 Then
                    edge1Obj = colNotParallelEdges(1)

                    If TypeOf edge1Obj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then
                        edge1Obj = GetIntOutWallObj1(curEle, edge1Obj)
                    End If

                    GetWQMAreaBoardAreaByEntity(curEle, edge1Obj, 1, colRulePole, colRuleWall, colNotParallelHZ, colRuleFloor, colRuleLB, Nothing, girderArea, twanArea, qwanArea, wallGpoleArea, wallQlArea, colCeiling, New Microsoft.VisualBasic.Collection)

                End If

                If isHaveCeiling AndAlso extrusionLen = 0 AndAlso colNotParallelEdges IsNot Nothing AndAlso colNotParallelEdges.Count = 2 Then
                    edge2Obj = colNotParallelEdges(2)

                    If TypeOf edge2Obj Is CadLib.PolyLineBlock AndAlso TypeOf curEle Is Autodesk.Revit.DB.Wall Then
                        edge2Obj = GetIntOutWallObj1(curEle, edge2Obj)
                    End If

                    GetWQMAreaBoardAreaByEntity(curEle, edge2Obj, 1, colRulePole, colRuleWall, colNotParallelHZ, colRuleFloor, colRuleLB, Nothing, girderArea, twanArea, qwanArea, wallGpoleArea, wallQlArea, colCeiling, New Microsoft.VisualBasic.Collection)

                End If

                If isHaveCeiling Then
                    ' CalcDTLen's result is added at half weight to the length, so a value of 400
                    ' lengthens each side by 200 mm.
                    damaodvd1 = CalcDTLen(colRuleWall, colRulePole, Nothing, Nothing, Nothing, Nothing, colCeiling)
                End If

                If isHaveCeiling = False Then
                    damaodvd1 = 0.0
                End If

                Dim colHole_QL1 As New Microsoft.VisualBasic.Collection
                AddTwoCollection(sideMCObjs, mouldDaoMaoMCObjs, colHole_QL1)
                Dim sJhbs As String = ""
                Dim colJhbs As New Microsoft.VisualBasic.Collection
                ' This ply is subtracted from height in the result. sJhbs is appended after the
                ' height in the formula text, and colJhbs and colHole_QL1 are passed along with
                ' it.
                Dim dWallOverGirderBoardPly As Double = GetWallOverGirderBoardPlyByEntity(curEle, False, False, 1, False, colRuleGirderQLFL, Nothing, colHole_QL1, colJhbs, colCeiling, sJhbs)

                If isRuleMC OrElse isRuleHole Then
                    windowFormula1 = windowFormula
                    doorFormula1 = doorFormula
                    holeFormula1 = holeFormula
                    bayFormula1 = bayFormula
                    mcdArea1 = mcdArea
                End If

                ' The text shows (length + half ceiling term)×(height plus sJhbs), followed by the
                ' four opening formulas, which are empty unless an opening rule matched.
                calcResult.formula = "（" & CTDbl(thisLen / 1000) & "+" & CTDbl(damaodvd1 / 1000 / 2) & "）" & "×（" & CTDbl(height / 1000) & sJhbs & ")-" & windowFormula1 & doorFormula1 & holeFormula1 & bayFormula1

                ' Example: thisLen 6000, damaodvd1 400, height 3000, ply-over-girder 100, mcdArea1
                ' 2,000,000 gives (6000+200)×2900/10⁶ − 2 = 17.98 − 2 = 15.98 m².
                calcResult.result = (thisLen + damaodvd1 / 2) * (height - dWallOverGirderBoardPly) / 1000 / 1000 - mcdArea1 / 1000 / 1000

                '--------------踢脚相关变量------------------
                'a0与TCHole重合,单位：mm
                Dim tthmA0Len() As Integer = Nothing
                'a1与Door重合，单位：mm
                Dim tthmA1Len() As Integer = Nothing
                'a2与Bay重合，单位：mm
                Dim tthmA2Len() As Integer = Nothing
                'a3实际墙长-A0-A1-A2，单位：mm
                Dim tthmA3Len() As Integer = Nothing

                'a0与TCHole重合的A0对应的圈梁高度，单位：mm
                Dim tthmB0Height() As Integer = Nothing
                'a1与Door重合的A1对应的圈梁高度，单位：mm
                Dim tthmB1Height() As Integer = Nothing
                'a2与Bay重合的A2对应的圈梁高度，单位：mm
                Dim tthmB2Height() As Integer = Nothing
                Dim tthmB3Height() As Integer = Nothing

                'a0与TCHole重合的A0对应的踢脚高度，单位：mm
                Dim tthmC0Height() As Integer = Nothing
                'a1与Door重合的A1对应的踢脚高度，单位：mm
                Dim tthmC1Height() As Integer = Nothing
                'a2与Bay重合的A2对应的踢脚高度，单位：mm
                Dim tthmC2Height() As Integer = Nothing
                Dim tthmC3Height() As Integer = Nothing

                'a0与TCHole重合的A0对应的踢脚面积，单位：㎡
                Dim tthmD0Area() As Double = Nothing
                'a1与Door重合的A1对应的踢脚面积，单位：㎡
                Dim tthmD1Area() As Double = Nothing
                'a2与Bay重合的A2对应的踢脚面积，单位：㎡
                Dim tthmD2Area() As Double = Nothing
                'A3对应的踢脚面积，单位：㎡
                Dim tthmD3Area() As Double = Nothing
                Dim tthmD4Area() As Double = Nothing

                ' CalcSubLTJ returns parallel arrays per segment group. The A arrays hold lengths
                ' and the C arrays hold skirting heights, and only these two are used in the
                ' subtractions below. Each C array must be at least as long as its A array.
                CalcSubLTJ(colTwallQLFL, colRuleMCHole, colRuleGirder, tthmA0Len, tthmB0Height, tthmC0Height, tthmD0Area, tthmA1Len, tthmB1Height, tthmC1Height, tthmD1Area, _
                           tthmA2Len, tthmB2Height, tthmC2Height, tthmD2Area, tthmA3Len, tthmB3Height, tthmC3Height, tthmD3Area, tthmD4Area, colHole_QL1, False)

                ' This builds "-（a×c+a×c）" and removes the trailing "+" with Substring. Example:
                ' A0 = [900, 1200] and C0 = [100, 100] give "-（0.9×0.1+1.2×0.1）" and subtract 0.21
                ' m².
                If tthmA0Len IsNot Nothing AndAlso tthmA0Len.Length > 0 Then
                    calcResult.formula &= "-（"

                    For i As Integer = 0 To tthmA0Len.Length - 1

                        calcResult.formula &= CTDbl(tthmA0Len(i) / 1000) & "×" & CTDbl(tthmC0Height(i) / 1000) & "+"
                        calcResult.result -= (tthmA0Len(i) * tthmC0Height(i) / 1000 / 1000)

                    Next

                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    calcResult.formula &= "）"

                End If

                ' The A1/C1 group is handled the same way as A0, each piece subtracting length ×
                ' skirting height.
                If tthmA1Len IsNot Nothing AndAlso tthmA1Len.Length > 0 Then
                    calcResult.formula &= "-（"

                    For i As Integer = 0 To tthmA1Len.Length - 1

                        calcResult.formula &= CTDbl(tthmA1Len(i) / 1000) & "×" & CTDbl(tthmC1Height(i) / 1000) & "+"
                        calcResult.result -= (tthmA1Len(i) * tthmC1Height(i) / 1000 / 1000)

                    Next

                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    calcResult.formula &= "）"

                End If
                ' The A2/C2 group follows the same pattern, and the text stays in step with the
                ' subtracted value.
                If tthmA2Len IsNot Nothing AndAlso tthmA2Len.Length > 0 Then
                    calcResult.formula &= "-（"

                    For i As Integer = 0 To tthmA2Len.Length - 1

                        calcResult.formula &= CTDbl(tthmA2Len(i) / 1000) & "×" & CTDbl(tthmC2Height(i) / 1000) & "+"
                        calcResult.result -= (tthmA2Len(i) * tthmC2Height(i) / 1000 / 1000)
                    Next

                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    calcResult.formula &= "）"

                End If

                ' The A3/C3 group is the remaining wall length outside the other three groups and
                ' is subtracted the same way.
                If tthmA3Len IsNot Nothing AndAlso tthmA3Len.Length > 0 Then
                    calcResult.formula &= "-（"

                    For i As Integer = 0 To tthmA3Len.Length - 1

                        calcResult.formula &= CTDbl(tthmA3Len(i) / 1000) & "×" & CTDbl(tthmC3Height(i) / 1000) & "+"
                        calcResult.result -= (tthmA3Len(i) * tthmC3Height(i) / 1000 / 1000)

                    Next

                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                    calcResult.formula &= "）"

                End If

                Dim dWqlb As Double = 0.0
                ' dWqlb is passed in at 0 and subtracted once, after the doubling, at 342.
                GetCrossGirderModule1(curEle, 1, True, colRuleGirder, colRuleLB1, colRuleFloor, colRuleQwall, colRuleMCHole, Nothing, Nothing, colTwallQLFL, colHole_QL1, Nothing, 0, dWqlb, Nothing, colCeiling, "")

                ' The text wraps the one-side expression and multiplies it by 2 for both
                ' sides. It then adds length×ply once, not doubled, and subtracts the girder,
                ' wall, column, ring-beam and dWqlb areas once each.
                calcResult.formula = "（" & calcResult.formula & "）" & "×2" & "+" & CTDbl(thisLen / 1000) & "×" & CTDbl(ply / 1000) & "-" & CTDbl(girderArea / 1000 / 1000) & "-" & CTDbl(twanArea / 1000 / 1000) & "-" & CTDbl(wallGpoleArea / 1000 / 1000) & "-" & _
                                        CTDbl(wallQlArea / 1000 / 1000) & "-" & CTDbl(qwanArea / 1000 / 1000) & "-" & CTDbl(dWqlb / 1000 / 1000)
                ' Continuing the example with 15.98 and no skirting: 31.96 plus 6000 × ply 200 /
                ' 10⁶ = 1.2 gives 33.16, before the accumulated contact areas are subtracted. The
                ' contact areas are subtracted once each, not doubled.
                calcResult.result = calcResult.result * 2 + thisLen * ply / 1000 / 1000 - girderArea / 1000 / 1000 - wallQlArea / 1000 / 1000 - twanArea / 1000 / 1000 - wallGpoleArea / 1000 / 1000 _
                                        - qwanArea / 1000 / 1000 - dWqlb / 1000 / 1000

                ' For walls, the deduction check is given the wall's side faces instead of mould
                ' faces.
                colLBmould = CalcGeometry3D.GetWallSideFaces(curEle)

                ' The same countItem and the shared ceiling collection are passed so that the
                ' check sees what the helpers above stored.
                GetDedectionsCheckContent(colLBmould, colCeiling, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

                Exit Sub

            End If
            ' The fine-detail solids are united first. If that gives Nothing, a single
            ' medium-detail solid is used instead, and thisSld may still be Nothing after that.
            thisSld = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine))
            If thisSld Is Nothing Then
                thisSld = CalcGeometry3D.GetSolid(curEle, Autodesk.Revit.DB.ViewDetailLevel.Medium)

            End If
            Dim mdsFindMouldTs As Microsoft.VisualBasic.Collection = Nothing
            Dim dDTdz As Double = 0

            ' lbArea and dDTdz are passed in here and then form the base of the formula at 365.
            ' The ceiling flag is forwarded as well.
            colLBmould = GetLBMouldFaces(curEle, thisSld, lbArea, dDTdz, mdsFindMouldTs, Nothing, Nothing, False, isHaveCeiling, False, True)

            ' The seven deduction areas (wall, girder, lintel, CT, FL, column and ring beam) are
            ' passed in here, each starting at zero, and each is subtracted once below.
            GetIntersectModuleNotTangent(thisSld, colLBmould, colRulePole, colRuleWall, colRuleGirder, colRuleFloor, colRuleLB1, colRuleLB2, colTwallQL, colRuleCT, _
                                        twanArea, girderArea, glArea, ctArea, flArea, gpoleArea, qlArea, colCeiling, countItem)

            calcResult.formula = "（" & CTDbl(lbArea / 1000 / 1000) & "+" & CTDbl(dDTdz / 1000 / 1000) & "-" & CTDbl(twanArea / 1000 / 1000) & "-" & CTDbl(girderArea / 1000 / 1000) & "-" & CTDbl(glArea / 1000 / 1000) & "-" & CTDbl(ctArea / 1000 / 1000) & "-" & CTDbl(flArea / 1000 / 1000) & "-" & CTDbl(gpoleArea / 1000 / 1000) & "-" & CTDbl(qlArea / 1000 / 1000) & "）"
            ' Example: lbArea 5,000,000, dDTdz 500,000 and deductions totalling 1,000,000 give
            ' (5.5e6 − 1e6)/10⁶ = 4.5 m².
            calcResult.result = (lbArea + dDTdz - twanArea - girderArea - glArea - ctArea - flArea - gpoleArea - qlArea) / 1000 / 1000

            ' The deduction check runs on the mould faces found at 360, as in the wall path.
            GetDedectionsCheckContent(colLBmould, colCeiling, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        End If

    End Sub


End Class
