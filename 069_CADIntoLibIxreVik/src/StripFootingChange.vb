' Pairs parallel outline lines of strip footings in a converted CAD drawing into records. Each
' record holds the two sides, a centre line, a width and the label text. SetInit must be called
' first. ChangeSF then groups label text with annotation lines and searches the shared quad tree
' of RebarChange.UnionGraphyClass in three passes. Each paired line is deleted from that tree, so
' later groups and passes cannot reuse it. The first two passes start from a label's annotation
' line; the third grows existing records outward from their ends.
Imports System.Linq
Imports Autodesk.Revit.DB
Imports CadLib
Imports RebarChange
Imports RebarChange.UnionGraphyClass


Public Class StripFootingChange
    Inherits CADChangeBase
    Private bzTextList As New List(Of TextObjectBlock)
    Private bzLineList As New List(Of GraphicsBlock)
    Private GraphyObjList As New List(Of GraphicsBlock)

    ''' <summary>
    ''' Stores the three lists by reference in place of the empty defaults; ChangeSF reads them.
    ''' </summary>
    Public Sub SetInit(ByVal bzTextList As List(Of TextObjectBlock), ByVal bzLineList As List(Of GraphicsBlock), ByVal GraphyObjList As List(Of GraphicsBlock))
        Me.bzTextList = bzTextList
        Me.bzLineList = bzLineList
        Me.GraphyObjList = GraphyObjList
    End Sub

    Public Sub ChangeSF(ByRef StripFootingDataList As List(Of StripFootingDataClass))
        Dim i As Integer
        ' Grouping needs the annotation text and lines, so Init first gets those. The second Init
        ' call, with only GraphyObjList, comes before any quad-tree lookup below.
        RebarChange.UnionGraphyClass.Init(bzTextList, bzLineList)
        Dim graphyGroupList = GroupConcentrateData()
        RebarChange.UnionGraphyClass.Init(Nothing, GraphyObjList)

        ' The caller's list is replaced with a new one, so any records passed in are discarded.
        StripFootingDataList = New List(Of StripFootingDataClass)
        For i = graphyGroupList.Count - 1 To 0 Step -1
            Dim graphyGroupClass As GraphicsGroupClass = graphyGroupList(i)
            Dim graphyObjs As List(Of GraphicsBlock) = graphyGroupClass.GraphyObjs
            ' TextList(0) is read without a check, so each group needs at least one text.
            Dim textObj As TextObjectBlock = graphyGroupClass.TextList(0)
            ' The label's annotation leads to a starting side; -1 means none was found, and the
            ' group is skipped.
            Dim lineLID = BzLineFindGraphy(graphyObjs, textObj, True, True, True, 0)
            If lineLID = -1 Then
                Continue For
            End If
            Dim lineLObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(lineLID)
            Dim leftPoint As PointDouble
            Dim rightPoint As PointDouble
            lineLObj.GetBegEndPoint(leftPoint, rightPoint)
            ' The side is removed from the tree before searching, so it cannot be picked as its
            ' own partner. It stays removed even if no partner is found.
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(lineLID)
            ' Candidates come from the side's bounding box grown by 2000. They must be parallel to
            ' it within tolerance 2 and overlap it in projection.
            Dim newMbr = CADCommGraphyClass.ExtenMBR(GraphicsMathLib.OverlayClass.GetMbrByAreaObj(lineLObj), 2000)
            Dim graphyList As List(Of Integer) = RebarChange.UnionGraphyClass.graphyQuadTree.GetIdListByMBR(newMbr)
            If graphyList.Count = 0 Then
                Continue For
            End If
            graphyList = graphyList.Distinct.ToList()
            Dim minDistance As Double = Double.MaxValue
            Dim lineRId As Integer = -1
            For Each id As Integer In graphyList
                Dim tempLine As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(id)
                Dim leftPointTemp As PointDouble
                Dim rightPointTemp As PointDouble
                tempLine.GetBegEndPoint(leftPointTemp, rightPointTemp)
                If (Not CADComponentMath.IsParallel(leftPoint, rightPoint, leftPointTemp, rightPointTemp, 2)) OrElse (Not CADComponentMath.LineProjetAndParallHalf(leftPoint, rightPoint, leftPointTemp, rightPointTemp, 2)) Then
                    Continue For
                End If
                Dim distance = CADCommGraphyClass.GraphyToGraphyMinDistance(lineLObj, tempLine)
                ' With <=, a tie goes to the later candidate: if two lines both lie at 300, the
                ' second one in the list wins.
                If distance <= minDistance Then
                    minDistance = distance
                    lineRId = id
                End If
            Next
            If lineRId = -1 Then
                Continue For
            End If
            Dim data As New StripFootingDataClass
            Dim lineRObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(lineRId)
            data.sfLineLObj = lineLObj
            data.sfLineRObj = lineRObj
            data.CenterLineObj = CADCommGraphyClass.GetCenterLine(lineRObj, lineLObj)
            data.NameText = textObj
            ' The width is the smallest distance between the two sides.
            data.Width = minDistance
            StripFootingDataList.Add(data)
            ' Deleting the partner keeps later groups and passes from pairing it again.
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(lineRId)
        Next
        For i = graphyGroupList.Count - 1 To 0 Step -1
            Dim graphyGroupClass As GraphicsGroupClass = graphyGroupList(i)
            Dim graphyObjs As List(Of GraphicsBlock) = graphyGroupClass.GraphyObjs
            Dim textObj As TextObjectBlock = graphyGroupClass.TextList(0)
            ' A second pass over all groups uses different search arguments for the starting side.
            Dim lineLID = BzLineFindGraphy(graphyObjs, textObj, False, True, False, 50)
            If lineLID = -1 Then
                Continue For
            End If
            Dim lineLObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(lineLID)
            Dim leftPoint As PointDouble
            Dim rightPoint As PointDouble
            lineLObj.GetBegEndPoint(leftPoint, rightPoint)
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(lineLID)
            Dim lineRId As Integer = -1
            ' Instead of the nearest-parallel loop above, the partner comes from
            ' FindGraphyParallelByGraphy with range 2000 and tolerance 0.5. The width is measured
            ' afterwards.
            lineRId = FindGraphyParallelByGraphy(lineLObj, 2000, 0.5)
            If lineRId = -1 Then
                Continue For
            End If
            Dim data As New StripFootingDataClass
            Dim lineRObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(lineRId)
            Dim distance = CADCommGraphyClass.GraphyToGraphyMinDistance(lineLObj, lineRObj)
            data.sfLineLObj = lineLObj
            data.sfLineRObj = lineRObj
            data.CenterLineObj = CADCommGraphyClass.GetCenterLine(lineRObj, lineLObj)
            data.NameText = textObj
            data.Width = distance
            StripFootingDataList.Add(data)
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(lineRId)
        Next
        ' Count is read on every iteration, so records appended inside the loop are visited too.
        ' With two records, if record 0 yields a new one, Count becomes 3 and index 2 is processed
        ' next, growing the footing further. The loop ends because every matched line is deleted
        ' from the tree.
        i = 0
        Do While i <= StripFootingDataList.Count - 1
            Dim sfData = StripFootingDataList(i)
            ' Candidates are searched near both sides, each box grown by 100. The two queries can
            ' return the same id, hence the Distinct.
            Dim graphyList As List(Of Integer) = RebarChange.UnionGraphyClass.graphyQuadTree.GetIdListByMBR(CADCommGraphyClass.ExtenMBR(GraphicsMathLib.OverlayClass.GetMbrByAreaObj(sfData.sfLineLObj), 100))
            graphyList.AddRange(RebarChange.UnionGraphyClass.graphyQuadTree.GetIdListByMBR(CADCommGraphyClass.ExtenMBR(GraphicsMathLib.OverlayClass.GetMbrByAreaObj(sfData.sfLineRObj), 100)))
            If graphyList.Count = 0 Then
                i += 1
                Continue Do
            End If
            graphyList = graphyList.Distinct.ToList()
            Dim lineL = sfData.sfLineLObj
            Dim lineR = sfData.sfLineRObj
            Dim lPoint1 As PointDouble, lPoint2 As PointDouble, rPoint1 As PointDouble, rPoint2 As PointDouble
            lineL.GetBegEndPoint(lPoint1, lPoint2)
            lineR.GetBegEndPoint(rPoint1, rPoint2)
            ' Each side's endpoints are reordered in place, so point 1 and point 2 follow the same
            ' ordering on both sides as GetLocationLeftAndRight defines it.
            CADCommGraphyClass.GetLocationLeftAndRight(lPoint1, lPoint2, lPoint1, lPoint2)
            CADCommGraphyClass.GetLocationLeftAndRight(rPoint1, rPoint2, rPoint1, rPoint2)
            Dim llId As Integer = -1
            Dim lrId As Integer = -1
            ' Note the crossing: a line at the left side's end becomes lrId, one at the right
            ' side's end becomes llId. Either endpoint of the candidate is compared, within 1,
            ' and the last match wins.
            For Each id As Integer In graphyList
                Dim tempLine As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(id)
                Dim tLPoint1 As PointDouble, tLPoint2 As PointDouble
                tempLine.GetBegEndPoint(tLPoint1, tLPoint2)
                ' A match needs an endpoint within 1 of the side's end and a line perpendicular to
                ' that side.
                If (CADComponentMath.IsSamePoint(lPoint1, tLPoint1, 1) OrElse CADComponentMath.IsSamePoint(lPoint1, tLPoint2, 1)) AndAlso GraphicsMathLib.LayerObjectClass.IsVirticalObj(lineL, tempLine) Then
                    lrId = id
                    Continue For
                End If
                If (CADComponentMath.IsSamePoint(rPoint1, tLPoint1, 1) OrElse CADComponentMath.IsSamePoint(rPoint1, tLPoint2, 1)) AndAlso GraphicsMathLib.LayerObjectClass.IsVirticalObj(lineR, tempLine) Then
                    llId = id
                    Continue For
                End If
            Next
            ' The other ends are tried if either side is still missing; a side found above is
            ' discarded here so both sides come from the same end.
            If llId = -1 OrElse lrId = -1 Then
                llId = -1
                lrId = -1
                For Each id As Integer In graphyList
                    Dim tempLine As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(id)
                    Dim tLPoint1 As PointDouble, tLPoint2 As PointDouble
                    tempLine.GetBegEndPoint(tLPoint1, tLPoint2)
                    If (CADComponentMath.IsSamePoint(lPoint2, tLPoint1, 1) OrElse CADComponentMath.IsSamePoint(lPoint2, tLPoint2, 1)) AndAlso GraphicsMathLib.LayerObjectClass.IsVirticalObj(lineL, tempLine) Then
                        lrId = id
                        Continue For
                    End If
                    If (CADComponentMath.IsSamePoint(rPoint2, tLPoint1, 1) OrElse CADComponentMath.IsSamePoint(rPoint2, tLPoint2, 1)) AndAlso GraphicsMathLib.LayerObjectClass.IsVirticalObj(lineR, tempLine) Then
                        llId = id
                        Continue For
                    End If
                Next
            End If
            ' A new record needs both sides; otherwise nothing is added for this record.
            If llId = -1 OrElse lrId = -1 Then
                i += 1
                Continue Do
            End If
            Dim data As New StripFootingDataClass
            Dim lineLObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(llId)
            Dim lineRObj As GraphicsBlock = RebarChange.UnionGraphyClass.graphyQuadTree.GetGraphyById(lrId)
            data.sfLineLObj = lineLObj
            data.sfLineRObj = lineRObj
            ' The new record keeps the name and width of the record it was grown from.
            data.CenterLineObj = CADCommGraphyClass.GetCenterLine(lineLObj, lineRObj)
            data.NameText = sfData.NameText
            data.Width = sfData.Width
            StripFootingDataList.Add(data)
            ' Both new sides leave the tree, so no later record can reuse them.
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(llId)
            RebarChange.UnionGraphyClass.graphyQuadTree.DeleteObj(lrId)
            i += 1
        Loop
    End Sub
    ''' <summary>
    ''' Collects text-to-graphics groups from two UnionTextAndGraphy calls that share the value 1000
    ''' but differ in flags. The results are appended in call order, and the label passes walk this
    ''' list from its end.
    ''' </summary>
    Private Function GroupConcentrateData() As List(Of GraphicsGroupClass)

        Dim graphyGroupList As List(Of GraphicsGroupClass) = RebarChange.UnionGraphyClass.UnionTextAndGraphy(1000, False, True, True, True, False, True)
        graphyGroupList.AddRange(RebarChange.UnionGraphyClass.UnionTextAndGraphy(1000, False, False, False, True, False, True))
        Return (graphyGroupList)

    End Function
    ''' <summary>
    ''' The base-class hooks have empty bodies here; work in this class goes through SetInit and
    ''' ChangeSF.
    ''' </summary>
    Protected Overrides Sub Changle()
    End Sub
    Protected Overrides Sub AnalyseZF(obj As Object)
    End Sub
    Protected Overrides Sub AnalyseZL(obj As Object)
    End Sub

    Protected Overrides Sub AnalyseGJ(obj As Object)
    End Sub
    Protected Overrides Function PickPointChange(pickPoint As XYZ) As Integer
    End Function

    ''' <summary>
    ''' One strip footing: its two side lines, the centre line between them, the label text, and the
    ''' distance between the sides as Width.
    ''' </summary>
    Public Class StripFootingDataClass
        Public NameText As TextObjectBlock
        Public sfLineLObj As GraphicsBlock
        Public sfLineRObj As GraphicsBlock
        Public CenterLineObj As GraphicsBlock
        Public Width As Double

    End Class
End Class
