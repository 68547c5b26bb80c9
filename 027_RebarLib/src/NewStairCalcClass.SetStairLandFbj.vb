' Lays out negative bars along the edges of a stair landing and passes each bar's 3D path to the
' rebar builder. Set_StairLand_Fbj walks the per-edge bar definitions and spaces bars across each
' edge. It trims or extends each bar against the previous and next edges, using either that edge's
' own bar or a girder recorded for it, and can add downward drops at the ends. Edge keys are
' 1-based positions in the landing's top outline, and neighbour lookups wrap from the last edge
' back to the first. The other routines are geometric probes over a landing outline: farthest
' boundary hits along a line, the nearest girder hit along a 3D line, and the first outline piece
' accepted for a point.
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports Func
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RevitCXConversionLib
Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 获取梯边在平台上最远的边索引
    ''' </summary>
    Private Function GetLandFjFarLineIndex(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal landOriObj As CadLib.UnionBlock) As Integer
        ' The probe runs from pt1 through pt2 and is lengthened past pt2 by the larger of the
        ' landing's bounding-box width and height, so it can reach edges beyond the stair edge;
        ' distances are still measured from pt1.
        Dim tAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt2, pt1)
        Dim len As Double = Math.Max(landOriObj.DblMbr.XMax - landOriObj.DblMbr.XMin, landOriObj.DblMbr.YMax - landOriObj.DblMbr.YMin)
        pt2 = GraphicsMathLib.ComponentMath.GetExtendPt(pt2, tAng, len)
        Dim disMax As Double = 0
        Dim indexMax As Integer = 0
        ' Data is a 1-based collection, so the returned index matches Item(m), and 0 means no
        ' child was hit. Distances are rounded to whole units and only a strictly larger one wins,
        ' so when two hits round to the same value the earlier child keeps the index.
        For m = 1 To landOriObj.Data.Count
            Dim sb As CadLib.GraphicsBlock = landOriObj.Data.Item(m)
            If TypeOf sb Is CadLib.PolyLineBlock Then
                Dim spt As CadLib.PointDouble = New CadLib.PointDouble
                Dim ept As CadLib.PointDouble = New CadLib.PointDouble
                sb.GetBegEndPoint(spt, ept)
                ' Parallel segments are skipped before intersecting, because parallel lines give
                ' no single crossing point.
                If GraphicsMathLib.ComponentMath.IsParallel(pt1, pt2, spt, ept) Then
                    Continue For
                End If
                Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, pt2, spt, ept)
                ' The crossing is found on the segment's full line, so it counts only if it also
                ' lies on the segment itself, not on its extension.
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) OrElse Not GraphicsMathLib.ComponentMath.IsOnSect(pt, spt, ept) Then
                    Continue For
                End If
                Dim dis1 As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt1))
                If dis1 > disMax Then
                    disMax = dis1
                    indexMax = m
                End If
            ElseIf TypeOf sb Is CadLib.ArcBlock Then
                ' Arcs go through a separate helper, and a point that IsPtDblNothing flags is
                ' treated as a miss; unlike the polyline branch, no on-segment or on-arc test
                ' follows.
                Dim pt As CadLib.PointDouble = RebarFunc.GraphicOperation.GetTheFarstArcLineInserctPointDouble(pt1, pt2, sb)
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                    Continue For
                End If
                Dim dis1 As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt1))
                If dis1 > disMax Then
                    disMax = dis1
                    indexMax = m
                End If
            End If
        Next
        Return indexMax
    End Function
    ''' <summary>
    ''' 获取梯边两端在平台上最远的边索引
    ''' </summary>
    Private Sub GetLandGJMinAndFarLineIndex(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal landOriObj As CadLib.UnionBlock, ByRef begIndex As Integer, ByRef endIndex As Integer)
        ' tAng is the direction along the stair edge; t1 and t2 below extend it outward at both
        ' ends.
        Dim tAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt2, pt1)
        Dim len As Double = Math.Max(landOriObj.DblMbr.XMax - landOriObj.DblMbr.XMin, landOriObj.DblMbr.YMax - landOriObj.DblMbr.YMin)
        ' Both ends are extended by the larger bounding side: t1 backward past pt1 and t2 forward
        ' past pt2. This gives two probes, each starting at one stair end point and running across
        ' the landing in opposite directions.
        Dim t1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt1, tAng + 180, len)
        Dim t2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt2, tAng, len)
        ' Both results stay 0 when nothing is hit. As in GetLandFjFarLineIndex, rounding plus a
        ' strict comparison lets the earlier child win ties.
        begIndex = 0
        endIndex = 0
        Dim distOne As Double = 0
        Dim distTwo As Double = 0
        For m = 1 To landOriObj.Data.Count
            Dim sb As CadLib.GraphicsBlock = landOriObj.Data.Item(m)
            If TypeOf sb Is CadLib.PolyLineBlock Then
                Dim spt As CadLib.PointDouble = New CadLib.PointDouble
                Dim ept As CadLib.PointDouble = New CadLib.PointDouble
                sb.GetBegEndPoint(spt, ept)
                If GraphicsMathLib.ComponentMath.IsParallel(t1, t2, spt, ept) Then
                    Continue For
                End If
                ' Probe from pt1 forward beyond pt2: the farthest hit, measured from pt1, sets
                ' endIndex.
                Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, t2, spt, ept)
                If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                    If GraphicsMathLib.ComponentMath.IsOnSect(pt, spt, ept) Then
                        Dim dist As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt1))
                        If dist > distTwo Then
                            distTwo = dist
                            endIndex = m
                        End If
                    End If
                End If
                ' Probe from pt2 backward beyond pt1: the farthest hit, measured from pt2, sets
                ' begIndex. Each child is tested against both probes, so one child can supply both
                ' indexes.
                pt = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(t1, pt2, spt, ept)
                If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                    If GraphicsMathLib.ComponentMath.IsOnSect(pt, spt, ept) Then
                        Dim dist As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt2))
                        If dist > distOne Then
                            distOne = dist
                            begIndex = m
                        End If
                    End If
                End If
            ElseIf TypeOf sb Is CadLib.ArcBlock Then
                Dim pt As CadLib.PointDouble = RebarFunc.GraphicOperation.GetTheFarstArcLineInserctPointDouble(pt1, t2, sb)
                If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                    ' Arc hits must also pass IsOnArc before they count.
                    If GraphicsMathLib.ComponentMath.IsOnArc(pt, sb) Then
                        Dim dist As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt1))
                        If dist > distTwo Then
                            distTwo = dist
                            endIndex = m
                        End If
                    End If
                End If
                pt = RebarFunc.GraphicOperation.GetTheFarstArcLineInserctPointDouble(t1, pt2, sb)
                If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(pt) Then
                    If GraphicsMathLib.ComponentMath.IsOnArc(pt, sb) Then
                        Dim dist As Double = Math.Round(GraphicsMathLib.ComponentMath.CalcDistance(pt, pt2))
                        If dist > distOne Then
                            distOne = dist
                            begIndex = m
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the rounded distance from xyz1 to the nearest point where the segment xyz1–xyz2
    ''' meets any girder solid. It returns Double.MaxValue when no solid is hit or the collection is
    ''' empty. The For Each casts every item to GirderInfoClass, so an item of another type throws.
    ''' </summary>
    Private Function GetLineToGirderSect(ByVal xyz1 As Autodesk.Revit.DB.XYZ, ByVal xyz2 As Autodesk.Revit.DB.XYZ, ByVal iGirderCol As Collection) As Double
        Dim ln As Curve = Autodesk.Revit.DB.Line.CreateBound(xyz1, xyz2)
        Dim dist As Double = Double.MaxValue
        For Each iGirder As GirderInfoClass In iGirderCol
            ' For each girder only its closest crossing is used; the loop keeps the minimum over
            ' all girders.
            Dim pf As Autodesk.Revit.DB.XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(ln, iGirder.solid)
            If Func.ThreeDCalcClass.IsXYZDblNothing(pf) Then
                Continue For
            End If
            Dim tDist As Double = Math.Round(Func.ThreeDCalcClass.CalcDistance(xyz1, pf))
            If tDist < dist Then
                dist = tDist
            End If
        Next
        Return dist
    End Function
    ''' <summary>
    ''' Finds the first child of topObj (which must be a UnionBlock) that matches for pt, and
    ''' returns it through col as three items: its 1-based index, the child in the moved position,
    ''' and the child moved back to the original position. col is replaced with a new empty
    ''' Collection first, so it stays empty when nothing matches.
    ''' </summary>
    Private Sub JudgePsOnPath(ByVal pt As CadLib.PointDouble, ByVal topObj As CadLib.GraphicsBlock, ByRef col As Collection)
        ' Before testing, the whole block is translated so that the origin point of its bounding
        ' rectangle lands on this fixed point; pt itself is not translated.
        Dim specifyP As CadLib.PointDouble = New CadLib.PointDouble(5000000, 5000000)
        Dim bp As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(topObj.DblMbr)
        Dim moveDist As Double = GraphicsMathLib.ComponentMath.CalcDistance(bp, specifyP)
        Dim moveAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(specifyP, bp)
        Dim moveTop As CadLib.GraphicsBlock = Nothing
        GraphicsMathLib.LayerObjectClass.GetMoveObj(topObj, moveDist, moveAng, moveTop)
        col = New Collection
        For m = 1 To DirectCast(moveTop, CadLib.UnionBlock).Data.Count
            Dim sb As CadLib.GraphicsBlock = DirectCast(moveTop, CadLib.UnionBlock).Data(m)
            If TypeOf sb Is CadLib.PolyLineBlock Then
                Dim spt As CadLib.PointDouble = New CadLib.PointDouble
                Dim ept As CadLib.PointDouble = New CadLib.PointDouble
                sb.GetBegEndPoint(spt, ept)
                If Not GraphicsMathLib.ComponentMath.IsBreakLine(spt, ept, pt) Then
                    Continue For
                End If
            ElseIf TypeOf sb Is CadLib.ArcBlock Then
                ' Arc children never match. Children that are neither polylines nor arcs skip the
                ' IsBreakLine test and are taken as the match.
                Continue For
            End If
            Dim oriObj As CadLib.GraphicsBlock = Nothing
            ' Moving by the negated distance along the same angle undoes the translation for the
            ' third returned item.
            GraphicsMathLib.LayerObjectClass.GetMoveObj(sb, -moveDist, moveAng, oriObj)
            col.Add(m)
            col.Add(sb)
            col.Add(oriObj)
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' For each edge entry in fbjDic, this lays lzZs parallel bars across the landing and adjusts
    ''' each bar's ends against the previous and next edges. It then builds the 3D polyline with
    ''' optional end drops and calls CalcNewRebar once per bar. isCancleHx and isCancleZx filter
    ''' edges by their original angle.
    ''' </summary>
    Private Sub Set_StairLand_Fbj(ByVal fbjDic As Dictionary(Of Integer, NegTendonsClass), ByVal stairLand As StairLandClass, isCancleHx As Boolean, isCancleZx As Boolean)
        ' Settings are read by numeric id and used as follows: mg1 gives the extension at an end
        ' trimmed by a neighbour's bar, and mgsp1 the offset from the edge. mg2 is the drop
        ' formula at ends with no neighbour, and rebarRelay selects the bend formula at
        ' girder-trimmed ends. An empty mg3 is what enables the neighbour-bar checks.
        Dim mg1 As String = ReplaceChToEn(GetCalcSetValueByName(2710))
        Dim mg3 As String = GetCalcSetValueByName(2720)
        Dim mgsp1 As String = ReplaceChToEn(GetCalcSetValueByName(2730))
        Dim mgsp2 As String = "0"
        Dim mg2 As String = GetCalcSetValueByName(2740)
        Dim rebarRelay As String = ReplaceChToEn(GetCalcSetValueByName(2750))
        ' Bar elevation in Revit feet: the landing's maxZ lowered by Me.ptbbhc + Me.tbHou, which
        ' are in millimetres (304.8 mm per foot). Every plan point below is divided by 304.8 in
        ' the same way.
        Dim zxz As Double = stairLand.maxZ - (Me.ptbbhc + Me.tbHou) / 304.8
        ' landColl and zxz are handed to CalcTrueFbj for every bar.
        Dim landColl As Collection = Me.GetLandIntersect(stairLand)
        ' tempCount is the edge count of the top outline and makes the neighbour keys wrap: edge
        ' 1's previous edge is tempCount, and edge tempCount's next edge is 1.
        Dim tempCount As Integer = DirectCast(stairLand.topObj, CadLib.UnionBlock).Data.Count
        Dim jAng As Double = -CDbl(Me.angCol(stairLand.stairLand.Id.ToString))
        Dim tpt As CadLib.PointDouble = stairLand.cpt
        Dim topRebarLenValue As Double = 0
        For Each kv In fbjDic
            Dim fbjClass As NegTendonsClass = kv.Value
            ' With isCancleHx, an edge is skipped when oriLineAngle Mod 180 is below 1, for
            ' example 0 or 180.5. With isCancleZx, it is skipped when oriLineAngle Mod 90 is below
            ' 1, which also catches 90 and 270. 179.5 passes both filters, because only values
            ' just above a multiple are caught.
            If isCancleHx AndAlso fbjClass.oriLineAngle Mod 180 < 1 Then
                Continue For
            End If
            If isCancleZx AndAlso fbjClass.oriLineAngle Mod 90 < 1 Then
                Continue For
            End If
            ' Only edges folded at about 90 degrees (within 0.1) produce bars; other entries are
            ' ignored.
            If Math.Abs(fbjClass.foldAng - 90) < 0.1 Then
                '负筋
                If fbjClass.fbjValue.Length > 0 Then
                    ' A bar description that AnalyRebarInfo cannot parse skips the whole edge.
                    Dim curRebarInfo As ReinInfoAnalyClass = Me.AnalyRebarInfo(fbjClass.fbjValue)
                    If curRebarInfo Is Nothing Then
                        Continue For
                    End If
                    Dim isAddHook As Boolean = Me.CheckIsAddHook(Me.isHook, curRebarInfo.lb)
                    Dim hookDir As Autodesk.Revit.DB.Structure.RebarHookOrientation = Autodesk.Revit.DB.Structure.RebarHookOrientation.Left
                    ' Binds the formula variables Zrc to Me.ptbbhc, RebarSizeD to the spacing JM,
                    ' Wallh to the landing height and Zj to curRebarInfo.zj. The same mapData
                    ' serves every evaluation for this edge except the girder cases, which add
                    ' GGDSD.
                    Dim mapData As New JssMapData(New String() {ClassName.Zrc.ToString, ClassName.RebarSizeD.ToString, ClassName.Wallh.ToString, ClassName.Zj.ToString}, New Object() {Me.ptbbhc, curRebarInfo.JM, stairLand.Height, curRebarInfo.zj}, False)
                    ' lzMgdja is the rounded length added at an end trimmed against a neighbour's
                    ' bar, and lzMgdjaGs is its formula text for the length expression.
                    Dim mgdja As JssResult = Me.GetCalcMGValue(mg1, curRebarInfo.zj, curRebarInfo.lb, mapData)
                    Dim lzMgdjaGs As String = mgdja.Express
                    Dim lzMgdja As Double = Math.Round(mgdja.Value)
                    Dim foldGs As String = Me.ZJx
                    Dim foldTag As String = ""
                    ' rebarRelay picks one of three preset bend formulas together with its tag
                    ' formula; any other value is used directly as the formula, with no tag.
                    ' foldGs and foldTag matter only at girder-trimmed ends.
                    If rebarRelay = Me.MaxHx Then
                        foldGs = Me.MaxHxValue
                        foldTag = Me.MaxHxTag
                    ElseIf rebarRelay = Me.MinHx Then
                        foldGs = Me.MinHxValue
                        foldTag = Me.MinHxTag
                    ElseIf rebarRelay = Me.JmPDSpacing Then
                        foldGs = Me.JmPDSpacingValue
                        foldTag = Me.JmPDSpacingTag
                    Else
                        foldGs = rebarRelay
                        foldTag = ""
                    End If
                    '平台板伸入长度
                    Dim lzGd3A As Double = 0
                    ' lzGd3A is the offset of the first bar from the reference line, and it is
                    ' also taken off the edge length before the bars are counted.
                    Me.CalcFormulaValue(mgsp1, mapData, lzGd3A)
                    If mgsp2.Contains(Me.ZdyFormulaKey) Then
                        mgsp2 = mgsp1
                    End If
                    Dim lzGd3sp1A As Double = 0
                    Dim lzGd3sp1gs As String = ""
                    ' lzGd3sp1A is the setback applied later to bar ends that receive no neighbour
                    ' adjustment.
                    Me.CalcFormulaValue(mgsp2, mapData, lzGd3sp1A, lzGd3sp1gs)
                    Dim edgeLen As Double = Math.Round(ComponentMath.CalcDistance(fbjClass.ps(0), fbjClass.ps(1)))
                    ' Example: edgeLen 3000, lzGd3A 50 and spacing JM 200 give 2950 / 200 = 14.75.
                    ' If KZsGs turns that into 15 bars, lzJj below becomes 2950 / 14 ≈ 210.7, so
                    ' the first and last bars end up 2950 apart.
                    Dim lzZs As Integer = Me.SetNumericalValueByPrecision(Me.KZsGs, (edgeLen - lzGd3A) / curRebarInfo.JM)
                    '根据遍数重新计算间距值
                    Dim lzJj As Double = If(lzZs > 1, (edgeLen - lzGd3A) / (lzZs - 1), 0)
                    ' The reference line is the top-outline child at fbjClass.index, which must be
                    ' a PolyLineBlock or the DirectCast throws. Its first two points define the
                    ' line that is offset into bar positions.
                    Dim cflGirder As GraphicsBlock = DirectCast(stairLand.topObj, CadLib.UnionBlock).Data(fbjClass.index)
                    Dim pts As CadLib.PointDouble() = (DirectCast(cflGirder, PolyLineBlock)).ps
                    Dim ofPts() As CadLib.PointDouble = pts
                    ' ptBt is the foot of the perpendicular from fbjClass.ps(0) onto that line, so
                    ' dist is how far the edge start lies off the reference line.
                    Dim ptBt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(fbjClass.ps(0), pts(0), pts(1))
                    Dim dist As Double = ComponentMath.CalcDistance(ptBt, fbjClass.ps(0))
                    ' If the line is more than 1 unit away, it is moved along tAng (ps(0) towards
                    ' ptBt). The distance is dist plus lzGd3A when tAng matches mAng within 1
                    ' degree, and dist minus lzGd3A when it is opposite; at any other angle
                    ' nothing moves. If the line is within 1 unit, it is moved lzGd3A along mAng.
                    If dist > 1 Then
                        Dim tAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(fbjClass.ps(0), ptBt)
                        If Math.Abs(tAng - fbjClass.mAng) < 1 Then
                            GetMoveLinePt(ofPts(0), ofPts(1), tAng, dist + lzGd3A)
                        ElseIf Math.Abs(Math.Abs(tAng - fbjClass.mAng) - 180) < 1 Then
                            GetMoveLinePt(ofPts(0), ofPts(1), tAng, dist - lzGd3A)
                        End If
                    Else
                        GetMoveLinePt(ofPts(0), ofPts(1), fbjClass.mAng, lzGd3A)
                    End If
                    '按照每一遍布置负筋
                    For i = 0 To lzZs - 1
                        ' Each pass after the first moves the same ofPts by lzJj along mAng, so
                        ' positions accumulate and the bars must be produced in order from i = 0.
                        If i > 0 Then
                            GetMoveLinePt(ofPts(0), ofPts(1), fbjClass.mAng, lzJj)
                        End If
                        ' CalcTrueFbj returns the two points used as this bar's start (bpt) and
                        ' end (ept).
                        Dim fbjPts() As CadLib.PointDouble = Me.CalcTrueFbj(ofPts, landColl, stairLand, zxz)
                        Dim bpt As CadLib.PointDouble = fbjPts(0)
                        Dim ept As CadLib.PointDouble = fbjPts(1)
                        Dim mg3Str As String = ""
                        Dim bdyyjStr As String = ""
                        Dim endyyjStr As String = ""
                        Dim bdyyjExpress As String = ""
                        Dim endyyjExpress As String = ""
                        Dim chd As Boolean = False
                        ' An empty mg3 (chd) turns on trimming against the neighbours' own bars;
                        ' otherwise only girders recorded in landGirderDic are considered.
                        If mg3.Equals("") Then
                            chd = True
                        End If
                        ' The keys record which end was adjusted: key 1 is acted on at the start
                        ' (bpt) and key 2 at the end (ept). A value of 0 marks a neighbour bar,
                        ' and a non-zero value comes from a girder and feeds GGDSD.
                        Dim deductLenDic As New Dictionary(Of Integer, Double)
                        Dim preKey As Integer = -1
                        ' Previous edge, wrapping from edge 1 to the last edge.
                        If kv.Key = 1 Then
                            preKey = tempCount
                        Else
                            preKey = kv.Key - 1
                        End If
                        Dim bpts As CadLib.PointDouble() = Nothing
                        Dim fgflfCurCount As Integer = 0
                        ' DeductLenOfEdge works on the array it is given, and that array is later
                        ' read as the trimmed bar. A result of -1 drops only this bar, since
                        ' Continue For targets the innermost bar loop. 0 leaves this side without
                        ' a trimmed array, and any other value is recorded as the adjusted end.
                        If chd AndAlso fbjDic.ContainsKey(preKey) Then
                            Dim calcPreBcfj As NegTendonsClass = fbjDic(preKey)
                            Dim bbpts() As CadLib.PointDouble = {bpt, ept}
                            fgflfCurCount = Me.DeductLenOfEdge(bbpts, calcPreBcfj.ps(0), calcPreBcfj.farPt, calcPreBcfj.lineAngle)
                            If fgflfCurCount = -1 Then
                                Continue For
                            End If
                            If fgflfCurCount <> 0 Then
                                bpts = bbpts
                                deductLenDic.Add(fgflfCurCount, 0)
                            End If
                        ElseIf stairLand.landGirderDic.ContainsKey(preKey) Then
                            '如果上一边没有压顶梁,则判断是否有梁
                            Dim curPts As CadLib.PointDouble() = {bpt, ept}
                            Dim val As Double = 0
                            Dim indexJ As Integer = Me.DeductLenOfEdge(curPts, DirectCast(stairLand.oriObj, CadLib.UnionBlock).Data(preKey), stairLand.landGirderDic(preKey), zxz, val)
                            If indexJ = -1 Then
                                Continue For
                            End If
                            If indexJ <> 0 Then
                                bpts = curPts
                                deductLenDic.Add(indexJ, val)
                            End If
                        Else
                            ' When the previous edge has neither a bar nor a girder, the bar keeps
                            ' its points and mg2 becomes endyyjStr, which drives the drop at the
                            ' start point.
                            endyyjStr = mg2
                            bpts = {bpt, ept}
                        End If
                        preKey = -1
                        ' Next edge, wrapping from the last edge back to 1. It is handled the same
                        ' way, with mg2 going to bdyyjStr for the drop at the end point.
                        If kv.Key = tempCount Then
                            preKey = 1
                        Else
                            preKey = kv.Key + 1
                        End If
                        Dim bpts1 As CadLib.PointDouble() = Nothing
                        If chd AndAlso fbjDic.ContainsKey(preKey) Then
                            Dim calcAftBcfj As NegTendonsClass = fbjDic(preKey)
                            Dim epts() As CadLib.PointDouble = {bpt, ept}
                            fgflfCurCount = Me.DeductLenOfEdge(epts, calcAftBcfj.ps(0), calcAftBcfj.farPt, calcAftBcfj.lineAngle)
                            If fgflfCurCount = -1 Then
                                Continue For
                            End If
                            If fgflfCurCount <> 0 Then
                                bpts1 = epts
                                deductLenDic.Add(fgflfCurCount, 0)
                            End If
                        ElseIf stairLand.landGirderDic.ContainsKey(preKey) Then
                            Dim bpts11() As CadLib.PointDouble = {bpt, ept}
                            Dim val1 As Double = 0
                            Dim indexK As Integer = Me.DeductLenOfEdge(bpts11, DirectCast(stairLand.oriObj, CadLib.UnionBlock).Data(preKey), stairLand.landGirderDic(preKey), zxz, val1)
                            If indexK = -1 Then
                                Continue For
                            End If
                            If indexK <> 0 Then
                                bpts1 = bpts11
                                deductLenDic.Add(indexK, val1)
                            End If
                        Else
                            bdyyjStr = mg2
                            bpts1 = {bpt, ept}
                        End If
                        ' When both sides produced a trimmed array, the bar becomes their
                        ' overlapping part, reordered so that bpt stays the end nearer the
                        ' untrimmed start; no overlap drops the bar. If neither side produced an
                        ' array, the bar is dropped as well.
                        If bpts IsNot Nothing AndAlso bpts1 IsNot Nothing Then
                            Dim lo1 As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(bpts(0), bpts(1))
                            Dim lo2 As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(bpts1(0), bpts1(1))
                            Dim blo As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(lo1, lo2)
                            If blo Is Nothing Then
                                Continue For
                            End If
                            Dim po1 As CadLib.PointDouble = New CadLib.PointDouble
                            Dim po2 As CadLib.PointDouble = New CadLib.PointDouble
                            blo.GetBegEndPoint(po1, po2)
                            Dim tdis1 As Double = ComponentMath.CalcDistance(bpt, po1)
                            Dim tdis2 As Double = ComponentMath.CalcDistance(bpt, po2)
                            If tdis1 < tdis2 Then
                                bpt = po1
                                ept = po2
                            Else
                                bpt = po2
                                ept = po1
                            End If
                        Else
                            If bpts IsNot Nothing Then
                                bpt = bpts(0)
                                ept = bpts(1)
                            ElseIf bpts1 IsNot Nothing Then
                                bpt = bpts1(0)
                                ept = bpts1(1)
                            Else
                                Continue For
                            End If
                        End If
                        ' Ends with no recorded adjustment are moved by lzGd3sp1A along lineAngle:
                        ' the start by +lzGd3sp1A and the end by −lzGd3sp1A.
                        If Not deductLenDic.ContainsKey(1) Then
                            bpt = ComponentMath.GetExtendPt(bpt, fbjClass.lineAngle, lzGd3sp1A)
                        End If
                        If Not deductLenDic.ContainsKey(2) Then
                            ept = ComponentMath.GetExtendPt(ept, fbjClass.lineAngle, -lzGd3sp1A)
                        End If
                        ' bdyyjExpress builds the length formula, with the straight part in the
                        ' middle and extensions and drops joined on either side with a full-width
                        ' plus; endyyjExpress builds a matching marker string.
                        endyyjExpress = "－"
                        bdyyjExpress = Math.Round(ComponentMath.CalcDistance(bpt, ept)).ToString()
                        For Each deductLen In deductLenDic
                            ' At a neighbour-bar start, bpt is extended backward by lzMgdja. At a
                            ' girder start, the bend formula is evaluated with GGDSD set to the
                            ' girder value, and its tag becomes the start drop formula. A negative
                            ' result is bracketed in the text but still applied with its sign: −30
                            ' moves bpt 30 forward.
                            If deductLen.Key = 1 Then
                                If deductLen.Value = 0 Then
                                    bpt = ComponentMath.GetExtendPt(bpt, fbjClass.lineAngle, -lzMgdja)
                                    endyyjExpress = "＋" & endyyjExpress
                                    bdyyjExpress = lzMgdjaGs & "＋" & bdyyjExpress
                                Else
                                    Dim mapData1 As New JssMapData(New String() {ClassName.Zrc.ToString, ClassName.RebarSizeD.ToString, ClassName.Wallh.ToString, ClassName.Zj.ToString, "GGDSD"}, New Object() {Me.ptbbhc, curRebarInfo.JM, stairLand.Height, curRebarInfo.zj, deductLen.Value}, False)
                                    Dim tmgdja As String = JssExpress.GetCal(Me.ChangeMgdjMultipleD(foldGs, curRebarInfo.zj, curRebarInfo.lb, Nothing, Nothing, ""), mapData1)
                                    Dim tlzMgdjaGs As String = JssExpress.GetCal(Me.ChangeMgdjMultipleD(foldTag, curRebarInfo.zj, curRebarInfo.lb, Nothing, Nothing, ""), mapData1)
                                    endyyjStr = CStr(Me.GetCostomJssValue(tlzMgdjaGs, curRebarInfo.lb, curRebarInfo.zj, mapData1).Value)
                                    Dim tmgdja1 As JssResult = Me.GetCalcMGValue(tmgdja, curRebarInfo.zj, curRebarInfo.lb, mapData1)
                                    Dim lzMgdjaGs1 As String = tmgdja1.Express
                                    Dim lzMgdja1 As Double = Math.Round(tmgdja1.Value)
                                    If lzMgdja1 < 0 Then
                                        lzMgdjaGs1 = "（" & lzMgdjaGs1 & "）"
                                    End If
                                    bpt = ComponentMath.GetExtendPt(bpt, fbjClass.lineAngle, -lzMgdja1)
                                    endyyjExpress = "＋" & endyyjExpress
                                    bdyyjExpress = lzMgdjaGs1 & "＋" & bdyyjExpress
                                End If
                            ElseIf deductLen.Key = 2 Then
                                ' Mirror of the start case: ept is extended forward along
                                ' lineAngle, and the girder tag sets the end drop formula
                                ' bdyyjStr.
                                If deductLen.Value = 0 Then
                                    ept = ComponentMath.GetExtendPt(ept, fbjClass.lineAngle, lzMgdja)
                                    endyyjExpress = endyyjExpress & "＋"
                                    bdyyjExpress = bdyyjExpress & "＋" & lzMgdjaGs
                                Else
                                    Dim mapData2 As New JssMapData(New String() {ClassName.Zrc.ToString, ClassName.RebarSizeD.ToString, ClassName.Wallh.ToString, ClassName.Zj.ToString, "GGDSD"}, New Object() {Me.ptbbhc, curRebarInfo.JM, stairLand.Height, curRebarInfo.zj, deductLen.Value}, False)
                                    Dim tmgdja As String = JssExpress.GetCal(Me.ChangeMgdjMultipleD(foldGs, curRebarInfo.zj, curRebarInfo.lb, Nothing, Nothing, ""), mapData2)
                                    Dim tlzMgdjaGs As String = JssExpress.GetCal(Me.ChangeMgdjMultipleD(foldTag, curRebarInfo.zj, curRebarInfo.lb, Nothing, Nothing, ""), mapData2)
                                    bdyyjStr = CStr(Me.GetCostomJssValue(tlzMgdjaGs, curRebarInfo.lb, curRebarInfo.zj, mapData2).Value)
                                    Dim tmgdja1 As JssResult = Me.GetCalcMGValue(tmgdja, curRebarInfo.zj, curRebarInfo.lb, mapData2)
                                    Dim lzMgdjaGs1 As String = tmgdja1.Express
                                    Dim lzMgdja1 As Double = Math.Round(tmgdja1.Value)
                                    If lzMgdja1 < 0 Then
                                        lzMgdjaGs1 = "（" & lzMgdjaGs1 & "）"
                                    End If
                                    ept = ComponentMath.GetExtendPt(ept, fbjClass.lineAngle, lzMgdja1)
                                    endyyjExpress = endyyjExpress & "＋"
                                    bdyyjExpress = bdyyjExpress & "＋" & lzMgdjaGs1
                                End If
                            End If
                        Next
                        ' Plan coordinates in millimetres are converted to feet for Revit, and the
                        ' straight run lies at zxz.
                        Dim sp1 As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(bpt.X / 304.8, bpt.Y / 304.8, zxz)
                        Dim ep1 As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(ept.X / 304.8, ept.Y / 304.8, zxz)
                        Dim linePts As New List(Of Autodesk.Revit.DB.XYZ)
                        ' A drop is added only when its formula evaluates above 0. It becomes a
                        ' point directly below bpt by that many millimetres and is placed before
                        ' sp1, so the path runs drop, straight run, drop.
                        If endyyjStr <> "" Then
                            Dim begHookRes As JssResult = Me.GetCostomJssValue(endyyjStr, curRebarInfo.lb, curRebarInfo.zj, mapData)
                            If begHookRes.Value > 0 Then
                                Dim begHookPt As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(bpt.X / 304.8, bpt.Y / 304.8, zxz - begHookRes.Value / 304.8)
                                linePts.Add(begHookPt)
                                endyyjExpress = "" & endyyjExpress
                                bdyyjExpress = begHookRes.Express & "＋" & bdyyjExpress
                            End If
                        End If
                        linePts.Add(sp1)
                        linePts.Add(ep1)
                        ' The end drop is appended after ep1, directly below ept.
                        If bdyyjStr <> "" Then
                            Dim endHookRes As JssResult = Me.GetCostomJssValue(bdyyjStr, curRebarInfo.lb, curRebarInfo.zj, mapData)
                            If endHookRes.Value > 0 Then
                                Dim endHookPt As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(ept.X / 304.8, ept.Y / 304.8, zxz - endHookRes.Value / 304.8)
                                linePts.Add(endHookPt)
                                endyyjExpress &= ""
                                bdyyjExpress = bdyyjExpress & "＋" & endHookRes.Express
                            End If
                        End If
                        ' The same label is passed for both alignment arguments. Each call
                        ' receives lzJj as the spacing and a name formed from name plus the edge's
                        ' name.
                        Dim secondAlign As String = "二层筋"
                        Dim tempName As String = name & fbjClass.name
                        Me.CalcNewRebar(fbjClass.fbjValue, tempName, Me.ZJx, curRebarInfo.zj, curRebarInfo.lb, Me.ClassName, Me.ClassName, curRebarInfo.djType, linePts, bdyyjExpress, endyyjExpress, curRebarInfo.barType, 1, "", lzJj, Nothing, isAddHook, secondAlign, secondAlign, Autodesk.Revit.DB.Structure.RebarStyle.Standard, hookDir, hookDir, False, Nothing, True)
                    Next
                End If
            End If
        Next
    End Sub
End Class
