' Opens the non-modal BaseDCForm behind two gates: the lock check, then the m_Handler busy flag.
' It fills BaseDraw's shared Revit handles before IsFromOpen is tested. It leaves m_classId and
' m_LineIds as they were, registers the form in m_Handler.m_Form and shows it owned by Revit's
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
Public Class BaseDC
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command
        ' returns Failed.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        ' Another registered form blocks this command until that form clears the flag.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Written before IsFromOpen is checked, so these handles are updated even when the form is
        ' not shown.
        BaseDraw.m_revit = m_revit
        BaseDraw.m_app = m_app
        BaseDraw.m_uiapp = m_revit.Application
        BaseDraw.m_activeDoc = m_activeDoc

        Dim dcForm As New BaseDCForm
        ' When this returns true, the command ends as succeeded without registering the form.
        If IsFromOpen(dcForm) Then
            Return Result.Succeeded
        End If
        dcForm.Init(m_activeDoc, m_app)
        ' Registered after Init, so other guarded commands fail while this form is open.
        PubModule.m_Handler.m_Form = dcForm
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        dcForm.Show(Control.FromHandle(main_window_handle))
        Return Result.Succeeded

    End Function
End Class
