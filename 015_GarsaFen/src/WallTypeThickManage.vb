' Revit external command that opens WallTypeThickManageForm for the active document, or brings an
' already open one to the front, with no dongle check. The lookup goes through
' Application.OpenForms keyed by the form's Name, so a fresh instance is always constructed first
' and its Name is used as the key.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class WallTypeThickManage
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' Registration runs on every invocation, including when an existing window is reused.
        ExterEventHandler.Register()
        Dim m_WallTypeThickManageForm As WallTypeThickManageForm = New WallTypeThickManageForm(m_activeDoc)

        '检查窗体组中是否存在窗体对象
        Dim formCollection As FormCollection = System.Windows.Forms.Application.OpenForms
        ' FormCollection.Item returns Nothing when no open form has that name, which sends control
        ' to the Else branch.
        Dim Form As Form = formCollection.Item(m_WallTypeThickManageForm.Name)

        Dim formOwner As IntPtr
        formOwner = Process.GetCurrentProcess.MainWindowHandle

        If Not Form Is Nothing AndAlso TypeOf Form Is WallTypeThickManageForm Then

            '将已经存在的窗体实例强制转换为窗体
            m_WallTypeThickManageForm.Close()
            ' The new instance was never shown, so closing it only discards it, while the already
            ' open window is activated instead of being recreated.
            Form.Activate()
            m_WallTypeThickManageForm = CType(Form, WallTypeThickManageForm)

        Else

            ' Manual start position makes Show place the form at its Location property instead of
            ' centring it.
            m_WallTypeThickManageForm.StartPosition = FormStartPosition.Manual
            m_WallTypeThickManageForm.Show(Control.FromHandle(formOwner))

        End If
        Return Result.Succeeded
    End Function


End Class
