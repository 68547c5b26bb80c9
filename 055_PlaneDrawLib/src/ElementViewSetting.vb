' Written for this part (the tree lacks it): the graphic overrides of one kind of element in one drawing, as
' MethodPublicClass.GetelemSetting fills them and SetElementOverrides applies them to a view.
Public Class ElementViewSetting
    ''' <summary>The drawing key (for example "楼梯平面"), which decides what SetElementOverrides leaves as it is.</summary>
    Public Property DrawName As String
    Public Property FillColor As System.Drawing.Color
    Public Property FillPartId As Autodesk.Revit.DB.ElementId
    Public Property LineColor As System.Drawing.Color
    Public Property LinePartId As Autodesk.Revit.DB.ElementId
End Class
