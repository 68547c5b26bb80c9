' The dialog loads the save interval, copy interval and copy path from SystemInfo, lets the user
' edit them, and on OK writes them back and restarts the owner's two timers. Init runs on Load to
' fill the boxes, UpdateSaveTime saves them, and BtnLuJin_Click picks the path. The public form
' field must be set before OK is clicked, because OK_Button_Click writes to its timers.
Imports Microsoft.Win32
Imports SqlDB

Public Class SetSaveTimeDlg

    Public form As MainForm

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OrElse stops at the first failed test, so CInt only sees numeric text. CInt rounds, so
        ' "0.4" becomes 0 and is rejected.
        If Not IsNumeric(txtSave.Text) OrElse Not IsNumeric(txtCopy.Text) OrElse CInt(txtSave.Text) <= 0 OrElse CInt(txtCopy.Text) <= 0 Then
            MsgBox("请输入大于零的分钟数！")
            Exit Sub
        End If
        ' The values are stored before the timers change. UpdateSaveTime repeats the numeric check
        ' on its own.
        Me.UpdateSaveTime()
        ' Minutes become milliseconds, e.g. 5 gives 300000. The text was checked above to be
        ' numeric and above zero, since zero is rejected by Timer.Interval.
        form.TimerSave.Interval = CInt(txtSave.Text) * 60000
        form.TimerBF.Interval = CInt(txtCopy.Text) * 60000
        ' Setting Enabled starts both timers even if they were off before.
        form.TimerSave.Enabled = True
        form.TimerBF.Enabled = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub SetSaveTimeDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    Private Sub Init()
        Dim KJPFPath As String = PubProc.SysPath
        Dim sqlCmd As String, ds As Data.DataSet = Nothing

        sqlCmd = "select savetime ,copytime,copylujin from SystemInfo "
        PubProc.sysData.SqlParameters.Clear()
        PubProc.sysData.QueryInterfacePara(sqlCmd, ds, "查询系统信息出错！")

        ' Only the first row is read, while the update below has no WHERE clause and so writes
        ' every row.
        txtSave.Text = ds.Tables(0).Rows(0).Item("savetime")
        txtCopy.Text = ds.Tables(0).Rows(0).Item("copytime")
        TxtLuJin.Text = ds.Tables(0).Rows(0).Item("copylujin")

        ' An empty stored path falls back to a bak folder under the executable's folder.
        If TxtLuJin.Text Is Nothing OrElse TxtLuJin.Text = "" Then
            TxtLuJin.Text = Application.StartupPath & "\bak\"
        End If
    End Sub

    Private Sub UpdateSaveTime()
        Dim sqlCmd As String, ds As System.Data.DataSet = Nothing, i As Integer = 0

        If Not IsNumeric(txtSave.Text) Or Not IsNumeric(txtCopy.Text) Then Exit Sub

        ' The ? placeholders are filled by position in the order added: save minutes, copy
        ' minutes, then path. Clearing first keeps parameters from earlier calls out.
        sqlCmd = "update systemInfo set savetime=? ,copytime=?,copylujin=? "
        PubProc.sysData.SqlParameters.Clear()
        PubProc.sysData.SqlParameters.Add(CInt(txtSave.Text))
        PubProc.sysData.SqlParameters.Add(CInt(txtCopy.Text))
        PubProc.sysData.SqlParameters.Add(TxtLuJin.Text)
        PubProc.sysData.ExecSQLPara(sqlCmd, True, "更新自动保存信息出错！")

    End Sub

    Private Sub BtnLuJin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLuJin.Click
        Dim FilePath As String
        Dim saveFileDlg As SaveFileDialog = New SaveFileDialog
        If IO.Directory.Exists(Me.TxtLuJin.Text) Then
            saveFileDlg.InitialDirectory = Me.TxtLuJin.Text
        End If
        saveFileDlg.Filter = "算量文件(*.sdf)|*.sdf"
        saveFileDlg.DefaultExt = "sdf"
        saveFileDlg.Title = "工程备份为"
        If saveFileDlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        FilePath = saveFileDlg.FileName
        ' Replace removes every ".sdf" in the path, not just the ending. For example,
        ' C:\b\proj.sdf becomes C:\b\proj.
        Dim DBName = saveFileDlg.FileName.Replace(".sdf", "")
        Me.TxtLuJin.Text = DBName
    End Sub
End Class
