' Defines two Revit commands that open modeless windows: one sets up shared document state, passes
' a lock check and shows the stage result form over Revit's window; the other only shows a demo
' form.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports LockClass
Imports CptLib.CommandClass
Imports Func
Imports CptLib

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class StageReportCmd
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        BaseGraphy.InitAreaNum()
        ' If the lock check fails, the command ends as Failed before any shared state is set.
        If Not WELSAVIOLockClass.CheckDog() Then Return Result.Failed
        LogTextClass.WriteLogText("非标准层统计表生成开始！")
        Dim myApplication As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        ' Shared fields hand the active document and application to code outside this command.
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document
        PubModule.m_app = myApplication
        PubModule.m_commandData = commandData
        PubModule.m_uiApp = commandData.Application
        Dim doMeForm As New StageComputeResultFrm
        ' The flag is cleared before showing, so a later run opens another window only if
        ' something sets it back.
        If StageComputeResultFrm.isShow Then
            StageComputeResultFrm.isShow = False
            Dim wi As IntPtr = ComponentManager.ApplicationWindow
            Dim dlg As New StageComputeResultFrm
            dlg.Show(System.Windows.Forms.Control.FromHandle(wi))
        End If
        Return Result.Succeeded
    End Function
End Class

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class DemoCommand
    Implements IExternalCommand
    'IExternalCommand Interface
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim frm As New DemoForm
        ' Shown modeless with no owner; the command returns at once.
        frm.Show()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
