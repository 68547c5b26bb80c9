' Computes three hanger-related quantities for the current Revit element, which is held in class
' state (curEle, CurGraphy, m_doc): a water-stop total built from wall parameters, a transverse
' hanger length along girders, and a planar hanger length across boards. Each method first uses
' the rule list to select pole, beam, floor and T-wall objects from class-level collections. It
' then derives a length from plane geometry, choosing a branch by whether the element is a
' FilledRegion, a DirectShape or another type, and asks GetWallParam or GetSubLen for parameters
' or deductions against those sets. Results go into the ByRef CalcResult as a readable formula and
' a number scaled by 1/1000. GetDedectionsCheckContent runs last with the error flags collected
' along the way.
Imports System.Windows.Forms

Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports LockClass
Imports ElevationLib
Imports ReportCommonLib
Imports TJReportData
Imports RevitLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Gets one parameter collection per wall from GetWallParam. For each wall it adds (item 3
    ''' minus item 4) times 2, divided by 1000, to calcResult.result and appends a formula segment
    ''' labelled with item 13. The existing formula and result are extended, not replaced.
    ''' </summary>
    Private Sub CalcHjdTWallWaterStop(walls() As Autodesk.Revit.DB.Element, wallObjs() As CadLib.GraphicsBlock, wallObjs1() As CadLib.GraphicsBlock, wallObjs2() As GraphicsBlock, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim kpoloeBaseAreaObjs As Collection = Nothing
        Dim ppoleBaseAreaObjs As Collection = Nothing
        Dim poleBaseAreaObjs As Collection = Nothing
        Dim gpoleBaseAreaObjs As Collection = Nothing
        Dim poleGpoleBaseAreaObjs As Collection = Nothing
        Dim twallBaseAreaObjs As Collection = Nothing
        Dim wallBaseAreaObjs As Collection = Nothing
        Dim gilderBaseAreaObjs As Collection = Nothing
        Dim fookorBaseAreaObjs As Collection = Nothing
        Dim olock As Collection = Nothing
        ' errFlg collects flags from the geometry calls and is handed to GetDedectionsCheckContent
        ' at the end.
        Dim errFlg As New Collection
        ' With a Nothing or empty rule list every set below stays Nothing, so the downstream calls
        ' receive Nothing for each of them.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(StickPlateRuleStrByKPole) Then
                kpoloeBaseAreaObjs = colKPole
            End If
            If arrRule.Contains(StickPlateRuleStrByPPole) Then
                ppoleBaseAreaObjs = colQPole
            End If
            If arrRule.Contains(StickPlateRuleStrByGPole) Then
                gpoleBaseAreaObjs = colGPole
            End If
            ' The second call takes poleBaseAreaObjs from the first as input, so these two calls
            ' must stay in this order.
            AddTwoCollection(kpoloeBaseAreaObjs, ppoleBaseAreaObjs, poleBaseAreaObjs)
            AddTwoCollection(poleBaseAreaObjs, gpoleBaseAreaObjs, poleGpoleBaseAreaObjs)
            If arrRule.Contains(StickPlateRuleStrByLateralBeam) Then
                gilderBaseAreaObjs = colGirder
            End If
            If arrRule.Contains(StickPlateRuleStrByFloor) Then
                fookorBaseAreaObjs = colFloor
            End If
            If arrRule.Contains(StickPlateRuleStrByTwall) Then
                twallBaseAreaObjs = colTwall
            End If
            If arrRule.Contains(StickPlateRuleStrByWall) Then

            End If
            AddTwoCollection(twallBaseAreaObjs, wallBaseAreaObjs, olock)
            If arrRule.Contains(StickPlateRuleStrByColumn) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByPipes) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByDuct) Then

            End If
        End If

        Dim allResult As New Collection
        If Not wallObjs Is Nothing Then
            ' wallObjs1, wallObjs2 and walls are indexed in step with wallObjs, so each must be at
            ' least as long. A Nothing wallObjs leaves allResult empty and calcResult unchanged
            ' apart from the trim and check.
            For index = 0 To wallObjs.Length - 1
                Dim result1 As Collection = Nothing
                ' colWall comes from class state regardless of the rules, while the pole, beam and
                ' floor sets depend on arrRule.
                GetWallParam(poleBaseAreaObjs, gilderBaseAreaObjs, fookorBaseAreaObjs, colWall, wallObjs(index), wallObjs1(index), wallObjs2(index), walls(index), result1, errFlg)
                allResult.Add(result1)
            Next
        End If
        If allResult.Count > 0 Then
            ' VB Collection indexes are 1-based, so j runs from 1 to Count, and hjc(3), hjc(4) and
            ' hjc(13) are the third, fourth and thirteenth items.
            For j = 1 To allResult.Count
                Dim hjc As Collection = allResult(j)
                ' CInt rounds to a whole number, with halves going to the even neighbour (2500.5
                ' becomes 2500), before the value is widened back to Double.
                Dim lx As Double = CInt(hjc(3))
                Dim ly As Double = CInt(hjc(4))
                Dim wz As String = CStr(hjc(13))

                ' Every segment starts with RuleLimitPlus, which leaves one surplus separator at
                ' the front of the formula; the code after the loop removes it.
                calcResult.formula &= RuleLimitPlus & RuleWaterStopStr & wz & RuleLimitCube & CTDbl(lx / 1000) & RuleChengStr & CTDbl(ly / 1000) & RuleLimitCubeEnd
                ' Example: lx 3600 and ly 200 add (3600 - 200) * 2 / 1000 = 6.8, while the formula
                ' shows lx and ly scaled by 1/1000.
                calcResult.result += CDbl(((lx - ly) * 2) / 1000)
            Next
        End If
        ' Only the first character is compared, so the trim applies when RuleLimitPlus is one
        ' character long; an empty formula is left alone.
        If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = RuleLimitPlus Then
            calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If
        ' Runs even when no walls were given, in which case the check receives an empty errFlg.
        GetDedectionsCheckContent(curEle, errFlg, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 算横向吊架
    ''' </summary>
    ''' <param name="arrGirderHJD">梁和柱的横向吊架长</param>
    ''' <param name="xs">系数</param>
    Private Sub CalcHjdGirderLen(arrGirderHJD As Collection, girderElems() As Autodesk.Revit.DB.Element, griderObjs() As GraphicsBlock, xs As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Each FilledRegion girder contributes its own centre-line length minus four deductions,
        ' accumulated into calcResult. For other element types, one line is measured for curEle
        ' and calcResult is overwritten.
        Dim kpoloeBaseAreaObjs As Collection = Nothing
        Dim ppoleBaseAreaObjs As Collection = Nothing
        Dim poleBaseAreaObjs As Collection = Nothing
        Dim gpoleBaseAreaObjs As Collection = Nothing
        Dim poleGpoleBaseAreaObjs As Collection = Nothing
        Dim twallBaseAreaObjs As Collection = Nothing
        Dim wallBaseAreaObjs As Collection = Nothing
        Dim gilderBaseAreaObjs As Collection = Nothing
        Dim fookorBaseAreaObjs As Collection = Nothing
        Dim olock As Collection = Nothing
        Dim errFlg As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(StickPlateRuleStrByKPole) Then
                kpoloeBaseAreaObjs = colKPole
            End If
            If arrRule.Contains(StickPlateRuleStrByPPole) Then
                ppoleBaseAreaObjs = colQPole
            End If
            If arrRule.Contains(StickPlateRuleStrByGPole) Then
                gpoleBaseAreaObjs = colGPole
            End If
            AddTwoCollection(kpoloeBaseAreaObjs, ppoleBaseAreaObjs, poleBaseAreaObjs)
            AddTwoCollection(poleBaseAreaObjs, gpoleBaseAreaObjs, poleGpoleBaseAreaObjs)
            If arrRule.Contains(StickPlateRuleStrByLateralBeam) Then
                gilderBaseAreaObjs = colGirder
            End If
            If arrRule.Contains(StickPlateRuleStrByFloor) Then
                fookorBaseAreaObjs = colFloor
            End If
            If arrRule.Contains(StickPlateRuleStrByTwall) Then
                twallBaseAreaObjs = colTwall
            End If
            If arrRule.Contains(StickPlateRuleStrByWall) Then

            End If
            ' olock is passed to GetSubLen as the wall-type set, alongside the pole, beam and
            ' floor sets.
            AddTwoCollection(twallBaseAreaObjs, wallBaseAreaObjs, olock)
            If arrRule.Contains(StickPlateRuleStrByColumn) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByPipes) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByDuct) Then

            End If
        End If

        ' arrGirderHJD is checked only for content; when it is Nothing or empty, no length is
        ' computed and only the final check runs.
        If arrGirderHJD IsNot Nothing AndAlso arrGirderHJD.Count <> 0 Then
            ' griderObjs and girderElems are used as parallel arrays here, one outline and one
            ' element per girder.
            If TypeOf curEle Is Autodesk.Revit.DB.FilledRegion Then
                For i = 0 To griderObjs.Length - 1
                    Dim wid As Integer = 0, hei As Integer = 0

                    ' GetGriderHeight fills hei and wid. Only wid is used below; dividing an
                    ' Integer with / yields a Double, so a width of 251 gives 125.5.
                    MemoryProperDataClass.GetGriderHeight(m_doc, girderElems(i), hei, wid, m_app)

                    Dim fkObj = GetAreaObj(griderObjs(i), wid / 2)
                    Dim bObj As GraphicsBlock = Nothing, eObj As GraphicsBlock = Nothing
                    ' Keeps the first two edges that are not parallel to the girder line; for a
                    ' rectangular outline these are its two ends. bObj or eObj stays Nothing if
                    ' fewer than two such edges exist.
                    For Each fkLineObj As GraphicsBlock In TransAreaobjToLineObj(fkObj)
                        If IsParallelObj(fkLineObj, griderObjs(i)) = False Then
                            If bObj Is Nothing Then
                                bObj = fkLineObj
                            ElseIf eObj Is Nothing Then
                                eObj = fkLineObj
                            End If
                        End If
                    Next

                    Dim bPt = GetLineArcMiddlePoint(bObj)
                    Dim ePt = GetLineArcMiddlePoint(eObj)
                    Dim midFkObj = ConstructGraphy(bPt, ePt)

                    Dim totalLen As Double = midFkObj.CalcLen

                    ' Declared with initialisers inside the loop, these restart at 0 for every
                    ' girder, so each girder's deductions are kept separate.
                    Dim minusLen1 As Double = 0, minusLen2 As Double = 0, minusLen3 As Double = 0, minusLen4 As Double = 0
                    GetSubLen(girderElems(i), girderElems(i), midFkObj, xs, poleGpoleBaseAreaObjs, gilderBaseAreaObjs, olock, fookorBaseAreaObjs, minusLen1, minusLen2, minusLen3, minusLen4, errFlg)
                    ' Appended with &=, so earlier text is kept. A girder 5000 long with
                    ' deductions of 300, 0, 200 and 0 adds 4.5 to the result.
                    calcResult.formula &= RuleTotolLen & CTDbl(totalLen / 1000) & "-" & CTDbl(minusLen1 / 1000) & "-" & CTDbl(minusLen2 / 1000) & "-" & _
                                CTDbl(minusLen3 / 1000) & "-" & CTDbl(minusLen4 / 1000)
                    calcResult.result += totalLen / 1000 - minusLen1 / 1000 - minusLen2 / 1000 - minusLen3 / 1000 - minusLen4 / 1000
                Next
                If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = RuleLimitPlus Then
                    calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
                End If
            Else
                ' Single-element case: one reference line is built for curEle, and the result
                ' replaces anything already in calcResult.
                Dim totalFkObj As GraphicsBlock = Nothing
                If TypeOf curEle Is Autodesk.Revit.DB.DirectShape Then
                    ' Returning here also skips GetDedectionsCheckContent.
                    If griderObjs Is Nothing Then
                        Exit Sub
                    End If
                    Dim firstDsgea = griderObjs(0)

                    Dim bObj As GraphicsBlock = Nothing, eObj As GraphicsBlock = Nothing
                    ' CurGraphy must be a UnionBlock. Its edges that are not parallel to the first
                    ' girder object supply the two end edges, as in the FilledRegion branch.
                    For Each fkLineObj As GraphicsBlock In CType(CurGraphy, UnionBlock).data
                        If IsParallelObj(fkLineObj, firstDsgea) = False Then
                            If bObj Is Nothing Then
                                bObj = fkLineObj
                            ElseIf eObj Is Nothing Then
                                eObj = fkLineObj
                            End If
                        End If
                    Next

                    Dim bPt = GetLineArcMiddlePoint(bObj)
                    Dim ePt = GetLineArcMiddlePoint(eObj)
                    totalFkObj = ConstructGraphy(bPt, ePt)
                Else
                    ' Any other element type uses the line from GetComponentLineGraphy directly.
                    totalFkObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
                End If

                ' The RelatingStick property holds the related element's id as text. If it is
                ' missing or empty, the method returns without setting a result and without
                ' running the check.
                Dim hdjValue As String = RevitDBOClass.GetProperValue(curEle, m_doc, RelatingStick)
                If hdjValue Is Nothing OrElse hdjValue.Length = 0 Then
                    Exit Sub
                Else
                    ' CInt needs numeric text here; the fetched element is passed to GetSubLen as
                    ' the second element, next to curEle.
                    Dim hdj As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(hdjValue)))

                    Dim totalLen As Double = totalFkObj.CalcLen

                    Dim minusLen1 As Double = 0, minusLen2 As Double = 0, minusLen3 As Double = 0, minusLen4 As Double = 0

                    GetSubLen(curEle, hdj, totalFkObj, xs, poleGpoleBaseAreaObjs, gilderBaseAreaObjs, olock, fookorBaseAreaObjs, minusLen1, minusLen2, minusLen3, minusLen4, errFlg)

                    ' Assigned rather than appended, so this branch overwrites any earlier formula
                    ' and result.
                    calcResult.formula = RuleTotolLen & CTDbl(totalLen / 1000) & "-" & CTDbl(minusLen1 / 1000) & "-" & CTDbl(minusLen2 / 1000) & "-" & _
                                CTDbl(minusLen3 / 1000) & "-" & CTDbl(minusLen4 / 1000)
                    calcResult.result = totalLen / 1000 - minusLen1 / 1000 - minusLen2 / 1000 - minusLen3 / 1000 - minusLen4 / 1000
                End If
            End If
        End If
        ' Reached only when no early Exit Sub was taken.
        GetDedectionsCheckContent(curEle, errFlg, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 算平面吊架
    ''' </summary>
    Private Sub CalcHjdBoardLen(boardElems() As Autodesk.Revit.DB.Element, BoardObjs() As CadLib.GraphicsBlock, arrBoardHJD As Collection, xs As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Measures a board hanger along the mid-line between the two longest edges of an outline.
        ' Each board outline is cut by that line, the span between the outer crossing points is
        ' summed, and GetSubLen supplies up to five deductions. The final formula and result
        ' overwrite calcResult.
        Dim kpoloeBaseAreaObjs As Collection = Nothing
        Dim ppoleBaseAreaObjs As Collection = Nothing
        Dim poleBaseAreaObjs As Collection = Nothing
        Dim gpoleBaseAreaObjs As Collection = Nothing
        Dim poleGpoleBaseAreaObjs As Collection = Nothing
        Dim twallBaseAreaObjs As Collection = Nothing
        Dim wallBaseAreaObjs As Collection = Nothing
        Dim gilderBaseAreaObjs As Collection = Nothing
        Dim fookorBaseAreaObjs As Collection = Nothing
        Dim olock As Collection = Nothing
        Dim errFlg As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(StickPlateRuleStrByKPole) Then
                kpoloeBaseAreaObjs = colKPole
            End If
            If arrRule.Contains(StickPlateRuleStrByPPole) Then
                ppoleBaseAreaObjs = colQPole
            End If
            If arrRule.Contains(StickPlateRuleStrByGPole) Then
                gpoleBaseAreaObjs = colGPole
            End If
            AddTwoCollection(kpoloeBaseAreaObjs, ppoleBaseAreaObjs, poleBaseAreaObjs)
            AddTwoCollection(poleBaseAreaObjs, gpoleBaseAreaObjs, poleGpoleBaseAreaObjs)
            If arrRule.Contains(StickPlateRuleStrByLateralBeam) Then
                gilderBaseAreaObjs = colGirder
            End If
            If arrRule.Contains(StickPlateRuleStrByFloor) Then
                fookorBaseAreaObjs = colFloor
            End If
            If arrRule.Contains(StickPlateRuleStrByTwall) Then
                twallBaseAreaObjs = colTwall
            End If
            If arrRule.Contains(StickPlateRuleStrByWall) Then

            End If
            AddTwoCollection(twallBaseAreaObjs, wallBaseAreaObjs, olock)
            If arrRule.Contains(StickPlateRuleStrByColumn) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByPipes) Then

            End If
            If arrRule.Contains(StickPlateRuleStrByDuct) Then

            End If
        End If

        If arrBoardHJD IsNot Nothing AndAlso arrBoardHJD.Count <> 0 Then
            Dim totalLen As Double = 0
            ' minusLen5 is passed only to the five-deduction GetSubLen calls in the DirectShape
            ' and FilledRegion branches. In the last branch it stays 0 but still appears in the
            ' formula.
            Dim minusLen1 As Double = 0, minusLen2 As Double = 0, minusLen3 As Double = 0, minusLen4 As Double = 0, minusLen5 As Double = 0

            If TypeOf curEle Is Autodesk.Revit.DB.DirectShape Then
                ' Each item in direcColl is treated as a UnionBlock of edge lines.
                Dim direcColl = GetDirectShapeHJDAreaObj(curEle)
                If Not direcColl Is Nothing AndAlso direcColl.Count > 0 Then
                    Dim bkObj As GraphicsBlock = Nothing, skObj As GraphicsBlock = Nothing
                    For Each fAreaObj In direcColl
                        For Each areaLineObj As GraphicsBlock In CType(fAreaObj, UnionBlock).data
                            ' Tracks the longest edge (bkObj) and the second longest (skObj)
                            ' across every area; a longer edge demotes the old longest. Lengths 4,
                            ' 1, 4, 1 end with bkObj as the first 4 and skObj as the second 4,
                            ' which are the two long sides of a rectangle.
                            If bkObj Is Nothing OrElse bkObj.CalcLen < areaLineObj.CalcLen Then
                                skObj = bkObj
                                bkObj = areaLineObj
                            ElseIf skObj Is Nothing OrElse skObj.CalcLen < areaLineObj.CalcLen Then
                                skObj = areaLineObj
                            End If
                        Next
                    Next
                    ' GetMoveObj moves bkObj by half the distance between the two long edges,
                    ' using skObj's start point as reference, to give the line that cuts every
                    ' outline.
                    Dim dist As Double = GetTwoObjDist(bkObj, skObj)
                    Dim bspt As New PointDouble, espt As New PointDouble
                    skObj.GetBegEndPoint(bspt, espt)
                    Dim moveObj As GraphicsBlock = GetMoveObj(bkObj, dist / 2, bspt)
                    Dim bPt As New PointDouble, espt1 As New PointDouble
                    ' The argument order is deliberate: espt1 receives the begin point and bPt the
                    ' end point.
                    moveObj.GetBegEndPoint(espt1, bPt)
                    ' These are the coefficients of the mid-line written as A*x + B*y + C = 0
                    ' through espt1 and bPt; both points satisfy the equation.
                    Dim xs1 As Double = bPt.Y - espt1.Y
                    Dim xs2 As Double = espt1.X - bPt.X
                    Dim xs3 As Double = bPt.X * espt1.Y - espt1.X * bPt.Y
                    For Each fAreaObj In direcColl
                        Dim arrForLine() As PointDouble = Nothing
                        For Each flineObj As GraphicsBlock In CType(fAreaObj, UnionBlock).data
                            ' Edges parallel to the mid-line are skipped, because they would make
                            ' the determinant d below zero.
                            If IsParallelObj(flineObj, moveObj) = False Then
                                Dim bp As New PointDouble, ep As New PointDouble
                                flineObj.GetBegEndPoint(bp, ep)

                                Dim xsTmp1 As Double = ep.Y - bp.Y
                                Dim xsTmp2 As Double = bp.X - ep.X
                                Dim xsTmp3 As Double = ep.X * bp.Y - bp.X * ep.Y

                                ' Uses Cramer's rule to find where the two infinite lines cross.
                                ' Example: mid-line (0,0)-(10,0) gives 0, -10, 0; edge
                                ' (2,-1)-(2,1) gives 2, 0, -4; d = 20, X = 40/20 = 2, Y = 0, so
                                ' the crossing is (2,0).
                                Dim d As Double = xs1 * xsTmp2 - xsTmp1 * xs2
                                Dim otherPt As New PointDouble
                                otherPt.X = (xs2 * xsTmp3 - xsTmp2 * xs3) / d
                                otherPt.Y = (xs3 * xsTmp1 - xsTmp3 * xs1) / d
                                ' The array grows by one slot per crossing, and ReDim Preserve
                                ' keeps the earlier points.
                                If arrForLine Is Nothing Then
                                    ReDim arrForLine(0)
                                Else
                                    ReDim Preserve arrForLine(arrForLine.Length)
                                End If
                                arrForLine(arrForLine.Length - 1) = otherPt
                            End If
                        Next
                        ' After OrderLineArc, the first and last points are taken as the ends of
                        ' the measured span for this area.
                        OrderLineArc(arrForLine, moveObj)
                        If arrForLine IsNot Nothing Then
                            Dim totalFAreaObj As GraphicsBlock = ConstructGraphy(arrForLine(0), arrForLine(arrForLine.Length - 1))
                            totalLen += totalFAreaObj.CalcLen
                            ' The related element is looked up again for each area. A missing
                            ' value ends the method before anything is written to calcResult or
                            ' checked.
                            Dim hdjValue As String = RevitDBOClass.GetProperValue(curEle, m_doc, RelatingStick)
                            If Not hdjValue Is Nothing AndAlso hdjValue.Length > 0 Then
                                Dim hdj As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(hdjValue)))
                                GetSubLen(curEle, hdj, totalFAreaObj, xs, poleGpoleBaseAreaObjs, gilderBaseAreaObjs, olock, fookorBaseAreaObjs, minusLen1, minusLen2, minusLen3, minusLen4, minusLen5, errFlg)
                            Else
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            ElseIf TypeOf curEle Is Autodesk.Revit.DB.FilledRegion Then
                ' When BoardObjs is Nothing, no length is added and the formula shows only zeros.
                If BoardObjs IsNot Nothing Then
                    Dim bkObj As GraphicsBlock = Nothing, skObj As GraphicsBlock = Nothing
                    ' Uses the same longest-edge search as the DirectShape branch, but over the
                    ' current element's outline only; the resulting mid-line then cuts every board
                    ' outline.
                    For Each areaLineObj As GraphicsBlock In CType(CurGraphy, UnionBlock).data
                        If bkObj Is Nothing OrElse bkObj.CalcLen < areaLineObj.CalcLen Then
                            skObj = bkObj
                            bkObj = areaLineObj
                        ElseIf skObj Is Nothing OrElse skObj.CalcLen < areaLineObj.CalcLen Then
                            skObj = areaLineObj
                        End If
                    Next
                    Dim dist As Double = GetTwoObjDist(bkObj, skObj)
                    Dim bspt As New PointDouble, espt As New PointDouble
                    skObj.GetBegEndPoint(bspt, espt)
                    Dim moveObj As GraphicsBlock = GetMoveObj(bkObj, dist / 2, bspt)
                    Dim bPt As New PointDouble, espt1 As New PointDouble
                    moveObj.GetBegEndPoint(espt1, bPt)
                    Dim xs1 As Double = bPt.Y - espt1.Y
                    Dim xs2 As Double = espt1.X - bPt.X
                    Dim xs3 As Double = bPt.X * espt1.Y - espt1.X * bPt.Y
                    ' BoardObjs and boardElems are parallel arrays, and each board's span is
                    ' deducted against its own element. The same deduction variables are passed
                    ' for every board.
                    For i = 0 To BoardObjs.Length - 1
                        Dim bObj As GraphicsBlock = BoardObjs(i)
                        Dim arrForLine() As PointDouble = Nothing
                        For Each flineObj As GraphicsBlock In CType(bObj, UnionBlock).data
                            If IsParallelObj(flineObj, moveObj) = False Then
                                Dim bp As New PointDouble, ep As New PointDouble
                                flineObj.GetBegEndPoint(bp, ep)

                                Dim xsTmp1 As Double = ep.Y - bp.Y
                                Dim xsTmp2 As Double = bp.X - ep.X
                                Dim xsTmp3 As Double = ep.X * bp.Y - bp.X * ep.Y

                                Dim d As Double = xs1 * xsTmp2 - xsTmp1 * xs2
                                Dim otherPt As New PointDouble
                                otherPt.X = (xs2 * xsTmp3 - xsTmp2 * xs3) / d
                                otherPt.Y = (xs3 * xsTmp1 - xsTmp3 * xs1) / d
                                If arrForLine Is Nothing Then
                                    ReDim arrForLine(0)
                                Else
                                    ReDim Preserve arrForLine(arrForLine.Length)
                                End If
                                arrForLine(arrForLine.Length - 1) = otherPt
                            End If
                        Next
                        OrderLineArc(arrForLine, moveObj)
                        If arrForLine IsNot Nothing Then
                            Dim fAreaObj As GraphicsBlock = ConstructGraphy(arrForLine(0), arrForLine(arrForLine.Length - 1))
                            totalLen += fAreaObj.CalcLen
                            GetSubLen(boardElems(i), boardElems(i), fAreaObj, xs, poleGpoleBaseAreaObjs, gilderBaseAreaObjs, olock, fookorBaseAreaObjs, minusLen1, minusLen2, minusLen3, minusLen4, minusLen5, errFlg)
                        End If
                    Next
                End If
            Else
                ' Other element types measure one line for curEle and subtract four deductions.
                Dim totalFkObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
                totalLen = totalFkObj.CalcLen
                Dim hdjValue As String = RevitDBOClass.GetProperValue(curEle, m_doc, RelatingStick)
                If hdjValue Is Nothing OrElse hdjValue.Length = 0 Then
                    Exit Sub
                End If
                Dim hdj As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(hdjValue)))

                GetSubLen(curEle, hdj, totalFkObj, xs, poleGpoleBaseAreaObjs, gilderBaseAreaObjs, olock, fookorBaseAreaObjs, minusLen1, minusLen2, minusLen3, minusLen4, errFlg)
            End If
            ' Assigned rather than appended. For example, a total of 8000 with deductions of 500,
            ' 0, 300, 0 and 200 gives a result of 7.0.
            calcResult.formula = RuleTotolLen & CTDbl(totalLen / 1000) & "-" & CTDbl(minusLen1 / 1000) & "-" & CTDbl(minusLen2 / 1000) & "-" & _
                                    CTDbl(minusLen3 / 1000) & "-" & CTDbl(minusLen4 / 1000) & "-" & CTDbl(minusLen5 / 1000)
            calcResult.result = totalLen / 1000 - minusLen1 / 1000 - minusLen2 / 1000 - minusLen3 / 1000 - minusLen4 / 1000 - minusLen5 / 1000
        End If

        ' Reached only when no early return was taken.
        GetDedectionsCheckContent(curEle, errFlg, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
