' Runs the assigned DrawGDForm's OperationElement from a Revit external event, so the form's
' document work happens when Revit calls this handler rather than from the form's own events.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Public Class ExecuteEventDrawPipe : Implements IExternalEventHandler
    ''' <summary>
    ''' Set this before the event is raised, because Execute reads only this field.
    ''' </summary>
    Private m_CurrentFrm As DrawGDForm
    Public Property CurrentFrm() As DrawGDForm
        Get
            Return m_CurrentFrm
        End Get
        Set(ByVal value As DrawGDForm)
            m_CurrentFrm = value
        End Set
    End Property
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim uidoc = app.ActiveUIDocument

        ' If CurrentFrm is unset or OperationElement throws, the error is reported and the
        ' form, when set, is shown again.
        Try
            m_CurrentFrm.OperationElement()
        Catch ex As Exception
            ' GetName supplies the dialog title.
            TaskDialog.Show(GetName(), ex.Message)
        Finally
            ' Runs after success as well as failure, so the form is redisplayed either way.
            If m_CurrentFrm IsNot Nothing Then m_CurrentFrm.Show()
        End Try
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Execute Event Draw Duct"
    End Function

End Class
