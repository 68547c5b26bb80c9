' Revit external command that, once the dongle check passes, opens the CutSetting window modeless
' over the Revit main window and hands it the active document. It shares
' PubModule.m_Handler.m_Form with other commands, so only one such modeless window can be
' registered at a time. ExterEventHandler.Register runs before the window is created.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitDevHelper


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class CutSettingClass
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim checkResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.BBZS)
        If checkResult.Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        ' A form already held by the shared handler blocks this command, which returns Failed
        ' rather than opening a second window.
        If PubModule.m_Handler.m_Form IsNot Nothing Then Return Result.Failed

        ExterEventHandler.Register()

        Dim doc = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim m_Form As New CutSetting
        Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim formOwner As IntPtr
        formOwner = Process.GetCurrentProcess.MainWindowHandle
        m_Form.doc = doc

        ' The window is stored in the handler and shown only when IsFromOpen returns False;
        ' otherwise nothing is shown and the command still returns Succeeded.
        If GeometryClass.IsFromOpen(m_Form) = False Then
            PubModule.m_Handler.m_Form = m_Form
            m_Form.Show(Control.FromHandle(formOwner))
        End If
        Return Result.Succeeded
    End Function
End Class
