''' <summary>
''' The message window that 069's forms show after a change the user may want to stop hearing of (PavementChangeFrm's
''' type changes, SupplementRecogniFrm's, TableChangeFrm's clearing), written from those callers; the tree lacks it: the
''' message (Init), 确定 (OK) and 取消 (Cancel), and 不再提示, which the caller reads back from NoDialog after OK. Its title, texts
''' and layout are chosen here.
''' </summary>
Public Class MsgBoxForm
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblMessage As New Label
    Private ReadOnly chkNoDialog As New CheckBox
    Private ReadOnly btnOK As New Button
    Private ReadOnly btnCancel As New Button

    ''' <summary>True when 不再提示 was ticked.</summary>
    Public ReadOnly Property NoDialog As Boolean
        Get
            Return chkNoDialog.Checked
        End Get
    End Property

    Public Sub New()
        Me.Text = "提示"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(300, 120)
        lblMessage.SetBounds(12, 12, 276, 40)
        chkNoDialog.Text = "不再提示"
        chkNoDialog.SetBounds(12, 60, 120, 22)
        btnOK.Text = "确定"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(132, 88, 75, 24)
        btnCancel.Text = "取消"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(213, 88, 75, 24)
        Me.Controls.AddRange(New Control() {lblMessage, chkNoDialog, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>The message to show.</summary>
    Public Sub Init(ByVal message As String)
        lblMessage.Text = message
    End Sub
End Class
