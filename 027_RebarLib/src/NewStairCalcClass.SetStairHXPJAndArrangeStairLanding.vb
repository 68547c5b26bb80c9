' Lays out stair reinforcement in a Revit model. Set_Stair_HXPJ places a row of straight bars
' across a stair run, spaced along the run, trimmed where they meet the landing, and optionally
' bent at both ends. Arrange_StairLanding reads a landing's parameter dictionary and sends each
' entry to the landing bar routines. Millimetre values are divided by 304.8 to turn them into
' Revit lengths in feet. Settings are read by name as mCalcName plus a fixed suffix, and every bar
' is handed to CalcNewRebar.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Text.Encoding
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CXSTDMODULE
Imports Func
Imports GeometryClass.ThreeDml
Imports RebarEngine
Imports RebarFunc
Imports RevitLib
Imports RevitTranCxSolid
Imports RevitTranCxSolid.RevitCXSolidInterface

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "基本字段"

#End Region

    ''' <summary>
    ''' Bars span the run's width and are stepped from begXyz towards endXyz. The step count comes
    ''' from reinInfos(0).JM, and the steps run out from the cover ptbbhc. Bars alternate between
    ''' the first two parsed rebar entries. The method returns without placing anything in these
    ''' cases: either endpoint is unset, there is no landing, the rebar text does not parse, the
    ''' length is shorter than the cover, the count is zero, or the cross line does not cut the run
    ''' solid in exactly one segment.
    ''' </summary>
    Private Sub Set_Stair_HXPJ(gjxx As String, gjName As String, runOriXyz As XYZ, begXyz As XYZ, endXyz As XYZ, stairRun As StairRunClass, para As StairCalcParaClass, stairLand As StairLandClass, style As String, isTowardsUp As Boolean)
        If Func.ThreeDCalcClass.IsXYZDblNothing(begXyz) OrElse Func.ThreeDCalcClass.IsXYZDblNothing(endXyz) Then Return
        If stairLand Is Nothing Then Return
        Dim reinInfos As ReinInfoAnalyClass() = AnalyzeRebarInfo(gjxx)
        If reinInfos Is Nothing Then Return
        Dim cover As Double = ptbbhc
        Dim totalLen As Double = Math.Round(Func.ThreeDCalcClass.CalcDistance(begXyz, endXyz))
        If totalLen - cover < 0 Then Return
        ' For example, totalLen 1200 and cover 15 give 1185 / 200 = 5.925, which
        ' SetNumericalValueByPrecision turns into a count. If the count is 6, the spacing is 1185
        ' / 5 = 237. A count of 1 leaves the spacing at 0, so the single bar sits at the cover.
        Dim barCount As Integer = MyBase.SetNumericalValueByPrecision(calcAccuracy, (totalLen - cover) / reinInfos(0).JM)
        If Not barCount > 0 Then Return
        Dim spacing As Double = 0
        If barCount > 1 Then spacing = (totalLen - cover) / (barCount - 1)
        ' Formula text for the count: the usable length and the spacing JM joined by a fixed
        ' separator. It is passed unchanged to every bar.
        Dim countFormula As String = MyBase.SetNumericalCalculationFormula(calcAccuracy, CStr(totalLen - cover) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10882) & CStr(reinInfos(0).JM))
        ' Builds a line through runOriXyz, reaching tdWidth both ways along para.moveVert, so that
        ' it crosses the whole run. Its cut through the run solid gives the bar's span.
        Dim lineStart As XYZ = Func.ThreeDCalcClass.GetExpendPt(runOriXyz, para.moveVert, stairRun.tdWidth)
        Dim lineEnd As XYZ = Func.ThreeDCalcClass.GetExpendPt(runOriXyz, -para.moveVert, stairRun.tdWidth)
        Dim crossLine As Line = Line.CreateBound(lineStart, lineEnd)
        Dim curves As List(Of Curve) = GetSoildCurveIntersetct(stairRun.solid, crossLine, True)
        If Not curves.Count = 1 Then Return
        Dim startPt As XYZ = curves(0).GetEndPoint(0)
        Dim endPt As XYZ = curves(0).GetEndPoint(1)
        Dim dir As XYZ = endPt - startPt
        ' Pulls both ends of the cut segment inward by the side cover tdbhc, converted from
        ' millimetres to feet.
        startPt = Func.ThreeDCalcClass.GetExpendPt(startPt, dir, tdbhc / 304.8)
        endPt = Func.ThreeDCalcClass.GetExpendPt(endPt, -dir, tdbhc / 304.8)
        ' The distance from begXyz to its projection on the cross line shifts the segment. This
        ' makes the first bar line up with begXyz rather than with runOriXyz.
        Dim projResult As IntersectionResult = crossLine.Project(begXyz)
        If projResult Is Nothing Then Return
        Dim projPt As XYZ = projResult.XYZPoint
        Dim offsetDir As XYZ = begXyz - projPt
        Dim offsetDist As Double = Func.ThreeDCalcClass.CalcDistance(begXyz, projPt)
        startPt = Func.ThreeDCalcClass.GetExpendPt(startPt, offsetDir, offsetDist / 304.8)
        endPt = Func.ThreeDCalcClass.GetExpendPt(endPt, offsetDir, offsetDist / 304.8)
        Dim runDir As XYZ = endXyz - begXyz
        Dim hookDir As XYZ = XYZ.BasisZ
        Dim addEndBend As Boolean = False
        Dim bendFormula As String = ""
        Dim hookName As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12402)
        Dim hookOrient As RebarHookOrientation
        ' The style picks one of two setting pairs. isTowardsUp then picks the keys for the bend
        ' flag and the bend formula. A downward run also flips the bend direction to -Z. Any other
        ' style leaves bends off and hookDir at +Z.
        Select Case style
            Case mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39822), mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39810)
                If Not isTowardsUp Then
                    addEndBend = GetBoolValue(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46066)))
                    bendFormula = ReplaceChToEn(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46094)))
                    hookDir = -hookDir
                Else
                    addEndBend = GetBoolValue(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46124)))
                    bendFormula = ReplaceChToEn(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46154)))
                End If
            Case mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39800), mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39788)
                If Not isTowardsUp Then
                    addEndBend = GetBoolValue(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46184)))
                    bendFormula = ReplaceChToEn(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46214)))
                    hookDir = -hookDir
                Else
                    addEndBend = GetBoolValue(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46244)))
                    bendFormula = ReplaceChToEn(GetCalcSetValueByName(mCalcName & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46274)))
                End If
        End Select
        hookOrient = RebarHookOrientation.Left
        For index As Integer = 0 To barCount - 1
            ' The offset runs from the cover in whole spacings, so the last bar lands at totalLen
            ' when the count is more than 1.
            Dim offset As Double = cover + index * spacing
            ' Odd positions take reinInfos(1), so AnalyzeRebarInfo must return at least two
            ' entries once barCount is 2 or more.
            Dim infoIndex As Integer = index Mod 2
            Dim reinInfo As ReinInfoAnalyClass = reinInfos(infoIndex)
            Dim addHook As Boolean = CheckIsAddHook(isHook, reinInfo.lb)
            Dim bendLen As Double = 0
            Dim bendText As String = ""
            ' The bend formula sees four fixed variable names. The first two both map to the
            ' landing height, the third to ptbbhc and the fourth to the bar diameter zj.
            ' CalcFormulaValue returns the bend length and its display text.
            Dim mapData As New JssMapData(New String() {btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8884), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46304), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11078), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3656)}, New Object() {stairLand.Height, stairLand.Height, ptbbhc, reinInfo.zj}, False)
            MyBase.CalcFormulaValue(bendFormula, mapData, bendLen, bendText)
            Dim barStart As XYZ = Func.ThreeDCalcClass.GetExpendPt(startPt, runDir, offset / 304.8)
            Dim barEnd As XYZ = Func.ThreeDCalcClass.GetExpendPt(endPt, runDir, offset / 304.8)
            Dim lenText As String = ""
            Dim shapeText As String = ""
            shapeText = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46028)
            ' The default length text is the run width and the cover, joined by a fixed separator.
            ' The landing cut below replaces it with the measured bar length.
            lenText = CStr(stairRun.tdWidth) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11040) & CStr(tdbhc)
            Dim barPts As List(Of XYZ)
            Dim planePt As XYZ
            Dim barPlane As Plane
            Dim barNormal As XYZ
            Dim rebarName As String
            ' Where a bar hits the landing, one end is cut back to the hit point and held
            ' tdbhc from it. If barStart lies outside the landing solid, the end moves;
            ' otherwise the start moves.
            If stairLand IsNot Nothing Then
                Dim hitPt As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(Line.CreateBound(barStart, barEnd), stairLand.solid)
                If Not Func.ThreeDCalcClass.IsXYZDblNothing(hitPt) Then
                    dir = barEnd - barStart
                    ' Deciding which end to trim depends on whether barStart is inside the landing
                    ' solid. The test casts along +Z, with twice the landing's maxMbrLen as the
                    ' reach.
                    If Not RebarFunc.GraphicOperation.WhetherTheXyzIsInSolid(barStart, stairLand.solid, New XYZ(0, 0, 1), stairLand.maxMbrLen * 2) Then
                        barEnd = Func.ThreeDCalcClass.GetExpendPt(hitPt, -dir, tdbhc / 304.8)
                    Else
                        barStart = Func.ThreeDCalcClass.GetExpendPt(hitPt, dir, tdbhc / 304.8)
                    End If
                    shapeText = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46312)
                    lenText = CStr(Math.Round(Func.ThreeDCalcClass.CalcDistance(barStart, barEnd)))
                End If
            End If
            ' Drops any bar shorter than 4.5 diameters after trimming. For example, with zj 10,
            ' anything under 45 is skipped and no rebar is created for that position.
            If Func.ThreeDCalcClass.CalcDistance(barStart, barEnd) < 4.5 * reinInfo.zj Then
                Continue For
            End If
            barPts = New List(Of XYZ)
            barPts.Add(barStart)
            barPts.Add(barEnd)
            ' A third point one foot along hookDir from barEnd fixes the bar's plane. Since
            ' hookDir is vertical, the plane is vertical and holds the bar. Its normal is passed
            ' to CalcNewRebar.
            planePt = Func.ThreeDCalcClass.GetExpendPt(barEnd, hookDir, 1)
            barPlane = RebarFunc.GraphicOperation.CreatePlaneByXyz(New XYZ() {barStart, barEnd, planePt})
            barNormal = barPlane.Normal
            ' End bends are added only when the setting is on and the formula length is more than
            ' 3 diameters. For example, with zj 10 and bendLen 120, both ends get a 120 mm leg
            ' along hookDir, which gives a four-point bar. The shape and length texts are extended
            ' to match.
            If addEndBend AndAlso bendLen > 3 * reinInfo.zj Then
                Dim bendStart As XYZ = Func.ThreeDCalcClass.GetExpendPt(barStart, hookDir, bendLen / 304.8)
                Dim bendEnd As XYZ = Func.ThreeDCalcClass.GetExpendPt(barEnd, hookDir, bendLen / 304.8)
                barPts.Insert(0, bendStart)
                barPts.Add(bendEnd)
                lenText = lenText & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11556) & bendText & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11112)
                shapeText &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10910)
            End If
            rebarName = name & gjName
            CalcNewRebar(reinInfo.gjxx, rebarName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, barPts, lenText, shapeText, reinInfo.barType, 1, countFormula, spacing, barNormal, addHook, hookName, hookName, RebarStyle.Standard, hookOrient, hookOrient, isTowardsUp, Nothing, True)
        Next
    End Sub

    Private Function GetBoolValue(value As String) As Boolean
        ' Returns True only when the text equals one of two fixed values, or equals a third fixed
        ' value ignoring case. Any other text returns False.
        If value.Equals(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11176)) OrElse value.Equals(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24958)) OrElse value.ToLower().Equals(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32378)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the landing's rotation in angCol, keyed by the element id text. It returns the
    ''' stored angle negated, or 0 when the landing has no entry.
    ''' </summary>
    Private Function GetStairLandRoateAngle(stairLand As Element) As Double
        Dim angle As Double = 0
        If angCol.Contains(stairLand.Id.ToString()) Then angle = -CDbl(angCol(stairLand.Id.ToString()))
        Return angle
    End Function

    ''' <summary>
    ''' Keys in paraDic fall into two groups. Four fixed keys, compared in lower case, set the four
    ''' landing bar values. Any other key must name an axis in axisCol, or it is ignored. A
    ''' name-based test on the key sends it to the negative bar setter or to the distribution bar
    ''' setter. The four landing bar groups are placed last, even when paraDic is empty.
    ''' </summary>
    Private Sub Arrange_StairLanding(landClass As StairLandClass)
        Dim paraDic As Dictionary(Of String, String) = landClass.paraDic
        Dim axisCol As Collection = landClass.axisCol
        ' All four bar values start from the same fixed default. A key that is missing from
        ' paraDic keeps that default.
        Dim gjValue1 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17624)
        Dim gjValue2 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17624)
        Dim gjValue3 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17624)
        Dim gjValue4 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17624)
        If paraDic.Count > 0 Then
            Dim negDic As New Dictionary(Of Integer, NegTendonsClass)
            For Each kv As KeyValuePair(Of String, String) In paraDic
                Dim key As String = kv.Key
                Dim value As String = kv.Value
                Select Case key.ToLower()
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17640)
                        gjValue1 = value
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17652)
                        gjValue2 = value
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10824)
                        gjValue3 = value
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10836)
                        gjValue4 = value
                    Case Else
                        If Not axisCol.Contains(key) Then
                            Continue For
                        End If
                        Dim axisPts As PointDouble() = CType(axisCol(key), PointDouble())
                        Dim isSecond As Boolean = False
                        Dim isNeg As Boolean = False
                        ' The prefix tests use the key's original case, unlike the Select above.
                        ' The marker is replaced by a new prefix before the key is passed on. A
                        ' key with the first marker goes into negDic. Of the other keys, those
                        ' with neither marker are flagged as second-layer.
                        If key.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17550)) Then
                            isNeg = True
                            key = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17718) & key.Replace(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17550), "")
                        ElseIf key.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17664)) Then
                            key = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46326) & key.Replace(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17664), "")
                            isSecond = False
                        Else
                            key = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46340) & key.Replace(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17678), "")
                            isSecond = True
                        End If
                        If isNeg Then
                            Set_StairLand_New_FJ(key, value, axisPts, landClass, negDic)
                        Else
                            Set_New_StairLand_ZYBZ(key, value, axisPts, landClass, isSecond)
                        End If
                End Select
            Next
            ' Negative bars collected in negDic are processed as a group after every key has been
            ' read. Set_StairLand_Fbj is told whether the first and second bar values are
            ' non-empty.
            If negDic.Count > 0 Then
                Dim hasValue1 As Boolean = False
                Dim hasValue2 As Boolean = False
                If gjValue1.Length > 0 Then hasValue1 = True
                If gjValue2.Length > 0 Then hasValue2 = True
                Set_StairLand_Fbj(negDic, landClass, hasValue1, hasValue2)
            End If
        End If
        ' The flag pairs are (False, True) and (True, True) for values 1 and 3, and (False, False)
        ' and (True, False) for values 2 and 4. Value 3 is placed before value 2.
        Set_New_StairLanding_GJ(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10790), gjValue1, landClass, False, True)
        Set_New_StairLanding_GJ(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10848), gjValue3, landClass, True, True)
        Set_New_StairLanding_GJ(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10802), gjValue2, landClass, False, False)
        Set_New_StairLanding_GJ(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10860), gjValue4, landClass, True, False)
    End Sub
End Class
