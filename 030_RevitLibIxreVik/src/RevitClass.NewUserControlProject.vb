Imports Autodesk.Revit.DB

' What 045 NewUserControlProjectGongJinag (and 031) call on RevitClass, written from the callers.
Partial Public Class RevitClass
    ''' <summary>
    ''' True while the program opens and closes documents of its own (linked models refreshed one by one), so that
    ''' document events raised meanwhile are not taken for the user's.
    ''' </summary>
    Public Shared IsOpenDoc As Boolean = False

    ''' <summary>
    ''' The 3D view of that name; made from the first 3D view type, in a transaction of its own, when the project has
    ''' none of that name. Nothing when the project has no 3D view type.
    ''' </summary>
    Public Shared Function Create3DView(doc As Document, viewName As String) As View3D
        For Each v As View3D In New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements()
            If v.Name = viewName Then Return v
        Next
        Dim vft As ViewFamilyType = Nothing
        For Each t As ViewFamilyType In New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()
            If t.ViewFamily = ViewFamily.ThreeDimensional Then vft = t : Exit For
        Next
        If vft Is Nothing Then Return Nothing
        Dim trans As New Transaction(doc, "Create3DView")
        trans.Start()
        Dim view As View3D = View3D.CreateIsometric(doc, vft.Id)
        view.Name = viewName
        trans.Commit()
        Return view
    End Function
End Class
