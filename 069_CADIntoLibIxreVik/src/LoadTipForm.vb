' Gives two ways to load families in Revit. Each button sets this form as m_RevitHandler.mIObj and
' raises the handler with code 1 or 2. ChangeModel, this form's IModelChangeUpdata member, acts on
' the same codes. Code 1 posts Revit's Load Family command. Code 2 closes this form and opens the
' online family form modally, with Revit's main window as owner.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

Public Class LoadTipForm
    Implements IModelChangeUpdata

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 1 Then
            '1.载入族
            Dim tran1 = New Transaction(m_doc, "PostableCommand")

            Dim commandId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.LoadFamily)
            ' This is checked before the transaction starts, so no transaction is opened when the
            ' command cannot be posted.
            If commandData.Application.CanPostCommand(commandId) = False Then
                TaskDialog.Show("错误：", "无法进行这项操作！")
                Exit Sub
            End If
            Try
                tran1.Start()
                commandData.Application.PostCommand(commandId)
            Catch ex As Exception
                If tran1.GetStatus() = TransactionStatus.Started Then tran1.RollBack()
                TaskDialog.Show("错误：", ex.Message)
            Finally
                ' After a rollback in Catch the status is no longer Started, so this commit runs
                ' only when posting succeeded.
                If tran1.GetStatus() = TransactionStatus.Started Then tran1.Commit()
            End Try
        ElseIf CInt(obj) = 2 Then
            '2.在线族库
            Me.Close()
            '获取.net 窗体 实例
            Dim frmBoundaryWallSet As New OnLineFamily.FamilyForm
            '初始化相关数据
            frmBoundaryWallSet.Init()
            '将revit作为父窗口
            Dim mHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            '显示此窗体
            frmBoundaryWallSet.ShowDialog(System.Windows.Forms.Control.FromHandle(mHwnd))
        End If
    End Sub

    Private Sub btnLoadFamily_Click(sender As Object, e As EventArgs) Handles btnLoadFamily.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub btnOnlineLoad_Click(sender As Object, e As EventArgs) Handles btnOnlineLoad.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The tip is shown modeless, so this form stays usable while it is open.
        Dim frm As New TipForm
        '将revit作为父窗口
        Dim mHwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        '显示此窗体
        frm.Show(System.Windows.Forms.Control.FromHandle(mHwnd))
    End Sub

    Private Sub LoadTipForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
