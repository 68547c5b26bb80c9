Imports Autodesk.Revit.DB

' What 056 ComponentFunctionLib calls on RevitClass, written from its calls.
Partial Public Class RevitClass
    ''' <summary>Whether the model was changed by the program since its last check (UnjoinAllGeometry clears it).</summary>
    Public Shared m_docIsChanged As Boolean = False

    ''' <summary>
    ''' 获取与构件相交的构件: the elements of the class and category (other than elem) whose body shares volume with
    ''' elem's body, into list.
    ''' </summary>
    Public Shared Sub GetElementByInteserct(ByVal doc As Document, ByVal type As Type, ByVal category As BuiltInCategory, ByVal elem As Element, ByRef list As IList(Of Element))
        list = New List(Of Element)
        For Each e As Element In New FilteredElementCollector(doc).OfClass(type).OfCategory(category).WhereElementIsNotElementType().ToElements()
            If e.Id <> elem.Id AndAlso BodiesMeet(elem, e) Then list.Add(e)
        Next
    End Sub

    ''' <summary>
    ''' 获取与构件相交的构件: every element (other than elem) whose body shares volume with elem's body, added to list.
    ''' </summary>
    Public Shared Sub GetElementByInteserct(ByVal doc As Document, ByVal elem As Element, ByRef list As IList(Of Element))
        If list Is Nothing Then list = New List(Of Element)
        For Each e As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If e.Id <> elem.Id AndAlso BodiesMeet(elem, e) AndAlso Not list.Any(Function(x) x.Id = e.Id) Then list.Add(e)
        Next
    End Sub

    Private Shared Function BodiesMeet(ByVal a As Element, ByVal b As Element) As Boolean
        Dim geom As GeometryElement = a.Geometry(New Options())
        If geom Is Nothing Then Return False
        For Each obj As GeometryObject In geom
            Dim s As Solid = TryCast(obj, Solid)
            If s IsNot Nothing AndAlso New ElementIntersectsSolidFilter(s).PassesElement(b) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 获取墙的高度参数: the wall's base level, top level (Nothing when its top is unconnected), base offset and top
    ''' offset (for an unconnected top: the unconnected height).
    ''' </summary>
    Public Shared Sub GetWallHeightParameter(ByVal doc As Document, ByVal wall As Wall, ByRef baseLevel As Level, ByRef topLevel As Level, ByRef baseOffset As Double, ByRef topOffset As Double)
        baseLevel = TryCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()), Level)
        baseOffset = wall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()
        topLevel = TryCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId()), Level)
        If topLevel IsNot Nothing Then
            topOffset = wall.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble()
        Else
            topOffset = wall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble()
        End If
    End Sub

    ''' <summary>
    ''' The 3D view of that name made anew: with bOver an existing view of that name is deleted first (in a
    ''' transaction of its own); without it the existing view is kept and given back.
    ''' </summary>
    Public Shared Function Create3DView(doc As Document, viewName As String, bOver As Boolean) As View3D
        If bOver Then
            For Each v As View3D In New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements()
                If v.Name = viewName AndAlso (doc.ActiveView Is Nothing OrElse doc.ActiveView.Id <> v.Id) Then
                    Dim t As New Transaction(doc, "Delete View3D")
                    t.Start()
                    doc.Delete(v.Id)
                    t.Commit()
                    Exit For
                End If
            Next
        End If
        Return Create3DView(doc, viewName)
    End Function
End Class
