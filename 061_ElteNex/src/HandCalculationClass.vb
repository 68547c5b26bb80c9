' Revit command that runs the shared initialization, then opens a modal HandCalculationFrm given
' the project's 3D document manager and its electrical, plumbing and HVAC system managers.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports AZCommInit

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HandCalculationClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' Any result other than True ends the command as Failed before the form exists, so the
        ' managers below are read only after initialization succeeds.
        If CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, Nothing) <> True Then
            Return Result.Failed
        End If
        Dim frm As New HandCalculationFrm
        frm.ProjectDocmentManager = CommInit.ProjectDocment3DManager
        frm.ElecSystemManager = CommInit.ProjectDocment3DManager.ElecSystemManager
        frm.PlumbingSystemManager = CommInit.ProjectDocment3DManager.PlumSystemManager
        frm.HvacSystemManager = CommInit.ProjectDocment3DManager.HvacSystemManager
        ' ShowDialog blocks until closed, and Succeeded is returned whatever happened in the
        ' dialog.
        frm.ShowDialog()
        Return Result.Succeeded
    End Function

End Class
