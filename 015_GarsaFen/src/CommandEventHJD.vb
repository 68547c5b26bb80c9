''' <summary>
''' Revit calls Execute in a valid API context whenever the ExternalEvent built on this handler is
''' raised, and Execute runs HjdEx.NewLinesEnded; GetName reports "PostDetailLine" as the handler's
''' name.
''' </summary>
Public Class CommandEventHJD
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        HjdEx.NewLinesEnded()
    End Sub

    Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "PostDetailLine"
    End Function

End Class
