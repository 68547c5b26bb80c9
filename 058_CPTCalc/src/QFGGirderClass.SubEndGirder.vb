' Computes how much length the beams attached at a girder's two ends add, and adds it to a running
' total passed by reference. SubEndGirder first collects the area graphics of poles and girders
' whose height range crosses the class's upHeight/downHeight band. It then chooses at most one
' attached beam per end, using height comparisons and whether the beam runs parallel to CurGraphy.
' subGirderLen measures the chosen beam against CurGraphy and subtracts the parts covered by the
' crossing areas. Each chosen beam's id goes into col3DCheckId, and the whole pass relies on
' m_doc, m_app, CurGraphy and the height band already being set.
Imports System.Data.SqlClient
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports ComponentLib
Imports RevitLib
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 处理梁两端伸出的梁的情况
    ''' </summary>
    ''' <param name="curGirder"></param>
    ''' <param name="colEndGirder0"></param>
    ''' <param name="colEndGirder1"></param>
    ''' <param name="colGirder"></param>
    ''' <param name="relater"></param>
    ''' <param name="bigger"></param>
    ''' <remarks></remarks>
    Private Sub SubEndGirder(ByVal curGirder As Element,
                             ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection,
                             ByVal colPole As Collection, ByVal colGirder As Collection,
                             ByRef relater As Double, ByRef bigger As Double,
                             ByRef col3DCheckId As Collection)

        ' Nothing is computed unless at least one end has an attached beam; when both are empty,
        ' bigger stays as it was and no areas are built.
        If (Not colEndGirder0 Is Nothing AndAlso colEndGirder0.Count <> 0) OrElse (Not colEndGirder1 Is Nothing AndAlso colEndGirder1.Count <> 0) Then

            ' Holds the area graphics that overlap the current height band; subGirderLen subtracts
            ' any part of a measured segment that lies inside one of them.
            Dim colCrossArea As New Microsoft.VisualBasic.Collection
            If (Not colPole Is Nothing AndAlso colPole.Count <> 0) Then
                For Each elemPole As Element In colPole

                    Dim intLowPoint As Integer = 0
                    Dim intTopPoint As Integer = 0
                    ' The value returned as intTopPoint is stored in downPoint and intLowPoint in
                    ' TopPoint, and IsCross receives them in that order against upHeight and
                    ' downHeight.
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elemPole, intLowPoint, intTopPoint)
                    Dim downPoint As Integer = CInt(intTopPoint)
                    Dim TopPoint As Integer = CInt(intLowPoint)
                    If BaseGraphy.IsCross(upHeight, downHeight, TopPoint, downPoint) Then

                        Dim graphyPole As CadLib.GraphicsBlock = Nothing
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elemPole, graphyPole)
                        ' A pole whose area graphic cannot be built is left out, so it removes no
                        ' length later.
                        If Not graphyPole Is Nothing Then
                            colCrossArea.Add(graphyPole)
                        End If
                    End If
                Next
            End If
            If Not colGirder Is Nothing AndAlso colGirder.Count <> 0 Then
                For Each elGirder As Element In colGirder

                    Dim intLowPoint As Integer = 0
                    Dim intTopPoint As Integer = 0
                    ' Girders take their absolute heights from a different routine than poles, but
                    ' the same crossing test decides whether their area is kept.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elGirder, intLowPoint, intTopPoint)
                    Dim downPoint As Integer = CInt(intTopPoint)
                    Dim TopPoint As Integer = CInt(intLowPoint)
                    If BaseGraphy.IsCross(upHeight, downHeight, TopPoint, downPoint) Then
                        ' The girder's area object comes from the same builder that subGirderLen
                        ' uses for the measured beam.
                        Dim graphyGirder As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elGirder)
                        If Not graphyGirder Is Nothing Then
                            colCrossArea.Add(graphyGirder)
                        End If
                    End If
                Next
            End If
            Dim tempUID As Integer = 0
            Dim tempDID As Integer = 0

            ' Heights of the current girder; downPoint2 (its UID value) is the reference every end
            ' beam is compared against below.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, tempUID, tempDID, m_app)
            Dim upPoint As Integer = CInt(tempDID)
            Dim downPoint2 As Integer = CInt(tempUID)
            Dim len As Double = 0
            ' End 0 and end 1 go through identical logic, and each adds at most one beam's length
            ' to len.
            If Not colEndGirder0 Is Nothing AndAlso colEndGirder0.Count > 0 Then

                ' With a single attached beam, it counts only if it is not parallel to CurGraphy
                ' and its DID value is strictly above the current girder's UID value.
                If colEndGirder0.Count = 1 Then ' 只有一个主从关系的情况
                    Dim subBelong As Element = colEndGirder0.Item(1)
                    If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, subBelong), CurGraphy) Then
                        Dim tempUID2 As Integer = 0
                        Dim tempDID2 As Integer = 0
                        ' 计算实际的立杆和梁的长度
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, subBelong, tempUID2, tempDID2, m_app)
                        Dim upPoint2 As Integer = CInt(tempDID2)
                        Dim downPoint3 As Integer = CInt(tempUID2)

                        ' Example: if the current girder's UID is 3000 and the end beam's DID is
                        ' 3200, then 3200 > 3000 and the beam is measured; at 3000 it is skipped.
                        If upPoint2 > downPoint2 Then ' 计算梁的伸出部分的长度
                            Dim subeGirderL As Double = Me.subGirderLen(subBelong, colCrossArea)
                            len += subeGirderL
                            ' The id string is the collection key, and adding a key already
                            ' present would raise an error, so Contains is checked first.
                            If Not col3DCheckId.Contains(subBelong.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(subBelong.Id.IntegerValue, subBelong.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                Else '有多个主从关系
                    ' 如果这多个梁中有UID底边高于梁(curGirder)高的，则计算这个伸出长度
                    Dim ishigher As Boolean = False
                    ' This loop only asks whether any attached beam is higher; it stops at the
                    ' first one that is.
                    For Each subBelong As Element In colEndGirder0

                        Dim tempUID2 As Integer = 0
                        Dim tempDID2 As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, subBelong, tempUID2, tempDID2, m_app)
                        Dim upPoint2 As Integer = CInt(tempDID2)
                        Dim downPoint3 As Integer = CInt(tempUID2)
                        If upPoint2 > downPoint2 Then
                            ishigher = True
                            Exit For
                        End If
                    Next
                    ' Once one beam is higher, every non-parallel beam at this end becomes a
                    ' candidate, whatever its own height.
                    If ishigher = True Then '如果存在一个下边高高于曲梁梁底边的梁
                        Dim colHigherbeam As New Collection
                        For Each subBelong As Element In colEndGirder0
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, subBelong), CurGraphy) Then
                                colHigherbeam.Add(subBelong)
                            End If
                        Next
                        ' If every candidate is parallel to CurGraphy, the end contributes
                        ' nothing.
                        If Not colHigherbeam Is Nothing AndAlso colHigherbeam.Count > 0 Then
                            If colHigherbeam.Count = 1 Then ' 只有一个主从关系的情况
                                Dim subeGirderL As Double = Me.subGirderLen(colHigherbeam.Item(1), colCrossArea)
                                len += subeGirderL
                                If Not col3DCheckId.Contains(colHigherbeam.Item(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colHigherbeam.Item(1).Id.IntegerValue, colHigherbeam.Item(1).Id.IntegerValue.ToString)
                                End If
                            ElseIf Not colHigherbeam Is Nothing AndAlso colHigherbeam.Count > 0 Then
                                ' With several candidates, only the one GetMaxHeightGirder returns
                                ' is measured, so the end still adds a single length.
                                Dim findelem As Element = GetMaxHeightGirder(colHigherbeam)


                                Dim subeGirderL As Double = Me.subGirderLen(findelem, colCrossArea)
                                len += subeGirderL
                                If Not col3DCheckId.Contains(findelem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(findelem.Id.IntegerValue, findelem.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    Else '所有主从构件都低于或者等于标准梁时，查找底边高等于标准梁底边的梁
                        ' No beam is higher, so only beams whose height matches the current
                        ' girder's UID value are considered.
                        Dim colEqualbeam As Collection = GetEqualHeightGirder(downPoint2, colEndGirder0)
                        ' With exactly two matches, both must be non-parallel to CurGraphy; if
                        ' either is parallel, the end adds nothing.
                        If Not colEqualbeam Is Nothing AndAlso colEqualbeam.Count = 2 Then '查询到两个
                            Dim isBothCrossBlock As Boolean = True
                            For Each item As Element In colEqualbeam
                                Dim beamblock As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                                If LayerObjectClass.IsParallelObj(CurGraphy, beamblock) Then
                                    isBothCrossBlock = False
                                    Exit For
                                End If
                            Next
                            If isBothCrossBlock Then
                                ' Only the first of the two matching beams is measured, so this
                                ' end adds one length.
                                len = len + subGirderLen(colEqualbeam.Item(1), colCrossArea)
                                If Not col3DCheckId.Contains(colEqualbeam.Item(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colEqualbeam.Item(1).Id.IntegerValue, colEqualbeam.Item(1).Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf Not colEqualbeam Is Nothing AndAlso colEqualbeam.Count = 3 Then '如果主从构件的位置有三个
                            ' With three matches, the parallel ones are dropped, and at least two
                            ' crossing beams must remain for anything to be added.
                            Dim colCrossbeam As New Collection
                            For Each item As Element In colEqualbeam
                                Dim beamblock As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, beamblock) Then
                                    colCrossbeam.Add(item)
                                End If
                            Next
                            If colCrossbeam.Count >= 2 Then
                                Dim bRet As Boolean = True
                                For Each item As Element In colCrossbeam
                                    ' Every remaining crossing beam must pass IsBigger against the
                                    ' current girder; one failure cancels the whole end.
                                    If Not IsBigger(curGirder, item) Then
                                        bRet = False
                                        Exit For
                                    End If
                                Next
                                If bRet Then
                                    If Not colCrossbeam Is Nothing AndAlso colCrossbeam.Count > 0 Then
                                        ' The highest of the crossing beams is the one measured.
                                        Dim high As Element = GetMaxHeightGirder(colCrossbeam)
                                        If Not high Is Nothing Then
                                            Dim highLen As Double = Me.subGirderLen(high, colCrossArea)
                                            len = len + highLen
                                            If Not col3DCheckId.Contains(high.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(high.Id.IntegerValue, high.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' End 1 repeats the end 0 rules against the same downPoint2 and colCrossArea, adding
            ' to the same len.
            If Not colEndGirder1 Is Nothing AndAlso colEndGirder1.Count > 0 Then

                If colEndGirder1.Count = 1 Then '如果主从构件的个数为1
                    Dim subBelong As Element = colEndGirder1.Item(1)
                    ' A lone beam parallel to CurGraphy is ignored here too.
                    If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, subBelong), CurGraphy) Then
                        Dim tempUID2 As Integer = 0
                        Dim tempDID2 As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, subBelong, tempUID2, tempDID2, m_app)
                        Dim upPoint2 As Integer = CInt(tempDID2)
                        Dim downPoint3 As Integer = CInt(tempUID2)

                        ' The comparison is strictly greater, so a beam whose DID equals the
                        ' girder's UID value is not measured on this path.
                        If upPoint2 > downPoint2 Then

                            Dim subeGirderL As Double = Me.subGirderLen(subBelong, colCrossArea)
                            len += subeGirderL
                            If Not col3DCheckId.Contains(subBelong.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(subBelong.Id.IntegerValue, subBelong.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If

                Else '如果数目大于1时

                    ' 如果这多个梁中有UID底边高于梁(curGirder)高的，则计算这个伸出长度
                    Dim ishigher As Boolean = False
                    ' Stops at the first beam whose DID value is above the current girder's UID
                    ' value.
                    For Each subBelong As Element In colEndGirder1

                        Dim tempUID2 As Integer = 0
                        Dim tempDID2 As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, subBelong, tempUID2, tempDID2, m_app)
                        Dim upPoint2 As Integer = CInt(tempDID2)
                        Dim downPoint3 As Integer = CInt(tempUID2)
                        If upPoint2 > downPoint2 Then
                            ishigher = True
                            Exit For
                        End If
                    Next

                    ' As at end 0, all non-parallel beams at this end become candidates once any
                    ' beam is higher.
                    If ishigher = True Then '如果存在一个下边高高于曲梁梁底边的梁
                        Dim colHigherbeam As New Collection
                        For Each subBelong As Element In colEndGirder1
                            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, subBelong), CurGraphy) Then
                                colHigherbeam.Add(subBelong)
                            End If
                        Next
                        If Not colHigherbeam Is Nothing AndAlso colHigherbeam.Count > 0 Then
                            If colHigherbeam.Count = 1 Then '如果主从关系的梁只有一个
                                Dim subeGirderL As Double = Me.subGirderLen(colHigherbeam.Item(1), colCrossArea)
                                len += subeGirderL
                                If Not col3DCheckId.Contains(colHigherbeam.Item(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colHigherbeam.Item(1).Id.IntegerValue, colHigherbeam.Item(1).Id.IntegerValue.ToString)
                                End If

                            ElseIf Not colHigherbeam Is Nothing AndAlso colHigherbeam.Count > 0 Then
                                ' GetMaxHeightGirder picks the one beam measured when several
                                ' candidates remain.
                                Dim findelem = GetMaxHeightGirder(colHigherbeam)
                                Dim subeGirderL As Double = Me.subGirderLen(findelem, colCrossArea)
                                len += subeGirderL
                                If Not col3DCheckId.Contains(findelem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(findelem.Id.IntegerValue, findelem.Id.IntegerValue.ToString)
                                End If

                            End If
                        End If
                    Else  '所有从构件都低于或者等于标准梁时，查找底边高等于标准梁底边的梁
                        ' The equal-height search runs only when no beam at this end is higher,
                        ' and any match count other than two or three adds nothing.
                        Dim colEqualbeam As Collection = GetEqualHeightGirder(downPoint2, colEndGirder1)
                        If Not colEqualbeam Is Nothing AndAlso colEqualbeam.Count = 2 Then '查询到两个
                            Dim isBothCrossBlock As Boolean = True
                            For Each item As Element In colEqualbeam
                                Dim beamblock As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                                If LayerObjectClass.IsParallelObj(CurGraphy, beamblock) Then
                                    isBothCrossBlock = False
                                    Exit For
                                End If
                            Next
                            If isBothCrossBlock Then
                                ' Like end 0, only the first of two matching crossing beams adds
                                ' length.
                                len = len + subGirderLen(colEqualbeam.Item(1), colCrossArea)
                                If Not col3DCheckId.Contains(colEqualbeam.Item(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colEqualbeam.Item(1).Id.IntegerValue, colEqualbeam.Item(1).Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf Not colEqualbeam Is Nothing AndAlso colEqualbeam.Count = 3 Then '如果主从构件的位置有三个
                            ' Collects the matching beams that cross CurGraphy; the parallel ones
                            ' are dropped.
                            Dim colCrossbeam As New Collection
                            For Each item As Element In colEqualbeam
                                Dim beamblock As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, beamblock) Then
                                    colCrossbeam.Add(item)
                                End If
                            Next
                            If colCrossbeam.Count >= 2 Then
                                Dim bRet As Boolean = True
                                For Each item As Element In colCrossbeam
                                    ' Requires IsBigger to hold for every crossing beam before the
                                    ' highest one is measured.
                                    If Not IsBigger(curGirder, item) Then
                                        bRet = False
                                        Exit For
                                    End If
                                Next
                                If bRet Then
                                    If Not colCrossbeam Is Nothing AndAlso colCrossbeam.Count > 0 Then
                                        Dim high As Element = GetMaxHeightGirder(colCrossbeam)
                                        If Not high Is Nothing Then
                                            Dim highLen As Double = Me.subGirderLen(high, colCrossArea)
                                            len = len + highLen
                                            If Not col3DCheckId.Contains(high.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(high.Id.IntegerValue, high.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The combined length from both ends is added to the caller's running total; relater
            ' is not changed here.
            bigger += len
        End If
    End Sub

    ''' <summary>
    ''' 计算曲梁的伸出部分长度
    ''' </summary>
    ''' <param name="tempElem"></param>
    ''' <param name="colCrossArea"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function subGirderLen(ByVal tempElem As Element, ByVal colCrossArea As Collection) As Double
        ' Accumulates the length of the overlay pieces minus the parts that fall inside crossing
        ' areas.
        Dim len As Double = 0

        ' The beam is turned into an area so that CurGraphy can be overlaid on it.
        Dim beambody As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(tempElem)
        Dim arySubBeamBlocks() As CadLib.GraphicsBlock = Nothing
        ' GetOverObj1Graphy fills arySubBeamBlocks with the pieces from overlaying CurGraphy on
        ' the beam area; when it returns Nothing the result is 0.
        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, beambody, arySubBeamBlocks)
        If Not arySubBeamBlocks Is Nothing Then
            For Each sub1BeamBlock As CadLib.GraphicsBlock In arySubBeamBlocks
                ' When colCrossArea is Nothing, each piece's full length is kept with no
                ' deductions.
                If colCrossArea Is Nothing Then
                    len += sub1BeamBlock.CalcLen
                Else
                    len += sub1BeamBlock.CalcLen
                    ' Each crossing area is checked on its own, so a piece running under several
                    ' areas is reduced once for each of them.
                    For Each cb As CadLib.GraphicsBlock In colCrossArea
                        If OverlayClass.IsLineOverAreaGraphy(sub1BeamBlock, cb) Then
                            Dim crossLineBlocks() As CadLib.GraphicsBlock = Nothing
                            ' The overlay of the piece with the crossing area yields the covered
                            ' sub-pieces, whose lengths are removed.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sub1BeamBlock, cb, crossLineBlocks)

                            If Not crossLineBlocks Is Nothing Then
                                For Each lb As CadLib.GraphicsBlock In crossLineBlocks
                                    ' Example: a 1200 piece that runs 300 under a pole area
                                    ' contributes 1200 - 300 = 900.
                                    len -= lb.CalcLen
                                Next
                            End If
                        End If
                    Next
                End If

            Next
        End If
        ' Areas that overlap each other can remove the same stretch twice and push the sum below
        ' zero, so negative results are reported as 0.
        If len <= 0 Then len = 0
        Return len
    End Function
End Class
