' When Revit raises the external event, Execute calls OperationElement on the DrawForm held in
' CurrentFrm and then shows that form again, so the form's work runs inside Revit's API context.
' CurrentFrm must be assigned before the event is raised.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices

Public Class ExecuteEventDrawDuct
  Implements IExternalEventHandler
  Private m_CurrentFrm As DrawForm
  Public Sub New()

  End Sub
  Public Property CurrentFrm As DrawForm
    Get
      Return m_CurrentFrm
    End Get
    Set(value As DrawForm)
      m_CurrentFrm = value
    End Set
  End Property

  Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
    Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
    Dim uidoc As UIDocument = app.ActiveUIDocument

    CurrentFrm.OperationElement()
    CurrentFrm.Show()
  End Sub

  Public Function GetName() As String Implements IExternalEventHandler.GetName
    Return "Execute Event Draw Duct"
  End Function
End Class
