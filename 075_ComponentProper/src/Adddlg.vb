''' <summary>
''' Shows the additional sizes whose pid equals qddeid in gridAdd when the dialog loads, and lets
''' the user edit them. On OK it writes each row's value back by id, then stores the first row as
''' name(value) in AddStr of the pub_cpt_item_detail record whose id is qddeid. Cancel closes
''' without writing anything. The caller must set qddeid before the dialog loads.
''' </summary>
Public Class Adddlg
    Public qddeid As Integer = 0
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Values are saved before AddStr is built, and both steps read the current grid contents.
        UpdateIns_cpt_item_detail_add()
        Updatepub_cpt_item_detail()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Adddlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loadins_cpt_item_detail_add()
    End Sub
    Private Sub Loadins_cpt_item_detail_add()
        Dim ds As DataSet = Nothing
        Dim strsql As String = "select id,name ,value from ins_cpt_item_detail_add where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qddeid, Nothing, Nothing, Nothing)
        ' If the query fails or finds nothing, the grid stays empty, so OK updates neither table.
        If Not g_db.QueryInterfacePara(strsql, ds, "查询构件附加尺寸出错！") Then Exit Sub
        If (ds.Tables(0).Rows.Count = 0) Then
            Return
        End If
        ' Every matching row is shown, one grid row per additional size.
        For Each dr As DataRow In ds.Tables(0).Rows
            gridAdd.Rows.Add(dr("id"), dr("name"), dr("value"))
        Next

    End Sub
    Private Sub UpdateIns_cpt_item_detail_add()
        Dim strUpdate As String
        strUpdate = "update ins_cpt_item_detail_add set value=?  where id=?"
        Dim row As Integer = 0
        For row = 0 To gridAdd.Rows.Count - 1
            g_db.SqlParameters.Clear()
            ' Column 2 holds the value and column 0 the id; text that CDbl cannot convert throws
            ' here.
            g_db.SqlParameters.Add(CDbl(gridAdd.Rows(row).Cells(2).Value), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(CInt(gridAdd.Rows(row).Cells(0).Value), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strUpdate, True, "", CommandType.Text)
        Next
    End Sub

    Private Sub Updatepub_cpt_item_detail()
        Dim sqlupdate As String = "update pub_cpt_item_detail set AddStr=?  where id=?"
        If gridAdd.Rows.Count = 0 Then Exit Sub
        g_db.SqlParameters.Clear()

        ' Only grid row 0 is used; name Width with value 30 gives Width(30).
        g_db.SqlParameters.Add(CStr(gridAdd.Rows(0).Cells(1).Value) & "(" & CStr(gridAdd.Rows(0).Cells(2).Value) & ")", Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qddeid, Nothing, Nothing, Nothing)
        If Not g_db.ExecSQLPara(sqlupdate, True, "修改计算项目附加尺寸", CommandType.Text) Then
            Exit Sub
        End If
    End Sub

End Class
