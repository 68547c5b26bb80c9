' Runs Decorate.NewLinesEnded when the external event tied to this handler is raised, so Revit
' calls it in a valid API context.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Public Class CommandEventZS
    Implements IExternalEventHandler

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Decorate.NewLinesEnded()
    End Sub

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "PostDetailLine"
    End Function
End Class

''' <summary>
''' Pairs a boundary curve with its element.
''' </summary>
Public Class BoundarySegmentEx
    Public Curve As Curve
    Public Element As Element
End Class
