''' <summary>
''' Edits the additional sizes (附加尺寸) of one bill row of a rule template: the rows of
''' sys_zdy_template_detail_add whose pid is qddeid. OK saves the values and writes them back to the bill row's
''' addstr as name(value) joined by commas, e.g. "L(100),H(200)". The owner (ApplyBillRuleFrm or ZdytemplateFrm)
''' gives the project database and the table suffix ("_AZ" for installation, none otherwise).
''' </summary>
Public Class Adddlg
    ''' <summary>2: the rows belong to the custom rule templates (sys_zdy_template_detail), the tables this dialog edits.</summary>
    Public IsSys As Integer = 0
    ''' <summary>The id of the sys_zdy_template_detail row whose additional sizes are edited.</summary>
    Public qddeid As Integer = 0

    Private g_db As SqlDB.DbClass
    Private tableKey As String = ""

    Private Sub Adddlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If TypeOf Owner Is ApplyBillRuleFrm Then
            g_db = DirectCast(Owner, ApplyBillRuleFrm).g_db
            If DirectCast(Owner, ApplyBillRuleFrm).tableKey = "_AZ" Then tableKey = "_AZ"
        ElseIf TypeOf Owner Is ZdytemplateFrm Then
            g_db = DirectCast(Owner, ZdytemplateFrm).g_db
            If DirectCast(Owner, ZdytemplateFrm).tableKey = "_AZ" Then tableKey = "_AZ"
        End If
        If g_db Is Nothing Then Return
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qddeid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara("select id,name,value from sys_zdy_template_detail_add" & tableKey & " where pid=? order by id", ds, "查询附加尺寸出错！") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            gridAdd.Rows.Add(row("id"), row("name"), row("value"))
        Next
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        gridAdd.EndEdit()
        If g_db IsNot Nothing AndAlso gridAdd.Rows.Count > 0 Then
            Dim addstr As String = ""
            For Each row As DataGridViewRow In gridAdd.Rows
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(row.Cells(2).Value), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(CInt(row.Cells(0).Value), Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(qddeid, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara("update sys_zdy_template_detail_add" & tableKey & " set value=? where id=? and pid=?", True, "修改附加尺寸出错！", CommandType.Text)
                If addstr <> "" Then addstr &= ","
                addstr &= CStr(row.Cells(1).Value) & "(" & CStr(row.Cells(2).Value) & ")"
            Next
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(qddeid, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara("update sys_zdy_template_detail" & tableKey & " set addstr=? where id=?", True, "修改计算项目附加尺寸出错！", CommandType.Text)
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
