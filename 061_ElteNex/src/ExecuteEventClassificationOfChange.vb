' Saves the classification form's data into the Revit model as an external event handler. Revit
' calls Execute in API context, so SaveCptTypeRevit can run inside one transaction. ClassFrm must
' be assigned before the event is raised. IsCloseFrm chooses what follows a successful commit: a
' confirmation message, or closing the form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Public Class ExecuteEventClassificationOfChange
    Implements IExternalEventHandler

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "ClassificationEvent"
    End Function

    Friend Property ClassFrm As AZClassificationSortShow3DFrm

    ''' <summary>
    ''' When True, the success message is skipped and the form is closed after saving.
    ''' </summary>
    Friend Property IsCloseFrm As Boolean

    Sub New()
        IsCloseFrm = False
    End Sub
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute

        Dim Doc As Document = app.ActiveUIDocument.Document

        Dim m_transaction As New Transaction(Doc, My.Resources.StCst13638.ol99ukmDA)
        m_transaction.Start()

        ClassFrm.SaveCptTypeRevit()

        Dim tStatus As TransactionStatus = m_transaction.Commit()
        If tStatus = TransactionStatus.Committed Then
            If Not IsCloseFrm Then
                MessageBox.Show(My.Resources.StCst13892.ol99ukmDA, My.Resources.StCst1040.ol99ukmDA)
            End If
        Else
            ' A failed commit always shows this message, even when the form is about to close.
            MessageBox.Show(My.Resources.StCst13908.ol99ukmDA, My.Resources.StCst1040.ol99ukmDA)
        End If

        ' The form closes whenever IsCloseFrm is set, whether or not the commit succeeded.
        If IsCloseFrm Then
            ClassFrm.Close()
        End If
    End Sub
End Class
