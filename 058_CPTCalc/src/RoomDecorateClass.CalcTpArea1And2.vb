' Builds a scaled area total and a matching text formula for one element, both held in a shared
' CalcResult. A starting area is reduced or increased by hole, room, tube, pole and girder terms,
' and most of these terms are switched on by an exact rule string in arrRule. CalcTpArea1 also
' intersects the element's solid with every girder in colGirder, which decides between a geometric
' girder-area path and per-girder parameter terms. CalcTpArea2 works only from the griderParam1
' and griderParam2 lists. Both methods gather pole and girder ids into a keyed Collection and end
' by passing it, with curEle and the current type, to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports CPTCalc.RoomDecorateClass
Imports ElevationLib
Imports GraphicsMathLib
Imports LockClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Starts from area and formuArea, then takes off holes, room and tube areas and isolated pole
    ''' area, in that order. Next it adds girder side terms, either geometric or from
    ''' griderParam5/6. Finally it takes off net bottom areas from griderParam5/6 and
    ''' griderParam7/8, each step under its own rule. calcResult is ByRef so the caller sees both
    ''' the rebuilt formula and the result.
    ''' </summary>
    Private Sub CalcTpArea1(ByVal zcdheight As Double, ByVal tpsolid As Solid, ByVal belem As Element,
                         ByVal area As Double, ByVal formuArea As String, ByVal xs As Double,
                           ByVal holeArea As Double, ByVal holeFormula As String, ByVal tqArea As Double, ByVal roomArea As Double, ByVal roomFormula As String,
                           ByVal griderParam1 As List(Of griderParam1), ByVal griderParam2 As List(Of griderParam1),
                           ByVal griderParam5 As List(Of griderParam1),
                           ByVal griderParam6 As List(Of griderParam1),
                           ByVal griderParam7 As List(Of griderParam1), ByVal griderParam8 As List(Of griderParam1),
                           ByVal tpXS As Double, ByVal arrRule As ArrayList,
                           ByVal subArea As Double, ByVal poleArea As Double, ByVal colPole3DCheckId As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' Each flag is set only when arrRule contains the exact rule text tested below. With a
        ' null or empty arrRule all flags stay False, and only the base area, the zero room/tube
        ' term, the girder scan and the final deduction check take effect.
        Dim isCalcGriderArea As Boolean = False
        Dim isCalcKK As Boolean = False
        Dim isCalcPoleArea As Boolean = False

        Dim isCalcGriderAreaTopABS As Boolean = False
        Dim isCalcJgAreaBottom As Boolean = False

        ' Keyed by the id's string form. Every Add is guarded by Contains because Collection.Add
        ' throws when the key already exists, so an id that appears in several lists is recorded
        ' once.
        Dim colPole3D As Collection = New Collection

        ' Stay zero unless their rules match; the room and tube areas are then both subtracted in
        ' one step further down.
        Dim calcroomAreaSub As Double = 0
        Dim calcroomFormula As String = String.Empty
        Dim subroomArea As Double = 0

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("吊顶规则--不计算墩子净面") Then
                isCalcKK = True
            End If

            If arrRule.Contains("吊顶规则--计算墩子三维相交体体积") Then
                isCalcPoleArea = True

                ' Seeds the collection with the caller's pole ids so the deduction check sees them
                ' even when no girder term is added.
                For Each Id As Integer In colPole3DCheckId
                    If Not colPole3D.Contains(Id) Then
                        colPole3D.Add(Id, Id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("拖布池规则--不计算灰缝") Then
                isCalcGriderArea = True
            End If

            If arrRule.Contains("拖布池规则--底层计算大于墩子顶面的建施面层面积") Then
                isCalcJgAreaBottom = True
            End If
            If arrRule.Contains("拖布池规则--顶部不计算面层厚") Then
                isCalcGriderAreaTopABS = True
            End If

            ' Under this rule the room area is taken off whole and roomFormula is appended to the
            ' formula text.
            If arrRule.Contains("拖布池规则--计算挖房间面积减管权") Then
                calcroomAreaSub = roomArea
                calcroomFormula = roomFormula
            End If
            If arrRule.Contains("拖布池规则--挖管权面积") Then
                subroomArea = tqArea
            End If

        End If

        Dim tppoleAreaExtra As Double = 0

        ' Overwrites whatever formula and result the caller left in calcResult. Every area term is
        ' divided by 1000 twice, e.g. an area of 2,500,000 gives 2.5.
        calcResult.formula = "地拖面积=" & formuArea
        calcResult.result = area / 1000 / 1000

        ' Under this rule the hole area is subtracted and holeFormula is appended. The deduction
        ' check also runs here with only the seeded pole ids, and runs again at the end with the
        ' full set.
        If isCalcKK Then

            Dim holeFormu As String = String.Empty
            Dim holeArea1 As Double = 0
            Dim holeFormu1 As String = String.Empty
            holeArea1 = holeArea
            holeFormu1 = holeFormula

            calcResult.formula = calcResult.formula & holeFormu1
            calcResult.result = calcResult.result - holeArea1 / 1000 / 1000

            '计算洞口临算

            GetDedectionsCheckContent(curEle, colPole3D, MemoryProperDataClass.CurType, countItem, calcResult)

        End If

        ' Appended even when neither the room rule nor the tube rule matched; both terms are then
        ' zero and the result is unchanged. Example: roomArea 1,000,000 and tqArea 200,000 with
        ' both rules take 1.2 off.
        calcResult.formula = calcResult.formula & calcroomFormula & "-管权面积=" & CTDbl(subroomArea / 1000 / 1000)
        calcResult.result = calcResult.result - (calcroomAreaSub + subroomArea) / 1000 / 1000


        Dim tpformula As String = ""

        GetTPFormula(tpXS, True, tppoleAreaExtra, area, tpformula)
        area = area - tppoleAreaExtra
        area = area * tpXS

        Dim intPoleArea As Double = 0
        ' Pole area is taken off only under the pole rule; otherwise zero is written into the text
        ' and subtracted.
        If isCalcPoleArea Then
            intPoleArea = poleArea
        End If

        calcResult.formula = calcResult.formula & "+孤墩面积=" & CTDbl(intPoleArea / 1000 / 1000)
        calcResult.result = calcResult.result - intPoleArea / 1000 / 1000

        ' isCalcKu decides, for the no-joint rule, whether girders are measured geometrically.
        ' oneCxs counts girders whose solids overlap this element.
        Dim isCalcKu As Boolean = False
        Dim oneCxs As Double = 0
        For Each edam As Element In colGirder
            Dim edamSolid As Solid

            ' Each girder's solids, read at Fine detail, are merged into one so that a single
            ' intersection test covers the whole girder.
            edamSolid = Intersect.GetUnionSolid(GetSolids(edam, False, ViewDetailLevel.Fine))

            Dim ds As Solid = Intersect.GetIntersectSolid(tpsolid, edamSolid)

            ' A null or zero-volume intersection means the girder does not touch this element, so
            ' it is not counted.
            If ds IsNot Nothing AndAlso ds.Volume > 0 Then

                Dim xsEdge = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, edam), edam)

                oneCxs += 1

                ' Geometric measurement is chosen once any overlapping girder's coefficient
                ' exceeds 1 by more than 0.0001 (1.00005 does not, 1.2 does), or once a 21st
                ' overlapping girder is found. The flag is never reset inside the loop.
                If xsEdge - 1 > 0.0001 OrElse oneCxs > 20 Then
                    isCalcKu = True
                End If
            End If
        Next


        If isCalcGriderArea Then

            ' On the geometric path, GetGirderArea fills jgtArea from the girder solids clipped by
            ' tpsolid. That value is added as is, without the divide-by-1000-twice scaling applied
            ' to the other terms.
            If (isCalcKu = True OrElse tpXS > 1) Then
                '目前假设所有的地拖池壁都是直角的,折弯的应该手动输入凸出的高度及长度，数量会是原来的数量加上凸出的数量
                '板子和楞木长度大于20M的，或者计算的结果台布面层厚≠1的，需要临算

                Dim jgtArea As Double = 0
                GetGirderArea(colGirder, tpsolid, jgtArea, zcdheight, colPole3D)
                calcResult.formula = calcResult.formula & "+楞木体积=" & CTDbl(jgtArea)
                calcResult.result = calcResult.result + jgtArea
            Else
                ' Double-sided terms: the result gains (len - bigger - relater) × (height -
                ' boardPly) × 2, scaled and times griderxs, less the scaled crossArea and
                ' poleArea. Example: len 3000, bigger 200, relater 100, height 500, boardPly 100,
                ' griderxs 1 and both areas 0 give 2700 × 400 × 2 = 2,160,000, i.e. 2.16.
                For i As Integer = 0 To griderParam6.Count - 1
                    Dim id As Integer = griderParam6(i).id
                    ' Every listed girder id is added here, whatever its term comes to, so the
                    ' final deduction check covers it.
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    Dim griderArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim sitePoleArea As Double = 0
                    sitePoleArea = griderParam6(i).poleLen
                    Dim bottompoleArea1 As Double = 0
                    bottompoleArea1 = griderParam6(i).poleArea
                    griderArea = griderParam6(i).crossArea
                    bigger = griderParam6(i).bigger
                    relater = griderParam6(i).relater
                    calcResult.formula = calcResult.formula & "+" & griderParam6(i).name & "=" &
                               CTDbl(griderParam6(i).len / 1000) & "-" & CTDbl(bigger / 1000) & "-" & CTDbl(relater / 1000) &
                               "-(" & CTDbl(griderParam6(i).height / 1000) & "-" & CTDbl(griderParam6(i).boardPly / 1000) & ")*" & CTDbl(griderParam6(i).griderxs)

                    ' ClearQXXS is applied to the whole formula after each girder term is
                    ' appended, before the pole and cross-area text is added.
                    calcResult.formula = ClearQXXS(calcResult.formula) & "-墩子面积=" & CTDbl(bottompoleArea1 / 1000 / 1000)
                    calcResult.formula = calcResult.formula & "-" & CTDbl(griderArea / 1000 / 1000)

                    calcResult.result = calcResult.result + (griderParam6(i).len - bigger - relater) * (griderParam6(i).height - griderParam6(i).boardPly) * 2 / 1000 / 1000 * griderParam6(i).griderxs - griderArea / 1000 / 1000 - bottompoleArea1 / 1000 / 1000

                Next
                ' Single-sided terms: there is no × 2, poleLen is also taken off the length, and
                ' poleArea is not subtracted. The example above with poleLen 300 gives 2400 × 400
                ' = 960,000, i.e. 0.96.
                For i As Integer = 0 To griderParam5.Count - 1
                    Dim id As Integer = griderParam5(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    Dim griderArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim sitePoleArea As Double = 0
                    sitePoleArea = griderParam5(i).poleLen

                    griderArea = griderParam5(i).crossArea
                    bigger = griderParam5(i).bigger
                    relater = griderParam5(i).relater
                    calcResult.formula = calcResult.formula & "+" & griderParam5(i).name & "=" &
                               CTDbl(griderParam5(i).len / 1000) & "-" & CTDbl(sitePoleArea / 1000) & "-" & CTDbl(bigger / 1000) & "-" & CTDbl(relater / 1000) &
                               "-(" & CTDbl(griderParam5(i).height / 1000) & "-" & CTDbl(griderParam5(i).boardPly / 1000) & ")*" & CTDbl(griderParam5(i).griderxs)

                    '目前可以计算的几何体长宽高是同一个方向的
                    calcResult.formula = ClearQXXS(calcResult.formula)

                    calcResult.formula = calcResult.formula & "-" & CTDbl(griderArea / 1000 / 1000)
                    calcResult.result = calcResult.result + (griderParam5(i).len - sitePoleArea - bigger - relater) * (griderParam5(i).height - griderParam5(i).boardPly) / 1000 / 1000 * griderParam5(i).griderxs - griderArea / 1000 / 1000
                Next
            End If


        End If


        ' Net bottom area is bottomArea - BottompoleArea - girderArea. CLng rounds it to a whole
        ' number (halves to even) before scaling, and it is subtracted times griderxs. Example:
        ' 1,200,000 - 150,000 - 50,000 = 1,000,000 takes off 1.0 × griderxs.
        If isCalcGriderAreaTopABS Then
            For i As Integer = 0 To griderParam5.Count - 1
                Dim curbottomArea1 As Double = 0
                Dim sitebottomArea1 As Double = 0
                Dim bottompoleArea1 As Double = 0
                Dim crossbottomArea1 As Double = 0
                Dim girderArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0

                curbottomArea1 = griderParam5(i).bottomArea
                sitebottomArea1 = griderParam5(i).poleLen
                bottompoleArea1 = griderParam5(i).BottompoleArea
                crossbottomArea1 = griderParam5(i).crossArea
                girderArea = griderParam5(i).girderArea
                bigger = griderParam5(i).bigger
                relater = griderParam5(i).relater
                curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                ' A net value that rounds to zero adds no text, no result change and no id. A
                ' negative net value is still applied and so raises the result.
                If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                    Dim id As Integer = griderParam5(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam5(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                         "*" & CTDbl(griderParam5(i).griderxs)

                    calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam5(i).griderxs
                    calcResult.formula = ClearQXXS(calcResult.formula)
                End If
            Next

            ' The same net bottom deduction, applied to the double-sided list.
            For i As Integer = 0 To griderParam6.Count - 1
                Dim curbottomArea1 As Double = 0
                Dim sitebottomArea1 As Double = 0
                Dim bottompoleArea1 As Double = 0
                Dim crossbottomArea1 As Double = 0
                Dim girderArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0

                curbottomArea1 = griderParam6(i).bottomArea
                sitebottomArea1 = griderParam6(i).poleLen
                bottompoleArea1 = griderParam6(i).BottompoleArea
                crossbottomArea1 = griderParam6(i).crossArea
                girderArea = griderParam6(i).girderArea
                bigger = griderParam6(i).bigger
                relater = griderParam6(i).relater
                curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                    Dim id As Integer = griderParam6(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam6(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                         "*" & CTDbl(griderParam6(i).griderxs)
                    calcResult.formula = ClearQXXS(calcResult.formula)

                    calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam6(i).griderxs

                End If
            Next


        End If


        ' The same net bottom deduction, with the same rounding and zero skip, applied to
        ' griderParam7 under this rule.
        If isCalcJgAreaBottom Then
            '底层计算大于墩子顶面的建施面层面积

            For i As Integer = 0 To griderParam7.Count - 1

                Dim curbottomArea1 As Double = 0
                Dim sitebottomArea1 As Double = 0
                Dim bottompoleArea1 As Double = 0
                Dim crossbottomArea1 As Double = 0
                Dim girderArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0

                curbottomArea1 = griderParam7(i).bottomArea
                sitebottomArea1 = griderParam7(i).poleLen
                bottompoleArea1 = griderParam7(i).BottompoleArea
                crossbottomArea1 = griderParam7(i).crossArea
                girderArea = griderParam7(i).girderArea
                bigger = griderParam7(i).bigger
                relater = griderParam7(i).relater
                ruleRelater = griderParam7(i).ruleRelater

                curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                    Dim id As Integer = griderParam7(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam7(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                         "*" & CTDbl(griderParam7(i).griderxs)

                    calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam7(i).griderxs
                    calcResult.formula = ClearQXXS(calcResult.formula)
                End If
            Next
            ' griderParam8 follows the same rule: an id is added only when its rounded net area is
            ' non-zero.
            For i As Integer = 0 To griderParam8.Count - 1

                Dim curbottomArea1 As Double = 0
                Dim sitebottomArea1 As Double = 0
                Dim bottompoleArea1 As Double = 0
                Dim crossbottomArea1 As Double = 0
                Dim girderArea As Double = 0
                Dim bigger As Double = 0
                Dim relater As Double = 0
                Dim ruleRelater As Double = 0

                curbottomArea1 = griderParam8(i).bottomArea
                sitebottomArea1 = griderParam8(i).poleLen
                bottompoleArea1 = griderParam8(i).BottompoleArea
                crossbottomArea1 = griderParam8(i).crossArea
                girderArea = griderParam8(i).girderArea
                bigger = griderParam8(i).bigger
                relater = griderParam8(i).relater
                ruleRelater = griderParam8(i).ruleRelater

                curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                    Dim id As Integer = griderParam8(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam8(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                         "*" & CTDbl(griderParam8(i).griderxs)
                    calcResult.formula = ClearQXXS(calcResult.formula)

                    calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam8(i).griderxs

                End If
            Next
        End If


        ' Final deduction check with every id gathered, that is the seeded pole ids plus the
        ' girder ids added in the branches above.
        GetDedectionsCheckContent(curEle, colPole3D, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' Takes subArea off area before applying tpXS, subtracts pole area, then adds girder side
    ''' terms and takes off net bottom areas from griderParam2 and griderParam1. The rule that
    ''' drives the hole deduction in CalcTpArea1 drives the subArea deduction here. There is no
    ''' hole, room or tube step and no geometric girder path.
    ''' </summary>
    Private Sub CalcTpArea2(ByVal zcdheight As Double, ByVal belem As Element, ByVal griderParam1 As List(Of griderParam1), ByVal area As Double, ByVal griderParam2 As List(Of griderParam1), ByVal tpXS As Double, ByVal arrRule As ArrayList,
                           ByVal subArea As Double, ByVal poleArea As Double, ByVal colPole3DCheckId As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)


        ' Each flag is set only by its exact rule string; iscalchd uses the same rule text as the
        ' top-thickness flag in CalcTpArea1.
        Dim isCalcSubArea As Boolean = False
        Dim isCalcGriderArea As Boolean = False
        Dim isCalcPoleArea As Boolean = False

        Dim colPole3D As Collection = New Collection
        Dim iscalchd As Boolean = False

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("吊顶规则--不计算墩子净面") Then
                isCalcSubArea = True
            End If

            If arrRule.Contains("吊顶规则--计算墩子三维相交体体积") Then
                isCalcPoleArea = True

                For Each Id As Integer In colPole3DCheckId
                    If Not colPole3D.Contains(Id) Then
                        colPole3D.Add(Id, Id.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("拖布池规则--不计算灰缝") Then
                isCalcGriderArea = True
            End If

            If arrRule.Contains("拖布池规则--顶部不计算面层厚") Then
                iscalchd = True
            End If
        End If


        Dim calcsubArea As Double = 0


        If isCalcSubArea Then
            calcsubArea = subArea
        End If

        Dim tpformula As String = ""

        ' GetTPFormula builds tpformula from tpXS, calcsubArea and area before they change. The
        ' result then uses (area - calcsubArea) × tpXS, e.g. area 4,000,000 with subArea 500,000
        ' under its rule and tpXS 1.1 gives 3,850,000.
        GetTPFormula(tpXS, True, calcsubArea, area, tpformula)
        area = area - calcsubArea
        area = area * tpXS

        Dim calcPoleArea As Double = 0
        If isCalcPoleArea Then
            calcPoleArea = poleArea
        End If

        ' The formula is rebuilt from scratch, discarding anything the caller left. With the
        ' numbers above and no pole rule, the result is 3.85.
        calcResult.formula = "地拖面积=" & tpformula & "+孤墩面积=" & CTDbl(calcPoleArea / 1000 / 1000)
        calcResult.result = (area - calcPoleArea) / 1000 / 1000

        Dim oneCxs As Double = 0
        For Each edam As Element In colGirder

            Dim xsEdge = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, edam), edam)
            oneCxs += 1
        Next

        ' Either rule enters this block. Each inner part checks its own flag, so both may run,
        ' side terms first.
        If isCalcGriderArea Or iscalchd Then

            If isCalcGriderArea Then
                ' Like the double-sided terms in CalcTpArea1, except that len, bigger, relater and
                ' height are each converted with CType(..., Integer) before subtracting. That
                ' conversion rounds to the nearest whole number, with halves going to even, so len
                ' 2999.6 becomes 3000; boardPly is not rounded.
                For i As Integer = 0 To griderParam2.Count - 1
                    Dim id As Integer = griderParam2(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    Dim griderArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim sitePoleArea As Double = 0
                    sitePoleArea = griderParam2(i).poleLen
                    Dim bottompoleArea1 As Double = 0
                    bottompoleArea1 = griderParam2(i).poleArea
                    griderArea = griderParam2(i).crossArea
                    bigger = griderParam2(i).bigger
                    relater = griderParam2(i).relater
                    calcResult.formula = calcResult.formula & "+" & griderParam2(i).name & "=" &
                               CTDbl(CType(griderParam2(i).len, Integer) / 1000) & "-" & CTDbl(CType(bigger, Integer) / 1000) & "-" & CTDbl(CType(relater, Integer) / 1000) &
                               "-(" & CTDbl(CType(griderParam2(i).height, Integer) / 1000) & "-" & CTDbl(griderParam2(i).boardPly / 1000) & ")*" & CTDbl(griderParam2(i).griderxs)

                    calcResult.formula = ClearQXXS(calcResult.formula) & "-墩子面积=" & CTDbl(bottompoleArea1 / 1000 / 1000)
                    calcResult.formula = calcResult.formula & "-" & CTDbl(griderArea / 1000 / 1000)

                    calcResult.result = calcResult.result + (CType(griderParam2(i).len, Integer) - CType(bigger, Integer) - CType(relater, Integer)) * (CType(griderParam2(i).height, Integer) - griderParam2(i).boardPly) * 2 / 1000 / 1000 * griderParam2(i).griderxs - griderArea / 1000 / 1000 - bottompoleArea1 / 1000 / 1000

                Next
                ' Single-sided terms with the same integer rounding, poleLen included. There is no
                ' × 2 and no pole-area subtraction.
                For i As Integer = 0 To griderParam1.Count - 1
                    Dim id As Integer = griderParam1(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If

                    Dim griderArea As Double = 0
                    Dim bigger As Double = 0
                    Dim relater As Double = 0
                    Dim sitePoleArea As Double = 0
                    sitePoleArea = griderParam1(i).poleLen

                    griderArea = griderParam1(i).crossArea
                    bigger = griderParam1(i).bigger
                    relater = griderParam1(i).relater
                    calcResult.formula = calcResult.formula & "+" & griderParam1(i).name & "=" &
                               CTDbl(CType(griderParam1(i).len, Integer) / 1000) & "-" & CTDbl(CType(sitePoleArea, Integer) / 1000) & "-" & CTDbl(CType(bigger, Integer) / 1000) & "-" & CTDbl(CType(relater, Integer) / 1000) &
                               "-(" & CTDbl(CType(griderParam1(i).height, Integer) / 1000) & "-" & CTDbl(griderParam1(i).boardPly / 1000) & ")*" & CTDbl(griderParam1(i).griderxs)

                    calcResult.formula = ClearQXXS(calcResult.formula)
                    calcResult.formula = calcResult.formula & "-" & CTDbl(griderArea / 1000 / 1000)

                    calcResult.result = calcResult.result + (CType(griderParam1(i).len, Integer) - CType(sitePoleArea, Integer) - CType(bigger, Integer) - CType(relater, Integer)) * (CType(griderParam1(i).height, Integer) - griderParam1(i).boardPly) / 1000 / 1000 * griderParam1(i).griderxs - griderArea / 1000 / 1000

                Next
            End If

            ' Net bottom deduction for both lists, with the same CLng rounding and zero skip.
            ' Unlike CalcTpArea1, each id is added before the zero test, so entries that round to
            ' zero still reach the final check.
            If iscalchd Then
                For i As Integer = 0 To griderParam2.Count - 1
                    Dim id As Integer = griderParam2(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If
                    Dim curbottomArea1 As Double = 0
                    Dim bottompoleArea1 As Double = 0
                    Dim crossbottomArea1 As Double = 0
                    Dim girderArea As Double = 0

                    curbottomArea1 = griderParam2(i).bottomArea
                    bottompoleArea1 = griderParam2(i).BottompoleArea
                    girderArea = griderParam2(i).girderArea
                    curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                    If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                        calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam2(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                             "*" & CTDbl(griderParam2(i).griderxs)
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam2(i).griderxs
                    End If
                Next
                For i As Integer = 0 To griderParam1.Count - 1
                    Dim id As Integer = griderParam1(i).id
                    If Not colPole3D.Contains(id) Then
                        colPole3D.Add(id, id.ToString)
                    End If
                    Dim curbottomArea1 As Double = 0
                    Dim bottompoleArea1 As Double = 0
                    Dim crossbottomArea1 As Double = 0
                    Dim girderArea As Double = 0

                    curbottomArea1 = griderParam1(i).bottomArea
                    bottompoleArea1 = griderParam1(i).BottompoleArea
                    girderArea = griderParam1(i).girderArea
                    curbottomArea1 = curbottomArea1 - bottompoleArea1 - girderArea

                    If CLng(curbottomArea1) / 1000 / 1000 <> 0 Then
                        calcResult.formula = calcResult.formula & "+" & "TP挖" & griderParam1(i).name & "=" & CTDbl(CLng(curbottomArea1) / 1000 / 1000) &
                             "*" & CTDbl(griderParam1(i).griderxs)
                        calcResult.formula = ClearQXXS(calcResult.formula)
                        calcResult.result = calcResult.result - CLng(curbottomArea1) / 1000 / 1000 * griderParam1(i).griderxs
                    End If
                Next
            End If
        End If

        ' The only deduction check in this method; it receives the pole ids seeded under the pole
        ' rule and the girder ids added above.
        GetDedectionsCheckContent(curEle, colPole3D, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


End Class
