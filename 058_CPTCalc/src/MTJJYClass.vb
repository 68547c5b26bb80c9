' Computes the concrete volume and formwork area of a board element in a Revit model, deducting
' the intersecting components that the active rule strings select. Calc is the entry point: it
' rejects misclassified elements, resets the per-element component collections, gathers
' intersecting elements, reads the board thickness into Ply and then runs CalcMTJJY. CalcBjyVol
' and CalcBjyArea each turn the rule list into per-category collections, obtain the deduction
' amounts, and write both a readable formula and a numeric result into calcResult. Both finish by
' recording deduction check content from the detections they gathered. Quantities are
' millimetre-based: volumes are divided by 1000 three times and areas twice for output.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math

Partial Public Class MTJJYClass
    Inherits BaseGraphy

#Region "字段定义"
    ''' <summary>
    ''' These collections stay Nothing until InitIntersectComponent replaces them with empty ones,
    ''' so Calc must reset them before anything reads them.
    ''' </summary>
    Private colPole As Collection = Nothing
    Private colFloor As Collection = Nothing
    ''' <summary>
    ''' Calc sets both to the same board thickness; CalcBjyVol multiplies areas by Ply and divides
    ''' by 1000 to show it in metres.
    ''' </summary>
    Private Ply, boardPly As Double
    Private UpHeight As Integer = 0
    Private zcHeight, zcDownHeight As Double
    Private colCrossBoard1 As Collection = Nothing, colCrossBoard2 As Collection = Nothing
    Private colLGirder As Collection = Nothing
    Private colKPole As Collection = Nothing
    Private colJSJ As Collection = Nothing
    Private colSlabEdge1 As Collection = Nothing

    Private colZD As Collection = Nothing
    Private colMTJ As Collection = Nothing
    Private colDLJC As Collection = Nothing
    Private colTXJC As Collection = Nothing
    Private colSBJC As Collection = Nothing
    Private colJCL As Collection = Nothing

    ''' <summary>
    ''' Shared, so every instance reads the same fifteen SupportClass entries.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {SupportClass.cMTJJY, SupportClass.cMTJLY, SupportClass.cKBHT, SupportClass.JCBHT, SupportClass.cTBR, SupportClass.cSEV,
        SupportClass.cKBDZBJ, SupportClass.cKBDTY, SupportClass.cKBTBGD, SupportClass.cDLJC, SupportClass.cMTT, SupportClass.cKBJB, SupportClass.cHKBTBR, SupportClass.cHKBTBB, SupportClass.cTPBHT}
