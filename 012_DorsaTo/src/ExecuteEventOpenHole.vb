' Handles a Revit external event by calling OperationElement with False on the form held in the
' shared CurrentFrm field.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ExecuteEventOpenHole
    Implements IExternalEventHandler

    ''' <summary>
    ''' Must be assigned before the event is raised, since Execute calls it directly.
    ''' </summary>
    Public Shared CurrentFrm As OpenFrm = Nothing
    Public Shared isClose As Boolean = False
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim uidoc = app.ActiveUIDocument

        CurrentFrm.OperationElement(False)

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Execute Event Open Hole"
    End Function
End Class
