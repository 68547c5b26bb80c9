''' <summary>
''' Lets the user pick a component item from a fixed class and validate layout inputs before the
''' caller reads the chosen id. On load, a database query fills the combo box with item names, while
''' typesCol stores each item's id under its row position as a string, so the combo's selected index
''' maps back to an id. OK runs the validation, copies the mapped id into pubid and closes with an
''' OK result. Cancel closes with a Cancel result. The radio buttons write a lay style of 1, 2 or 3
''' straight into AutoLoopGirderClass whenever they change, even if the dialog is later cancelled.
''' </summary>
Public Class AutoLayLoopGirderDlg
    ''' <summary>
    ''' Keys are "0", "1", … matching combo indexes; this holds only while both are filled together
    ''' in the same row order.
    ''' </summary>
    Dim typesCol As New Collection       '保存current类型和其名称
    Public pubid As Integer = 0

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not IsRightData() Then Exit Sub
        ' With no selection the index is -1, so key "-1" is missing and the dialog stays open
        ' without a message.
        If Not typesCol.Contains(CStr(cmbLoop.SelectedIndex)) Then Exit Sub
        pubid = CInt(typesCol(CStr(cmbLoop.SelectedIndex)))
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AutoLayLoopGirderDlg_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadLoopGirder()
    End Sub

    Private Sub LoadLoopGirder()
        typesCol.Clear()
        cmbLoop.Items.Clear()
        Dim rs As DataSet = Nothing
        Dim strSql As String = "select a.id,a.name from pub_cpt_item a,pub_cpt_class b where b.typename='圈梁' and b.id=a.pid"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.QueryInterfacePara(strSql, rs, "")
        ' An empty result leaves the combo empty, so OK can never succeed.
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            typesCol.Add(rs.Tables(0).Rows(i).Item("id"), CStr(i))
            cmbLoop.Items.Add(rs.Tables(0).Rows(i).Item("name"))
        Next
        If cmbLoop.Items.Count > 0 Then cmbLoop.SelectedIndex = 0
    End Sub

    Private Function IsRightData() As Boolean
        If IsNumeric(cmbPly1.Text) AndAlso IsNumeric(cmbPly2.Text) Then
            ' Start 240 and end 180 is rejected, but equal values pass.
            If CInt(cmbPly1.Text) > CInt(cmbPly2.Text) Then
                MsgBox("起始厚度大于终止厚度", MsgBoxStyle.Information, "算量")
                Return False
            End If
        Else
            MsgBox("输入不合法", MsgBoxStyle.Information, "算量")
            Return False
        End If

        If IsNumeric(txt1.Text) AndAlso IsNumeric(txt2.Text) AndAlso IsNumeric(txt3.Text) Then

        Else
            MsgBox("输入不合法", MsgBoxStyle.Information, "算量")
            Return False
        End If
        Return True
    End Function

    Private Sub RadioBtn1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioBtn1.CheckedChanged
        AutoLoopGirderClass.LayStyle = 1
    End Sub

    Private Sub RadioBtn2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioBtn2.CheckedChanged
        AutoLoopGirderClass.LayStyle = 2
    End Sub

    Private Sub RadioBtn3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioBtn3.CheckedChanged
        AutoLoopGirderClass.LayStyle = 3
    End Sub
End Class
