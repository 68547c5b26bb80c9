' Opens the non-modal AutoCTForm after the lock check and the m_Handler busy flag both pass. The
' Revit handles are stored in the command's fields, and the form is initialised with just the
' active document. The form is registered as the busy form and shown owned by Revit's main window.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik
Imports System.Diagnostics

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OtherAutoCT
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Dim m_HostWalls As New List(Of Wall)
    Dim m_NewElemIds As New List(Of ElementId)
    ''' <summary>
    ''' Shared, so every instance of this command reads and writes one list.
    ''' </summary>
    Public Shared OldBeamIds As New List(Of ElementId)
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command
        ' returns Failed.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' This check runs after the handles are stored, so they change even when the command is
        ' rejected.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        Dim ctForm As New AutoCTForm
        ' When IsFromOpen is true, the command ends as succeeded without registering the form.
        If IsFromOpen(ctForm) Then
            Return Result.Succeeded
        End If
        ctForm.Init(m_activeDoc)
        ' While registered, this form makes other guarded commands fail until the flag is cleared.
        PubModule.m_Handler.m_Form = ctForm
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        ctForm.Show(Control.FromHandle(main_window_handle))
        Return Result.Succeeded
    End Function
End Class
