' Computes how much of the current wall's cut outline is occupied by the poles that cross it. The
' overlap length is summed and returned, while the pole volume, each pole's area graphic with its
' height range, and the ids checked in 3D come back through ByRef arguments. Both overloads read
' shared class state (curEle, upheight, downHeight, m_doc, m_app, CadObj) and rebuild
' colSubVolPole, so the caller must set the current wall and its height range first. Each pole is
' filtered by height crossing and plan overlap, then sent to a length-only or a volume case
' depending on how it covers the wall's parallel mid-lines.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CPTCalc.CalcNoteClass
Imports CptLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase


#Region "属性"
#End Region


#Region "算法函数"


#Region "计算柱子长"
    ''' <summary>
    ''' Returns the summed overlap length of qualifying poles against cutObj. poleVol is reset and
    ''' then accumulated. PoleObjs and col3DCheckId are appended to, not cleared, so entries from
    ''' earlier calls stay in them. colPoleAreaObj gets one OverObjClass per pole that passed the
    ''' height and plan filters and was not later dropped by the isUltra height trim.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, cutObj As GraphicsBlock, isUltra As Boolean, ByRef PoleObjs() As GraphicsBlock, ByRef poleVol As Double, ByRef colPoleAreaObj As Collection, ByRef col3DCheckId As Collection) As Double


        Dim sumLen As Double = 0
        ' Both accumulators restart on every call, so colSubVolPole only ever lists poles from the
        ' latest call.
        poleVol = 0
        colSubVolPole = New Collection
        ' With no poles the function returns 0 before colPoleAreaObj is replaced, so the caller's
        ' collection keeps whatever it held.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            CalcPoleLen = 0
            Exit Function
        End If
        colPoleAreaObj = New Collection
        ' Lines parallel to the wall sides, running through its middle; a pole that does not lie
        ' over all of them is treated as covering the wall only in part.
        Dim lSubLines() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        ' Plan outline of the current wall, used both for the overlap test and as the second solid
        ' in the volume calculation.
        Dim pObj2 As GraphicsBlock = BaseGraphy.GetWallGraphy(curEle)
        Dim lineWidth As Double
        If TypeOf (curEle) Is Wall Then
            lineWidth = CType(curEle, Wall).Width
        End If
        If colCrossPole IsNot Nothing Then

            For Each pole As Autodesk.Revit.DB.Element In colCrossPole
                Dim poleJudgement As Judgement = New Judgement
                Dim curUpHeight As Integer = 0
                Dim curDownHeight As Integer = 0

                ' Fills the pole's absolute top and bottom heights as integers; these may be
                ' trimmed later for isUltra, and the trimmed values are the ones stored in
                ' colPoleAreaObj.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, curUpHeight, curDownHeight)
                Dim IsEnd As Integer = 0
                ' Poles whose height range does not cross the wall's upheight/downHeight range are
                ' skipped entirely. IsEnd is filled here and later serves as the height compared
                ' with the wall height and passed to GetOverlayVolume.
                If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) Then

                Else
                    Continue For
                End If

                Dim len As Double = 0
                Dim lOverLines() As GraphicsBlock = Nothing
                Dim pObj1 As GraphicsBlock = Nothing
                If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, pObj1) Then
                    If Not pObj1 Is Nothing Then
                        Dim area As Double = pObj1.CalcArea
                        ' Degenerate or plan-disjoint poles are skipped before anything is
                        ' recorded, so they never reach PoleObjs or colPoleAreaObj.
                        If area <= 0 Then Continue For
                        If OverlayClass.IsOverGraphy1(pObj1, pObj2) = False Then Continue For
                        ' Collects the pieces of the cut outline that fall inside the pole area;
                        ' their total length is what this pole contributes to sumLen.
                        Call OverlayClass.GetOverObj1Graphy(CadObj, cutObj, pObj1, lOverLines)
                        If Not lOverLines Is Nothing Then
                            For Each obj As GraphicsBlock In lOverLines
                                len += obj.CalcLen
                            Next
                        End If

                        Dim isRecGzzmyc As Boolean = False
                        ' Poles recognised by IsGZZMYC add neither length nor volume, but they are
                        ' still stored in PoleObjs and colPoleAreaObj further down.
                        If poleJudgement.IsGZZMYC(m_doc, pole, pObj1) = True Then isRecGzzmyc = True
                        Dim isCal3D As Boolean = False
                        If isRecGzzmyc = False Then
                            ' When no mid-lines exist, coverage cannot be judged, so the overlap
                            ' length is always counted and the pole is marked as checked.
                            If lSubLines Is Nothing OrElse lSubLines.Length = 0 Then
                                sumLen += len
                                ' A VB Collection throws on a duplicate key, so the id string is
                                ' checked first; the same guard appears at every Add to
                                ' col3DCheckId.
                                If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                End If

                            Else
                                ' isOverPart becomes True as soon as one mid-line is not over the
                                ' pole area. For example, with two mid-lines and only the first
                                ' inside the pole, the second line sets it.
                                Dim isOverPart As Boolean = False
                                For Each item As GraphicsBlock In lSubLines
                                    Dim isOver As Boolean = OverlayClass.IsLineOverAreaGraphy(item, pObj1)
                                    If isOver = False Then isOverPart = True : Exit For
                                Next
                                If isOverPart Then
                                    ' Only poles of this one area type get the extra distance test
                                    ' below, which can cancel a partial-cover result.
                                    If PoleBase.GetElemAreaType(m_doc, pole) = "滕蕊颖0841" Then
                                        Dim CadObj As GraphicsBlock = Nothing
                                        Graphics2D.GetGraphy(m_doc, m_app, pole, CadObj)
                                        Dim filterArea As Double = 0
                                        If Not CadObj Is Nothing Then
                                            ' The value from GetPoleRadius, computed from the
                                            ' pole's 2D area, is used as the largest allowed
                                            ' distance from the pole location to each mid-line; it
                                            ' stays 0 when no graphic is returned.
                                            filterArea = ElevationLib.MemoryProperDataClass.GetPoleRadius(pole, CadObj.CalcArea)
                                        End If

                                        Dim ptLocation2 As PointDouble = Nothing
                                        Dim lpLocation As LocationPoint = TryCast(pole.Location, LocationPoint)
                                        If Not lpLocation Is Nothing Then
                                            Dim oicPoint As XYZ = lpLocation.Point
                                            If Not oicPoint Is Nothing Then
                                                ' Revit stores coordinates in feet; multiplying by
                                                ' 304.8 gives millimetres.
                                                ptLocation2 = New PointDouble(oicPoint.X * 304.8, oicPoint.Y * 304.8)
                                            End If
                                        End If
                                        If ComponentMath.IsPtDblNothing(ptLocation2) = False Then
                                            Dim isOverPart2 As Boolean = True
                                            For Each bm As GraphicsBlock In lSubLines
                                                Dim pstX As PointDouble = Nothing
                                                Dim ptEndX As PointDouble = Nothing
                                                bm.GetBegEndPoint(pstX, ptEndX)
                                                If ComponentMath.IsPtDblNothing(pstX) = False AndAlso
                                   ComponentMath.IsPtDblNothing(ptEndX) = False Then
                                                    Dim curDist As Double
                                                    curDist = ComponentMath.GetPtToLine(pstX, ptEndX, ptLocation2)
                                                    ' A distance up to 1 beyond the threshold is
                                                    ' tolerated. With a threshold of 250, a distance of
                                                    ' 250.6 passes, while 252 ends the loop and keeps
                                                    ' the partial result.
                                                    If curDist > filterArea Then
                                                        If Math.Abs(curDist - filterArea) < 1 Then Continue For
                                                        isOverPart2 = False : Exit For
                                                    End If
                                                End If
                                            Next
                                            ' If every mid-line lies within the threshold of the
                                            ' pole location, the pole is reclassified as fully
                                            ' covering the wall.
                                            If isOverPart2 = True Then isOverPart = False
                                        End If
                                    End If


                                End If
                                ' Partial cover counts both volume and length. With isUltra, the
                                ' pole bottom is raised by PubModule.CGCondition and the height
                                ' crossing is tested again; a pole no taller than that offset is
                                ' skipped without being recorded.
                                If isOverPart = True Then
                                    If isUltra = True Then
                                        ' For example, a pole spanning 0 to 3000 with an offset of
                                        ' 300 is retested as 300 to 3000, while a pole spanning 0
                                        ' to 200 is skipped.
                                        If curDownHeight + PubModule.CGCondition < curUpHeight Then
                                            curDownHeight += PubModule.CGCondition
                                            If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) = False Then
                                                Continue For
                                            End If
                                        Else
                                            Continue For
                                        End If
                                    End If

                                    ' IsEnd may have been refreshed by the second IsCross call, so
                                    ' the volume uses the trimmed height.
                                    poleVol += GetOverlayVolume(pObj1, pObj2, IsEnd)
                                    sumLen += len
                                    isCal3D = True
                                    If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                    End If
                                Else

                                    ' Full cover: when the crossing height matches the wall height
                                    ' within 1, only the length is added and no volume is added;
                                    ' otherwise only volume is added, after the same isUltra trim
                                    ' as above.
                                    Dim WallHeight As Double = GetWallHeight(m_doc, curEle)
                                    If Math.Abs(IsEnd - WallHeight) < 1 Then
                                        sumLen += len
                                    Else
                                        If isUltra = True Then
                                            If curDownHeight + PubModule.CGCondition < curUpHeight Then
                                                curDownHeight += PubModule.CGCondition
                                                If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) = False Then
                                                    Continue For
                                                End If
                                            Else
                                                Continue For
                                            End If
                                        End If

                                        poleVol += GetOverlayVolume(pObj1, pObj2, IsEnd)
                                        isCal3D = True
                                    End If
                                    If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        End If
                        ' Only poles that added volume are listed here, and they are keyed by
                        ' their id.
                        If isCal3D = True Then
                            colSubVolPole.Add(pole.Id.IntegerValue, pole.Id.IntegerValue) '设置报告中哪些柱子计算了3D,留着报告设置
                        End If
                        ' The array grows by one slot per pole. A length of 2 becomes an upper
                        ' bound of 2, that is a length of 3, and the new slot at index 2 takes
                        ' pObj1.
                        If PoleObjs Is Nothing Then
                            ReDim PoleObjs(0)
                        Else
                            ReDim Preserve PoleObjs(PoleObjs.Length)
                        End If
                        PoleObjs(PoleObjs.Length - 1) = pObj1
                        ' Keeps the pole's area graphic together with its id and its possibly
                        ' trimmed height range for later use by the caller.
                        Dim ovObj As OverObjClass = New OverObjClass
                        ovObj.obj = pObj1
                        ovObj.id = pole.Id.IntegerValue
                        ovObj.upHeight = curUpHeight
                        ovObj.downHeight = curDownHeight
                        colPoleAreaObj.Add(ovObj)
                    End If

                End If
            Next
        End If
        ' Only length counted in the branches above is returned; the volume travels back through
        ' poleVol.
        Return sumLen
    End Function
    ''' <summary>
    ''' Same filtering as the other overload, with three differences: the wall outline is built
    ''' using ply, overlap lines are measured against CurGraphy instead of cutObj, and the
    ''' partial-cover branch adds volume but no length.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, cutObj As GraphicsBlock, ply As Double, isUltra As Boolean, ByRef PoleObjs() As GraphicsBlock, ByRef poleVol As Double, ByRef colPoleAreaObj As Collection, ByRef col3DCheckId As Collection) As Double


        Dim sumLen As Double = 0
        poleVol = 0
        colSubVolPole = New Collection
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            CalcPoleLen = 0
            Exit Function
        End If
        colPoleAreaObj = New Collection
        Dim lSubLines() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        ' Passing ply changes the wall outline used for both the plan-overlap filter and the
        ' volume calculation.
        Dim pObj2 As GraphicsBlock = BaseGraphy.GetWallGraphy(curEle, ply)
        Dim lineWidth As Double
        If TypeOf (curEle) Is Wall Then
            lineWidth = CType(curEle, Wall).Width
        End If
        If colCrossPole IsNot Nothing Then

            For Each pole As Autodesk.Revit.DB.Element In colCrossPole
                Dim poleJudgement As Judgement = New Judgement
                Dim curUpHeight As Integer = 0
                Dim curDownHeight As Integer = 0

                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, curUpHeight, curDownHeight)
                Dim IsEnd As Integer = 0
                If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) Then

                Else
                    Continue For
                End If

                Dim len As Double = 0
                Dim lOverLines() As GraphicsBlock = Nothing
                Dim pObj1 As GraphicsBlock = Nothing
                If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, pObj1) Then
                    If Not pObj1 Is Nothing Then
                        Dim area As Double = pObj1.CalcArea
                        If area <= 0 Then Continue For
                        If OverlayClass.IsOverGraphy1(pObj1, pObj2) = False Then Continue For
                        ' The overlap is taken against the shared CurGraphy, so cutObj is not used
                        ' in this overload.
                        Call OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, pObj1, lOverLines)
                        If Not lOverLines Is Nothing Then
                            For Each obj As GraphicsBlock In lOverLines
                                len += obj.CalcLen
                            Next
                        End If

                        Dim isRecGzzmyc As Boolean = False
                        If poleJudgement.IsGZZMYC(m_doc, pole, pObj1) = True Then isRecGzzmyc = True
                        Dim isCal3D As Boolean = False
                        If isRecGzzmyc = False Then
                            If lSubLines Is Nothing OrElse lSubLines.Length = 0 Then
                                sumLen += len
                                If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                End If

                            Else
                                Dim isOverPart As Boolean = False
                                For Each item As GraphicsBlock In lSubLines
                                    Dim isOver As Boolean = OverlayClass.IsLineOverAreaGraphy(item, pObj1)
                                    If isOver = False Then isOverPart = True : Exit For
                                Next
                                If isOverPart Then
                                    ' Same cover reclassification as in the first overload: for
                                    ' this area type, a pole whose location lies within the
                                    ' threshold of every mid-line counts as full cover.
                                    If PoleBase.GetElemAreaType(m_doc, pole) = "滕蕊颖0841" Then
                                        Dim CadObj As GraphicsBlock = Nothing
                                        Graphics2D.GetGraphy(m_doc, m_app, pole, CadObj)
                                        Dim filterArea As Double = 0
                                        If Not CadObj Is Nothing Then
                                            filterArea = ElevationLib.MemoryProperDataClass.GetPoleRadius(pole, CadObj.CalcArea)
                                        End If

                                        Dim ptLocation2 As PointDouble = Nothing
                                        Dim lpLocation As LocationPoint = TryCast(pole.Location, LocationPoint)
                                        If Not lpLocation Is Nothing Then
                                            Dim oicPoint As XYZ = lpLocation.Point
                                            If Not oicPoint Is Nothing Then
                                                ptLocation2 = New PointDouble(oicPoint.X * 304.8, oicPoint.Y * 304.8)
                                            End If
                                        End If
                                        If ComponentMath.IsPtDblNothing(ptLocation2) = False Then
                                            Dim isOverPart2 As Boolean = True
                                            For Each bm As GraphicsBlock In lSubLines
                                                Dim pstX As PointDouble = Nothing
                                                Dim ptEndX As PointDouble = Nothing
                                                bm.GetBegEndPoint(pstX, ptEndX)
                                                If ComponentMath.IsPtDblNothing(pstX) = False AndAlso
                                   ComponentMath.IsPtDblNothing(ptEndX) = False Then
                                                    Dim curDist As Double
                                                    curDist = ComponentMath.GetPtToLine(pstX, ptEndX, ptLocation2)
                                                    ' The same tolerance of 1 applies: distances
                                                    ' slightly beyond the threshold still count as
                                                    ' within it.
                                                    If curDist > filterArea Then
                                                        If Math.Abs(curDist - filterArea) < 1 Then Continue For
                                                        isOverPart2 = False : Exit For
                                                    End If
                                                End If
                                            Next
                                            If isOverPart2 = True Then isOverPart = False
                                        End If
                                    End If


                                End If
                                ' Partial cover here adds only volume, so a partially covering
                                ' pole never changes the returned length in this overload.
                                If isOverPart = True Then
                                    If isUltra = True Then
                                        ' isUltra trim: if raising the bottom by the offset would
                                        ' not leave the pole lower than its top, the pole is
                                        ' skipped and nothing is recorded for it.
                                        If curDownHeight + PubModule.CGCondition < curUpHeight Then
                                            curDownHeight += PubModule.CGCondition
                                            If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) = False Then
                                                Continue For
                                            End If
                                        Else
                                            Continue For
                                        End If
                                    End If

                                    poleVol += GetOverlayVolume(pObj1, pObj2, IsEnd)
                                    isCal3D = True
                                    If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                    End If
                                Else

                                    ' The full-cover rule matches the first overload: a crossing
                                    ' height within 1 of the wall height adds length only, and any
                                    ' other height adds volume.
                                    Dim WallHeight As Double = GetWallHeight(m_doc, curEle)
                                    If Math.Abs(IsEnd - WallHeight) < 1 Then
                                        sumLen += len
                                    Else
                                        If isUltra = True Then
                                            If curDownHeight + PubModule.CGCondition < curUpHeight Then
                                                curDownHeight += PubModule.CGCondition
                                                If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, IsEnd) = False Then
                                                    Continue For
                                                End If
                                            Else
                                                Continue For
                                            End If
                                        End If

                                        poleVol += GetOverlayVolume(pObj1, pObj2, IsEnd)
                                        isCal3D = True
                                    End If
                                    ' Poles are marked as checked in both full-cover cases,
                                    ' whether they added length or volume.
                                    If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        End If
                        If isCal3D = True Then
                            ' The key is the pole id, so this collection only lists poles that
                            ' added volume during this call.
                            colSubVolPole.Add(pole.Id.IntegerValue, pole.Id.IntegerValue) '设置报告中哪些柱子计算了3D,留着报告设置
                        End If
                        ' The array is extended in place, so the caller's existing entries stay
                        ' ahead of the new pole graphic.
                        If PoleObjs Is Nothing Then
                            ReDim PoleObjs(0)
                        Else
                            ReDim Preserve PoleObjs(PoleObjs.Length)
                        End If
                        PoleObjs(PoleObjs.Length - 1) = pObj1
                        Dim ovObj As OverObjClass = New OverObjClass
                        ovObj.obj = pObj1
                        ovObj.id = pole.Id.IntegerValue
                        ovObj.upHeight = curUpHeight
                        ovObj.downHeight = curDownHeight
                        ' Each pole added here has passed the height, area and plan filters and,
                        ' where isUltra applies, the trimmed height check.
                        colPoleAreaObj.Add(ovObj)
                    End If

                End If
            Next
        End If
        ' Only the full-cover length at the wall height and the length from the no-mid-line case
        ' are returned.
        Return sumLen
    End Function

#End Region


#End Region

End Class
