' ZJChangeCmd (桩基转化), moved here whole from Command.vb (whose commands now stand each in a Command.*.vb).
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports FuncIxreVik

''' <summary>
''' 桩基转化
''' </summary>
''' <remarks></remarks>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class ZJChangeCmd
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Starts at -1, which is neither of the two values listed, so a reader can tell that nothing
    ''' has been chosen yet.
    ''' </summary>
    Public Shared EventType As Integer = -1  '1 选择桩基  0--取消
    ''' <summary>
    ''' Runs in a fixed order. Init and the plan-view check come first, so a failure returns Failed
    ''' before anything is logged or opened. InitData fills the shared RevitDwgClass collections
    ''' before Form.Init reads them. The data store is created before Show, so it exists when the
    ''' user first acts. The form is modeless, so Execute returns Succeeded while it stays open.
    ''' </summary>
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        ' The log entry is written only after the view check passes, so refused attempts leave no
        ' entry.
        Call LogTextClass.WriteLogText("桩基转化")
        RevitDwgClass.InitData(commandData)
        Dim Form As New ZJForm
        ' Each conversion passes its own cache key. The three area commands (Command.WallTableInspectLaneAreaRoomCmds.vb) share the
        ' key 区域.
        Cache.SetCacheData("桩基")
        Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        '生成数据存储处理方法
        Call CreatDataSaveClass(Form)
        Dim H As IntPtr
        H = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        ' Control.FromHandle gives Nothing when the handle is not a Windows Forms control, and
        ' Show then opens the form without an owner.
        Form.Show(System.Windows.Forms.Control.FromHandle(H))
        ' Each command overwrites these two shared fields, so only the most recently opened form
        ' is recorded.
        m_Handler.m_FormType = FormType.PileChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    ''' <summary>
    ''' The data store is built inside its own transaction because it is given the document, and
    ''' this command runs in manual transaction mode, so nothing opens a transaction for it. On any
    ''' exception the transaction is rolled back and the error is only shown, not rethrown. Execute
    ''' then goes on to show the form, and DataSaveClass keeps whatever value it had before, because
    ''' the assignment never finished.
    ''' </summary>
    Sub CreatDataSaveClass(ByVal Form As ZJForm)
        ' The transaction name is what Revit shows for this step in the undo list.
        Dim t1 As New Transaction(m_Doc, "生成数据集")
        Try
            t1.Start()
            Form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(m_Doc)
            t1.Commit()
        Catch ex As Exception
            t1.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub

End Class
