''' <summary>
''' Imports the 清单库 and 定额库 .mdb files whose paths are chosen here, passing both paths to
''' CalRuleClass.LoadQDKDEK. On load, the mode read from prj_project through g_db sets which inputs
''' can be used. Mode 0 enables both pickers, and any other value except -1 disables the 清单库 picker.
''' A failed query or no rows returns -1, which leaves the designer state unchanged. Each browse
''' button opens a file dialog in a folder under the startup path, creating the folder if it is
''' absent, and fills its text box unless cancelled. OK runs the import under a marquee progress
''' that is ended in Finally, so an exception skips the success message and the OK result.
''' </summary>
Public Class qddeEnterDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        '创建一个带Marquee的进度条 
        Dim Prog As New Func.MarqueeProgressClass
        Prog.StartProgress("正在导入...")
        Try
            Dim LoadDateClass As New Func.CalRuleClass
            LoadDateClass.LoadQDKDEK(txtqdk.Text, txtdek.Text)
        Finally

            '在结束前请确保将进度显示类结束，以省掉一个Timer，否则务必请将类Save为一个局部变量，并在不用时Dispose掉该类
            Prog.EndProgress()
        End Try
        '在结束前请确保将进度显示类结束，以省掉一个Timer，否则务必请将类Save为一个局部变量，并在不用时Dispose掉该类
        Prog.EndProgress()
        MsgBox("导入成功！")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
       
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Btnqdk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnqdk.Click

        Using dlg As New OpenFileDialog
        Dim path As String
        path = Application.StartupPath & "\清单库"
        If System.IO.Directory.Exists(path) = False Then
            '建立工程文件夹
            System.IO.Directory.CreateDirectory(path)
        End If

        dlg.Filter = "算量文件(*.mdb)|*.mdb"
        dlg.InitialDirectory = path
        dlg.DefaultExt = "mdb"
        dlg.Title = "清单库"
        Dim result As DialogResult = dlg.ShowDialog
        If result = Windows.Forms.DialogResult.Cancel Then


            Exit Sub
        End If

        Me.txtqdk.Text = dlg.FileName
        End Using

        
    End Sub

    Private Sub Btndek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndek.Click

        Using dlg As New OpenFileDialog
        Dim path As String
        path = Application.StartupPath & "\定额库"
        If System.IO.Directory.Exists(path) = False Then
            '建立工程文件夹
            System.IO.Directory.CreateDirectory(path)
        End If

        dlg.Filter = "算量文件(*.mdb)|*.mdb"
        dlg.InitialDirectory = path
        dlg.DefaultExt = "mdb"
        dlg.Title = "定额库"
        Dim result As DialogResult = dlg.ShowDialog
        If result = Windows.Forms.DialogResult.Cancel Then


            Exit Sub
        End If

        Me.txtdek.Text = dlg.FileName
        End Using


    End Sub

    Private Sub qddeEnterDlg_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim nMode As Integer
        nMode = GetProInfoCaleMode()
        If nMode = -1 Then
            Exit Sub
        ElseIf nMode = 0 Then
            txtqdk.Enabled = True
            Btnqdk.Enabled = True
            txtdek.Enabled = True
            Btndek.Enabled = True
        Else
            txtqdk.Enabled = False
            Btnqdk.Enabled = False
            txtdek.Enabled = True
            Btndek.Enabled = True
        End If
    End Sub

    '获取计算模式 0标准  1北上广 不能使用排序 因为各版本数据库不同序号不同
    Private Function GetProInfoCaleMode() As Integer
        Dim strSql As String
        Dim ds As DataSet
        '获取算量模式
        strSql = "select mode from prj_project"

        ds = New DataSet
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "查询当前工程算量模式出错！") = False Then
            Return -1
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Return -1
        End If

        Return ds.Tables(0).Rows(0).Item(0)


    End Function

End Class
