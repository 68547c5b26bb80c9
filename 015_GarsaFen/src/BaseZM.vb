' Opens the non-modal BaseZMForm after the lock check and the m_Handler busy flag both pass.
' BaseDraw's shared Revit handles are filled after IsFromOpen has passed. The class id and line
' ids are left untouched. The form is registered in m_Handler.m_Form, then shown owned by Revit's
' main window.
Imports System.Diagnostics
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.GeometryClass
Imports DevExpress.XtraEditors
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BaseZM
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and Failed is
        ' returned.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        ' A form already registered by another command makes this one fail immediately.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim zmForm As New BaseZMForm
        ' When IsFromOpen is true, the command ends as succeeded, with neither BaseDraw nor
        ' m_Handler changed.
        If IsFromOpen(zmForm) Then
            Return Result.Succeeded
        End If
        BaseDraw.m_revit = m_revit
        BaseDraw.m_app = m_app
        BaseDraw.m_uiapp = m_revit.Application
        BaseDraw.m_activeDoc = m_activeDoc
        zmForm.Init(m_activeDoc, m_app)
        ' Once registered, this form blocks other guarded commands until the flag is cleared.
        PubModule.m_Handler.m_Form = zmForm
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        zmForm.Show(Control.FromHandle(main_window_handle))
        Return Result.Succeeded

    End Function
End Class
