' Revit external command that, after the dongle check, opens SetColumnZsForm as a modeless window
' owned by the Revit main window. It returns Failed if another form is already registered in
' PubModule.m_Handler.m_Form. It returns Succeeded without showing anything when IsFromOpen
' reports True for the new form.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitDevHelper


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class SetColumnZs
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim checkResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.BBZS)
        If checkResult.Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        If PubModule.m_Handler.m_Form IsNot Nothing Then Return Result.Failed

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim m_set As New SetColumnZsForm
        If GeometryClass.IsFromOpen(m_set) = True Then Return Result.Succeeded
        ' init runs before the form is stored in the shared handler and shown, so the handler only
        ' receives the form after initialisation.
        m_set.init()
        PubModule.m_Handler.m_Form = m_set
        Dim m_owner As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        m_set.Show(Control.FromHandle(m_owner))

        Return Result.Succeeded

    End Function


End Class