#End Region

    Public Sub CalcBjyVol(curSolid As Solid, holeSolid As Solid, area As Double, tempAreaStr As String, volume As Double, isStander As Boolean, xs As Double, IsMultiDraw As Boolean, arrRule As ArrayList, colEndCrossGirder As Collection, colJSJParam As Collection, colJSJHoleParam As Collection, volPoleCondition As Double,
                           holeCondition As Double, ByRef calcResult As CptLib.CalcResult,
                           countItem As String)
        ' tempCalcInfo carries the chosen intersecting collections into the deduction routines,
        ' and DetectionsColl collects the deduction records reported at the end.
        Dim tempCalcInfo As New MTJJYInterElem
        Dim boardIntersectByZd As Boolean = False, isCalcJsj As Boolean = False
        Dim DetectionsColl As New Collection
        ' interJSJColl starts as the hole-parameter collection and is switched to colJSJParam only
        ' when the wall-top-in-beam rule is active.
        Dim interJSJColl As Collection = colJSJHoleParam, hasHole As Boolean = False, hasGirder As Boolean = False

        ' Rules match by exact string, so a null or empty list turns every deduction off and only
        ' the base quantity is reported.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣除1#凯捷") Then tempCalcInfo.colInterKPole = colKPole
            If arrRule.Contains("扣除2#凯捷") Then tempCalcInfo.colInterQPole = colQPole
            ' Pile-like categories keep only members that intersect curEle; any hit sets
            ' boardIntersectByZd, which forces the solid-based branch below. Other categories take
            ' the whole collection.
            If arrRule.Contains("扣除钻孔灌注桩") Then tempCalcInfo.colInterZD = FilterIntersectElement(curEle, colZD, True) : If Not tempCalcInfo.colInterZD Is Nothing AndAlso tempCalcInfo.colInterZD.Count > 0 Then boardIntersectByZd = True
            If arrRule.Contains("扣除锚杆(锚索)") Then tempCalcInfo.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True) : If Not tempCalcInfo.colInterMTJ Is Nothing AndAlso tempCalcInfo.colInterMTJ.Count > 0 Then boardIntersectByZd = True
            If arrRule.Contains("扣除降层桩") Then tempCalcInfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True) : If Not tempCalcInfo.colInterJCL Is Nothing AndAlso tempCalcInfo.colInterJCL.Count > 0 Then boardIntersectByZd = True
            If arrRule.Contains("扣除地连墙插筋") OrElse arrRule.Contains("扣除地连墙植筋") Then tempCalcInfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True) : If Not tempCalcInfo.colInterDLJC Is Nothing AndAlso tempCalcInfo.colInterDLJC.Count > 0 Then boardIntersectByZd = True
            If arrRule.Contains("扣除板") Then tempCalcInfo.colInterBoard = colFloor
            If arrRule.Contains("扣除孔洞") Then hasHole = True : tempCalcInfo.holeSolid = holeSolid
            If arrRule.Contains("扣除砼墙(异墙体除外)") Then tempCalcInfo.colInterTWall = colTwall
            If arrRule.Contains("扣除边梁") Then
                tempCalcInfo.colInterLGirder = colLGirder
                hasGirder = True
            End If
            If arrRule.Contains("扣除主梁") Then
                tempCalcInfo.colInterGirder = colGirder
                hasGirder = True
            End If
            If arrRule.Contains("地连墙墙顶深入梁侧或成部分嵌入梁体内体积计入梁体积") Then
                isCalcJsj = True : interJSJColl = colJSJParam
                tempCalcInfo.colInterJsj = colJSJ
            End If
        End If

        Dim jlzVol As Double
        Dim tempMitJField As Double
        Dim boardOverVol As Double
        ' The formula branch needs a standard board, no pile-like intersection and xs within
        ' 0.00001 of 1; for example xs = 0.95 goes to the solid-based branch.
        If isStander AndAlso Not boardIntersectByZd AndAlso Abs(xs - 1.0#) < 0.00001 Then
            Dim TempVolColl As Collection = Nothing, sanJiao As Collection = Nothing
            Dim qgirderVol As Double = 0.0#, kgirderVol As Double = 0.0#
            Dim dgirderVol As Double = 0.0#, lgirderVol As Double = 0.0#
            Dim interTwallVol As Double = 0# '相邻砼墙
            Dim interJSJVol As Double = 0#  '地连墙顶部嵌入梁体积

            ' Fills the column, beam, wall and wall-top volumes ByRef; the pole threshold is
            ' scaled by 1,000,000, the same factor later applied to holeCondition.
            CalcGirderAndTWallVol(tempCalcInfo.colInterKPole, tempCalcInfo.colInterQPole,
                             tempCalcInfo.colInterGirder, tempCalcInfo.colInterLGirder,
                             tempCalcInfo.colInterTWall, interJSJColl, hasGirder, TempVolColl,
                             xs, colEndCrossGirder, volPoleCondition * 1000 * 1000, kgirderVol,
                             qgirderVol, dgirderVol, lgirderVol, interTwallVol, interJSJVol, sanJiao, DetectionsColl)

            Dim tempGirderCount As Integer = 0
            If hasGirder Then
                tempGirderCount = tempCalcInfo.colInterGirder.Count
            End If

            Dim tempColl As Collection = Nothing

            ' The merged collection is shared by both the hole-area and the board-overlap
            ' calculations that follow.
            AddTwoCollection(TempVolColl, sanJiao, tempColl)
            If hasHole Then
                tempMitJField = GetBoardHoleArea(m_doc, m_app, curEle, holeCondition, CurGraphy, tempColl, Nothing, 0)
            End If

            If Not isCalcJsj Then
                ' When wall-top volume is not counted into beams, it becomes an area (volume
                ' divided by Ply) added to the hole area and is then zeroed so it is not
                ' subtracted twice. For example 40,000,000 / 200 = 200,000; a zero Ply adds
                ' nothing.
                tempMitJField += IIf(Ply = 0.0#, 0, interJSJVol / Ply) : interJSJVol = 0
            End If

            GetBoardOverVolByEntity(curEle, CurGraphy, tempCalcInfo.colInterBoard, tempColl, False, 0, boardOverVol, DetectionsColl)

            ' Non-floor elements, or multi-drawn ones, skip every deduction and report the Revit
            ' computed volume, recording check content before the early exit.
            If Not TypeOf curEle Is Floor OrElse IsMultiDraw Then
                Dim volFt3 As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble
                ' Cubic feet to cubic metres; for example 10 ft³ × 0.3048³ ≈ 0.283 m³.
                Dim volm3 As Double = volFt3 * 0.3048 * 0.3048 * 0.3048
                calcResult.formula = "构件体积" & "=" & CTDbl(volm3)
                calcResult.result = volm3
                GetDedectionsCheckContent(curEle, DetectionsColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
            ' The hole area is kept only when the hole rule is on and the area reaches
            ' holeCondition scaled to the same unit; otherwise it is cleared.
            If Not hasHole OrElse tempMitJField < (holeCondition * 1000 * 1000) Then
                tempMitJField = 0.0#
            End If

            If Abs(xs - 1.0#) < 0.00001 Then
                calcResult.formula = "模板面积" & "(" & tempAreaStr & "-" & CTDbl((tempMitJField / 1000 / 1000)) & "-" & CTDbl((jlzVol / 1000 / 1000)) & ")*板厚" & CTDbl(Ply / 1000) & "-1#柱体积" & CStr(CTDbl(kgirderVol / 1000 / 1000 / 1000)) & "-2#柱体积" & CStr(CTDbl(qgirderVol / 1000 / 1000 / 1000)) & "-砼墙体积" & CStr(CTDbl(interTwallVol / 1000 / 1000 / 1000)) & "-1#梁(异板部分)体积" &
                                 CStr(CTDbl(dgirderVol / 1000 / 1000 / 1000)) & "-边梁体积" & CStr(CTDbl(lgirderVol / 1000 / 1000 / 1000)) & "-地连墙顶部嵌入梁体积" & CStr(CTDbl(interJSJVol / 1000 / 1000 / 1000)) & "-地连墙增加加量面积" & CTDbl(boardOverVol / 1000 / 1000 / 1000)
            Else
                calcResult.formula = "模板面积" & "(" & tempAreaStr & "-" & CTDbl((tempMitJField / 1000 / 1000)) & "-" & CTDbl((jlzVol / 1000 / 1000)) & ")*板厚" & CTDbl(Ply / 1000) & "-1#柱体积" & CStr(CTDbl(kgirderVol / 1000 / 1000 / 1000)) & "-2#柱体积" & CStr(CTDbl(qgirderVol / 1000 / 1000 / 1000)) &
                "-砼墙体积" & CStr(CTDbl(interTwallVol / 1000 / 1000 / 1000)) & "-1#梁(异板部分)体积" &
                CStr(CTDbl(dgirderVol / 1000 / 1000 / 1000)) & "-边梁体积" & CStr(CTDbl(lgirderVol / 1000 / 1000 / 1000)) & "-地连墙顶部嵌入梁体积" & CStr(CTDbl(interJSJVol / 1000 / 1000 / 1000)) & "-地连墙增加加量面积" & CTDbl(boardOverVol / 1000 / 1000 / 1000) & "*折减系数" & CTDbl(xs)
            End If
            ' Example: area 10,000,000, Ply 200, no deductions, xs 1 gives 2,000,000,000 / 1000³ =
            ' 2 m³.
            calcResult.result = ((area - tempMitJField - jlzVol) * Ply - kgirderVol - qgirderVol - interTwallVol - dgirderVol - lgirderVol - interJSJVol - boardOverVol) * xs / 1000 / 1000 / 1000
        Else
            ' GetBoardSubVol measures each selected deduction against the solid itself, one volume
            ' per category, returned together.
            Dim boardVolTieMuBan As MTJJYVolInfo = GetBoardSubVol(curSolid, tempCalcInfo, DetectionsColl, countItem)
            If isStander Then
                If Abs(xs - 1.0#) < 0.00001 Then
                    calcResult.formula = "模板面积" & "(" & tempAreaStr & ")*板厚" & CTDbl(Ply / 1000)
                Else
                    calcResult.formula = "模板面积" & "(" & tempAreaStr & ")*板厚" & CTDbl(Ply / 1000) & "*折减系数" & CTDbl(xs)
                End If
                ' The standard base is area × Ply × xs; the deductions below are subtracted after
                ' xs is applied, so they are not reduced by xs.
                calcResult.result = area * Ply * xs / 1000 / 1000 / 1000
            Else
                ' For a non-standard board the passed volume is used unchanged and xs is not
                ' applied.
                calcResult.formula = "构件体积" & "=" & CTDbl(volume)
                calcResult.result = volume
            End If
            calcResult.formula &= "-1#柱体积" & CStr(CTDbl(boardVolTieMuBan.interKPoleVol / 1000 / 1000 / 1000)) & "-2#柱体积" &
            CStr(CTDbl(boardVolTieMuBan.interQPoleVol / 1000 / 1000 / 1000)) & "-锚杆(锚索)体积" & CStr(CTDbl(boardVolTieMuBan.interMTJVol / 1000 / 1000 / 1000)) & "-地连墙插筋(植筋)体积" & CStr(CTDbl(boardVolTieMuBan.interDLJCVol / 1000 / 1000 / 1000)) & "-钻孔灌注桩体积" & CStr(CTDbl(boardVolTieMuBan.interZDVol / 1000 / 1000 / 1000)) & "-降层桩体积" &
            CStr(CTDbl(boardVolTieMuBan.interJCLVol / 1000 / 1000 / 1000)) & "-砼墙体积" & CStr(CTDbl(boardVolTieMuBan.interTWallVol / 1000 / 1000 / 1000)) & "-1#梁(异板部分)体积" & CStr(CTDbl(boardVolTieMuBan.interGirderVol / 1000 / 1000 / 1000)) & "-边梁体积" & CStr(CTDbl(boardVolTieMuBan.interLGirderVol / 1000 / 1000 / 1000)) & "-3#柱体积" & CStr(CTDbl(boardVolTieMuBan.interBoardVol / 1000 / 1000 / 1000)) & "-地连墙顶部嵌入梁体积" & CStr(CTDbl(boardVolTieMuBan.interJSJVol / 1000 / 1000 / 1000)) & "-孔洞体积" & CStr(CTDbl(boardVolTieMuBan.interHoleVol / 1000 / 1000 / 1000))
            ' Twelve sub-volumes are summed and converted to cubic metres before being taken from
            ' the base result.
            calcResult.result -= (boardVolTieMuBan.interJCLVol + boardVolTieMuBan.interZDVol + boardVolTieMuBan.interDLJCVol + boardVolTieMuBan.interMTJVol + boardVolTieMuBan.interKPoleVol +
            boardVolTieMuBan.interQPoleVol + boardVolTieMuBan.interTWallVol +
            boardVolTieMuBan.interLGirderVol + boardVolTieMuBan.interGirderVol +
            boardVolTieMuBan.interBoardVol + boardVolTieMuBan.interJSJVol + boardVolTieMuBan.interHoleVol) / 1000 / 1000 / 1000
        End If
        ' Runs for both branches; the early-exit path above records its own check content instead.
        GetDedectionsCheckContent(curEle, DetectionsColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Produces the formwork area by subtracting each selected category's formwork share from the
    ''' given area.
    ''' </summary>
    Private Sub CalcBjyArea(solid As Solid, area As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim colIntertwall As Collection = Nothing
        Dim colIntersectLGirder As Collection = Nothing
        Dim colIntersectGirder As Collection = Nothing
        Dim colIntersectKPole As Collection = Nothing
        Dim colIntersectQPole As Collection = Nothing
        Dim colIntersectJSJ As Collection = Nothing
        Dim colIntersectMTJ As Collection = Nothing
        Dim colIntersectJCL As Collection = Nothing
        Dim colIntersectZD As Collection = Nothing
        Dim colIntersectDLJC As Collection = Nothing
        Dim colIntersectBoard As Collection = Nothing
        Dim colDetections As New Collection
        ' Unlike CalcBjyVol, collections are passed unfiltered, and GetMouldAarea alone works out
        ' what touches the solid.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣除1#凯捷") Then colIntersectKPole = colKPole
            If arrRule.Contains("扣除2#凯捷") Then colIntersectQPole = colQPole
            If arrRule.Contains("扣除钻孔灌注桩") Then colIntersectZD = colZD
            If arrRule.Contains("扣除锚杆(锚索)") Then colIntersectMTJ = colMTJ
            If arrRule.Contains("扣除降层桩") Then colIntersectJCL = colJCL
            If arrRule.Contains("扣除地连墙插筋") OrElse arrRule.Contains("扣除地连墙植筋") Then colIntersectDLJC = colDLJC
            If arrRule.Contains("扣除板") Then colIntersectBoard = colFloor
            If arrRule.Contains("扣除砼墙(异墙体除外)") Then colIntertwall = colTwall
            If arrRule.Contains("扣除边梁") Then colIntersectLGirder = colLGirder
            If arrRule.Contains("扣除主梁") Then colIntersectGirder = colGirder
            If arrRule.Contains("地连墙墙顶深入梁侧或成部分嵌入梁体内体积计入梁体积") Then colIntersectJSJ = colJSJ
        End If

        Dim vol As MTJJYModuleInfo = GetMouldAarea(solid, colIntersectKPole, colIntersectQPole, colIntertwall, colIntersectLGirder, colIntersectJCL, colIntersectJSJ, colIntersectMTJ, colIntersectZD, colIntersectBoard, colIntersectDLJC, colIntersectGirder, colDetections, countItem)

        calcResult.formula = "模板面积(" & CStr(CTDbl(area)) & ")-2#柱模板面积" & CStr(CTDbl(vol.interQPoleModule)) & "-1#柱模板面积" & CStr(CTDbl(vol.interKPoleModule)) & "-地连墙顶嵌入梁部分模板面积" & CTDbl(vol.interJSJModule) & "-降层桩模板面积" & CStr(CTDbl(vol.interJCLModule)) & "-锚杆(索)模板面积" & CStr(CTDbl(vol.interMTJModule)) & "-地连墙插筋(植筋)模板面积" & CStr(CTDbl(vol.interDLJCModule)) & "-砼墙模板面积" & CStr(CTDbl(vol.interTWallModule)) &
        "-1#梁模板面积" & CStr(CTDbl(vol.interGirderModule)) & "-边梁模板面积" & CStr(CTDbl(vol.interLGirderModule)) & "-钻孔灌注桩模板面积" & CStr(CTDbl(vol.interZDModule)) & "-3#柱模板面积" & CStr(CTDbl(vol.interBoardModule))

        ' A plain subtraction with no unit scaling, so area and the eleven deductions must already
        ' share one unit; for example 50 − 2 − 3 gives 45.
        calcResult.result = (area - vol.interQPoleModule - vol.interKPoleModule - vol.interTWallModule - vol.interGirderModule - vol.interLGirderModule - vol.interBoardModule - vol.interJSJModule - vol.interJCLModule - vol.interMTJModule - vol.interDLJCModule - vol.interZDModule)

        ' Check content is built from the solid's faces rather than from the element.
        GetDedectionsCheckContent(solid.Faces, colDetections, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#Region "计算主函数"
    ''' <summary>
    ''' Order matters: reset the collections, collect intersecting elements, read thickness, then
    ''' calculate, since the calculation reads all three.
    ''' </summary>
    Public Overrides Sub Calc()
        If ClassifyError(Me.curEle, curValue.cptClass) Then Exit Sub

        ' Passing True sets the positive board value ahead of any collection or calculation.
        SetPosBoardValue(True)
        '获取图元
        InitIntersectComponent()

        ' Runs after the reset, so only elements found for the current element are held.
        GetAllMTJJYInterElems(curEle.Document, curEle)
        ' Thickness comes from the element's type, not from its geometry.
        Ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, curEle)
        boardPly = Ply

        CalcMTJJY()
    End Sub
#End Region

#Region "初始化图元"
    ''' <summary>
    ''' Assigns fresh empty collections on every call, so nothing collected for a previous element
    ''' survives into the next calculation.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colPole = New Collection
        colFloor = New Collection
        colTwall = New Collection
        colLGirder = New Collection
        colGirder = New Collection
        colCGirder = New Collection
        colKGirder = New Collection
        colDGirder = New Collection
        colKPole = New Collection
        colQPole = New Collection
        colJSJ = New Collection
        colZD = New Collection
        colMTJ = New Collection
        colTXJC = New Collection
        colDLJC = New Collection
        colSBJC = New Collection
        colJCL = New Collection
        colSlabEdge1 = New Collection
        colSlabEdge2 = New Collection
    End Sub
#End Region

End Class
