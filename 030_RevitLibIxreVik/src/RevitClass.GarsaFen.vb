Imports Autodesk.Revit.DB

' The members of RevitClass that 015 GarsaFen (its view, hide, ring-beam and finish commands) calls; the first commit
' lacks them.
Partial Public Class RevitClass
    ''' <summary>
    ''' Shows again the elements hidden in the view, inside the caller's transaction (the counterpart of HideElements).
    ''' </summary>
    Public Shared Sub UnhideElements(ByVal doc As Document, ByVal view As View, ByVal elemIds As ICollection(Of ElementId))
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then Return
        view.UnhideElements(elemIds)
    End Sub

    ''' <summary>
    ''' 获取墙的高度 (feet): from its base (base level and offset) to its top (top level and offset, or for an
    ''' unconnected top its unconnected height).
    ''' </summary>
    Public Shared Function GetWallHeight(ByVal doc As Document, ByVal wall As Wall) As Double
        Dim baseLevel As Level = Nothing, topLevel As Level = Nothing
        Dim baseOffset As Double = 0, topOffset As Double = 0
        GetWallHeightParameter(doc, wall, baseLevel, topLevel, baseOffset, topOffset)
        If topLevel Is Nothing OrElse baseLevel Is Nothing Then Return topOffset
        Return topLevel.Elevation + topOffset - (baseLevel.Elevation + baseOffset)
    End Function
    ''' <summary>
    ''' 创建自定义对象的集合: one CustomBox per element that has a box in the view (Nothing gives model boxes), its
    ''' extents rounded to 5 places as the overlap tests compare them.
    ''' </summary>
    Public Shared Function CreateCustomBoxList(ByVal doc As Document, ByVal elemIds As IEnumerable(Of ElementId), ByVal view As View) As List(Of CustomBox)
        Dim boxes As New List(Of CustomBox)
        If elemIds Is Nothing Then Return boxes
        For Each id As ElementId In elemIds
            Dim elem As Element = doc.GetElement(id)
            If elem Is Nothing Then Continue For
            Dim box As BoundingBoxXYZ = elem.BoundingBox(view)
            If box Is Nothing Then Continue For
            boxes.Add(New CustomBox With {.ID = id.IntegerValue,
                .X1 = Math.Round(box.Min.X, 5), .X2 = Math.Round(box.Max.X, 5),
                .Y1 = Math.Round(box.Min.Y, 5), .Y2 = Math.Round(box.Max.Y, 5),
                .Z1 = Math.Round(box.Min.Z, 5), .Z2 = Math.Round(box.Max.Z, 5)})
        Next
        Return boxes
    End Function
    ''' <summary>
    ''' 获取与构件相交的构件: the elements of the class, of any category (other than elem), whose body shares volume
    ''' with elem's body, into list.
    ''' </summary>
    Public Shared Sub GetElementByInteserct(ByVal doc As Document, ByVal type As Type, ByVal elem As Element, ByRef list As IList(Of Element))
        list = New List(Of Element)
        For Each e As Element In New FilteredElementCollector(doc).OfClass(type).WhereElementIsNotElementType().ToElements()
            If e.Id <> elem.Id AndAlso BodiesMeet(elem, e) Then list.Add(e)
        Next
    End Sub
    ''' <summary>
    ''' The elements whose geometry is joined to elem (JColl: empty when none).
    ''' </summary>
    Public Shared Sub GetElementByJoin(ByVal doc As Document, ByVal elem As Element, ByRef JColl As IList(Of Element))
        JColl = New List(Of Element)
        For Each id As ElementId In JoinGeometryUtils.GetJoinedElements(doc, elem)
            Dim e As Element = doc.GetElement(id)
            If e IsNot Nothing Then JColl.Add(e)
        Next
    End Sub
End Class
