' Collects the floor slabs of the active view's level as 2D outlines with edge heights, removes
' slabs that a higher overlapping slab covers, and passes the layer and slab data to
' ExpansionJointIdentify for recognition. GetFloorSlabShapeData finds floors either inside
' PickedBox or around the bounding rectangle of the given graphics. It then turns each floor into
' an outline plus heights inside a transaction that is always rolled back, and DeleteOverFloor
' prunes the overlaps with a quad tree. InitData must run before ExpansionJointChangeMain, which
' hands the same useLineIds and EJGraphyDataDic instances to the identifier.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports Graphics2DLib
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports Autodesk.Revit.DB.Architecture
Imports RevitGeometryLib
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports System
Imports System.Math
Imports CadLib.CondutEngineer
Imports System.Linq

Public Class ExpansionJointRecognition
    Public bzLinesDic As New Dictionary(Of String, List(Of GraphicsBlock))
    Private layerDatas As New List(Of LayerDataClass)
    Private floorSlabShapeDatas As New List(Of FloorSlabShapeDataClass)
    ''' <summary>
    ''' Handed by reference to ExpansionJointIdentify on each ExpansionJointChangeMain call, so
    ''' callers see whatever that identifier places here.
    ''' </summary>
    Public useLineIds As New List(Of Integer)
    Public EJGraphyDataDic As New Dictionary(Of Integer, ExpansionJointGraphyDataClass)
    ''' <summary>
    ''' When set, its X and Y values are used directly as Revit model coordinates, without the
    ''' millimetre division applied to the graphics rectangle.
    ''' </summary>
    Public PickedBox As PickedBox

    ''' <summary>
    ''' Stores the caller's list references rather than copies, replacing the empty defaults.
    ''' </summary>
    Public Sub InitData(layerDatas As List(Of LayerDataClass), floorSlabShapeDatas As List(Of FloorSlabShapeDataClass))
        Me.layerDatas = layerDatas
        Me.floorSlabShapeDatas = floorSlabShapeDatas
    End Sub

    ''' <summary>
    ''' A new identifier is built on each call, so results depend only on the data stored here at
    ''' that moment.
    ''' </summary>
    Public Function ExpansionJointChangeMain() As List(Of ExpansionJointDataClass)
        Dim result As New List(Of ExpansionJointDataClass)
        Dim ExpansionJointIdentify As New ExpansionJointIdentify
        ExpansionJointIdentify.InitData(layerDatas, floorSlabShapeDatas, useLineIds, EJGraphyDataDic)
        result = ExpansionJointIdentify.ExpansionJointChangeMain
        Return result
    End Function

    ''' <summary>
    ''' Returns an empty list when no floor on the view's level survives collection and overlap
    ''' pruning.
    ''' </summary>
    Public Function GetFloorSlabShapeData(graphys As List(Of GraphicsBlock)) As List(Of FloorSlabShapeDataClass)
        Dim result As New List(Of FloorSlabShapeDataClass)
        Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim nextLevel = RevitCPUClass.GetNextFloorLevel(m_doc, level)
        Dim elemIds As New List(Of Integer)
        Dim elemIdsDic As New Dictionary(Of Integer, FloorSlabShapeDataClass)
        ' Vertical margin in Revit internal units, added above the next level's elevation so that
        ' floors sitting slightly higher are still caught.
        Dim Range As Double = 49.21259842519685
        '获取标高下楼板及曲线轮廓层
        GetFloorDatas(graphys, level, nextLevel, elemIds, elemIdsDic, Range)
        '删除覆盖的楼板及其曲线轮廓层
        DeleteOverFloor(level, nextLevel, elemIds, elemIdsDic, Range)
        If elemIdsDic.Count > 0 Then
            result = elemIdsDic.Values.ToList
        End If
        Return result
    End Function

    '获取楼板及曲线轮廓
    Public Sub GetFloorDatas(graphys As List(Of GraphicsBlock), level As Level, nextLevel As Level, elemIds As List(Of Integer),
                 elemIdsDic As Dictionary(Of Integer,
                 FloorSlabShapeDataClass), Range As Double)
        ' A transaction is opened so that reveal-hidden mode can be switched on while floors are
        ' read. The Finally rollback undoes that view change. Any exception is swallowed, and the
        ' floors gathered up to that point are kept.
        Dim ts As New Transaction(m_doc, "getdata")
        Try
            ts.Start()
            m_doc.ActiveView.EnableRevealHiddenMode()
            Dim floorIds As New List(Of ElementId)
            ' The picked-box branch combines an intersects filter and an inside filter, and
            ' de-duplicates the ids before adding them.
            If PickedBox IsNot Nothing Then
                Dim Offset As New XYZ(Range, Range, Range)
                Dim box As New BoundingBoxXYZ
                box.Max = New XYZ(PickedBox.Max.X, PickedBox.Max.Y, nextLevel.Elevation + Range)
                box.Min = New XYZ(PickedBox.Min.X, PickedBox.Min.Y, level.Elevation)
                Dim boundingBoxIntersects As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
                Dim boundingBoxInside As BoundingBoxIsInsideFilter = New BoundingBoxIsInsideFilter(New Outline(box.Min, box.Max))
                Dim filter As LogicalOrFilter = New LogicalOrFilter(boundingBoxIntersects, boundingBoxInside)
                Dim ids = New FilteredElementCollector(m_doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).WherePasses(filter).ToElementIds

                If ids IsNot Nothing AndAlso ids.Count > 0 Then
                    floorIds.AddRange(ids.Where(Function(x) Not floorIds.Contains(x)))
                End If
            Else
                Dim unionBlock As New CadLib.UnionBlock
                For Each graphy In graphys
                    unionBlock.data.Add(graphy)
                Next
                Dim MBR = CADCommGraphyClass.GetGraphyMBR(unionBlock)
                Dim box As New BoundingBoxXYZ
                ' The graphics rectangle is in millimetres; it is padded by 10 mm and divided by
                ' 304.8 to get feet. For example, XMax 3048 becomes (3048 + 10) / 304.8 ≈ 10.03
                ' ft.
                box.Max = New XYZ((MBR.XMax + 10) / 304.8, (MBR.YMax + 10) / 304.8, nextLevel.Elevation + Range)
                box.Min = New XYZ((MBR.XMin - 10) / 304.8, (MBR.YMin - 10) / 304.8, level.Elevation)
                Dim boundingBoxIntersects As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
                Dim ids = New FilteredElementCollector(m_doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).WherePasses(boundingBoxIntersects).ToElementIds
                If ids IsNot Nothing AndAlso ids.Count > 0 Then
                    floorIds.AddRange(ids)
                End If
            End If
            Dim ele = New FilteredElementCollector(m_doc)
            Dim eles = ele.OfClass(GetType(Level)).ToElements.ToList
            Dim floorLevel = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            ' Only floors whose own level matches the active view's floor level go on, so floors
            ' of the next level caught by the Z range are dropped here.
            Dim FloorIds2 = floorIds.Where(Function(x) RevitFloorClass.GetElemLevel(m_doc, m_doc.GetElement(x)).Id.IntegerValue = floorLevel.Id.IntegerValue)
            For Each floorId In FloorIds2
                Dim floor As Floor = m_doc.GetElement(floorId)
                ' Falls back to GetBoardGraphy, which fills obj by reference. A floor with no
                ' outline from either call is skipped.
                Dim obj = RevitTransCadGraphy.GetMaxGraphy(floor)
                If obj Is Nothing Then
                    Graphics2D.GetBoardGraphy(m_doc, m_app, floor, obj)
                End If
                If obj Is Nothing Then
                    Continue For
                End If
                Dim Dam As New FloorSlabShapeDataClass
                Dam.Obj = obj
                Dam.id = floorId.IntegerValue
                Dim slabShapeObjs As New List(Of GraphicsBlock)
                '添加板面修改对象
                Dim slabEditor As SlabShapeEditor = Nothing
                slabEditor = floor.SlabShapeEditor
                ' With shape editing on, the crease curves supply the edges; otherwise the edges
                ' come from GetTopOrBottomEdgeArrFromInstance with flag 1.
                If slabEditor.IsEnabled Then
                    Dim slabShapeVertices As SlabShapeCreaseArray = slabEditor.SlabShapeCreases
                    For Each slabShapeVertex As SlabShapeCrease In slabShapeVertices
                        If slabShapeVertex Is Nothing Then
                            Continue For
                        End If
                        Dim l As Curve
                        Dim pointSpot As Autodesk.Revit.DB.XYZ
                        Try
                            If slabShapeVertex.Curve Is Nothing Then
                                Continue For
                            End If
                            ' Reversing twice gives a new curve in the original direction. Any
                            ' exception while reading a crease skips just that crease.
                            l = slabShapeVertex.Curve.CreateReversed.CreateReversed
                            pointSpot = l.GetEndPoint(0)
                        Catch ex As Exception
                            Continue For
                        End Try
                        AddSlabEdge(l, level, slabShapeObjs, Dam)
                    Next
                Else
                    Dim BottomEdgeArr = RevitGeometryLib.GeometryGraphy.GetTopOrBottomEdgeArrFromInstance(m_doc, m_app, floor, 1)
                    For Each Line As Autodesk.Revit.DB.Edge In BottomEdgeArr
                        If Line.AsCurve Is Nothing Then
                            Continue For
                        End If
                        Dim l As Autodesk.Revit.DB.Curve = Line.AsCurve
                        AddSlabEdge(l, level, slabShapeObjs, Dam)
                    Next
                End If
                ' Only the first record for a floor id is kept, so elemIds and elemIdsDic stay in
                ' step for DeleteOverFloor.
                If Not elemIdsDic.ContainsKey(floor.Id.IntegerValue) Then
                    elemIds.Add(floor.Id.IntegerValue)
                    elemIdsDic.Add(floor.Id.IntegerValue, Dam)
                End If

            Next

        Catch ex As Exception

        Finally
            ts.RollBack()
        End Try

    End Sub

    ''' <summary>
    ''' Records one slab edge, a shape-editing crease or a top edge of a slab without shape editing.
    ''' Heights are the endpoint Z values in millimetres above the level.
    ''' </summary>
    Private Sub AddSlabEdge(l As Curve, level As Level, slabShapeObjs As List(Of GraphicsBlock), Dam As FloorSlabShapeDataClass)
        Dim start = l.GetEndPoint(0)
        Dim ends = l.GetEndPoint(1)
        Dim startP = RevitTransCadGraphy.XYZTransPoint(start)
        Dim endP = RevitTransCadGraphy.XYZTransPoint(ends)
        Dim lineObj = RevitTransCadGraphy.GetLineOrArc_Curev(l)
        slabShapeObjs.Add(lineObj)
        Dim slabShapeData As New SlabShapeDataClass
        slabShapeData.obj = lineObj
        ' Example: a level at 10 ft and an endpoint at Z 10.5 ft gives (10.5 − 10) × 304.8 = 152.4
        ' mm.
        slabShapeData.ptDataDic.Add(startP, (start.Z - level.Elevation) * 304.8)
        slabShapeData.ptDataDic.Add(endP, (ends.Z - level.Elevation) * 304.8)
        Dam.slabShapeDatas.Add(slabShapeData)
    End Sub

    ''' <summary>
    ''' For each floor, finds neighbours whose outlines overlap it by at least 90% of either area
    ''' and compares their highest edge heights. Every overlapping neighbour lower than the highest
    ''' height found is removed, and the current floor is removed too if some neighbour beats it.
    ''' Example: current 3000, A 2800, B 3200 leaves only B. Floors of equal height all stay.
    ''' </summary>
    Private Sub DeleteOverFloor(level As Level, nextLevel As Level, elemIds As List(Of Integer), elemIdsDic As Dictionary(Of Integer, FloorSlabShapeDataClass), Range As Double)

        '建立四叉树
        Dim qtc As New QuadTreeClass
        qtc.tem = 5000
        qtc.MinLen = 10000
        ' Outlines are indexed by floor id, so a rectangle query returns candidate ids.
        For Each v In elemIdsDic
            Dim obj = v.Value.Obj
            Dim objId As Integer = v.Key
            qtc.InsertObj(objId, obj)
        Next

        Dim i As Integer = 0

        ' An index loop is used because elemIds shrinks during the pass. When the current floor is
        ' removed, i stays put because the next id shifts into slot i.
        Do Until i > elemIds.Count - 1
            Dim floorId As Integer = elemIds(i)
            Dim floorData As FloorSlabShapeDataClass = Nothing
            If Not elemIdsDic.TryGetValue(floorId, floorData) Then
                i = i + 1
                Continue Do
            End If
            Dim grap As GraphicsBlock = floorData.Obj
            Dim sourceHighestpt As Double = Double.MinValue
            ' The highest recorded endpoint height over all edges of this floor.
            sourceHighestpt = floorData.slabShapeDatas.SelectMany(Function(slabShapeData) slabShapeData.ptDataDic.Values).Max(Function(value) value)
            Dim highestpt As Double = sourceHighestpt

            Dim MBR = CADCommGraphyClass.GetGraphyMBR(grap)
            Dim keepList As List(Of Integer) = qtc.GetIdListByMBR(MBR)
            If keepList Is Nothing OrElse keepList.Count = 0 Then
                i = i + 1
                Continue Do
            End If
            ' Duplicate ids are removed so that each neighbour is compared only once.
            keepList = keepList.Distinct.ToList
            Dim heightDic As New Dictionary(Of Integer, Double)
            For Each keepID In keepList
                If keepID = floorId Then
                    Continue For
                End If
                Dim deleteFloorDamData As FloorSlabShapeDataClass = Nothing
                If Not elemIdsDic.TryGetValue(keepID, deleteFloorDamData) Then
                    Continue For
                End If
                Dim deleteFloorGrap = deleteFloorDamData.Obj
                Dim overGraphys As CadLib.UnionBlock() = Nothing
                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, deleteFloorGrap, grap, overGraphys)
                If overGraphys Is Nothing OrElse overGraphys.Length = 0 Then
                    Continue For
                End If
                Dim maxArea As Double = Max(grap.CalcArea, deleteFloorGrap.CalcArea)
                Dim overArea As Double = 0
                overArea = overGraphys.Sum(Function(overGraphy) overGraphy.CalcArea)
                ' A neighbour counts only if the shared area reaches 90% of either outline.
                ' Example: 100 m² and 40 m² sharing 38 m² give ratios 0.38 and 0.95, so the pair
                ' counts.
                If overArea / grap.CalcArea < 0.9 AndAlso overArea / deleteFloorGrap.CalcArea < 0.9 Then
                    Continue For
                End If
                Dim deleteFloorheightt As Double = Double.MinValue

                deleteFloorheightt = deleteFloorDamData.slabShapeDatas.SelectMany(Function(slabShapeData) slabShapeData.ptDataDic.Values).Max(Function(value) value)
                heightDic.Add(keepID, deleteFloorheightt)
                ' highestpt only rises, so heightDic may hold neighbours that turn out lower than
                ' a later, higher neighbour.
                If deleteFloorheightt < highestpt Then
                    Continue For
                End If
                highestpt = deleteFloorheightt
            Next
            ' Ids are removed from both collections. When a removed index lies before i, i is
            ' decremented so that no floor is skipped.
            Dim deleteIds As List(Of Integer) = (From x In heightDic Where x.Value < highestpt Select x.Key).ToList
            For Each deleteId In deleteIds
                Dim deleteIndex As Integer = elemIds.IndexOf(deleteId)
                If deleteIndex >= 0 Then
                    elemIds.RemoveAt(deleteIndex)
                    If deleteIndex < i Then
                        i = i - 1
                    End If
                End If
                elemIdsDic.Remove(deleteId)
            Next
            ' highestpt differs only if a neighbour was strictly higher, in which case the current
            ' floor is dropped in favour of it.
            If highestpt <> sourceHighestpt Then
                elemIds.Remove(floorId)
                elemIdsDic.Remove(floorId)
            Else
                i = i + 1
            End If
        Loop
    End Sub

End Class
