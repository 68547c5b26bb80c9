''' <summary>
''' Dialog that edits the code and name of one record chosen by m_id, where m_isZdy picks the
''' pub_cpt_zdy_union table over pub_cpt_qdde_union. The caller sets these fields before showing the
''' form, because Load reads them to fill the text boxes. OK copies the edited text into m_strNo and
''' m_strName and returns DialogResult OK.
''' </summary>
Public Class ModifyProFrm

    Public m_strNo As String = ""
    Public m_strName As String = ""
    Public m_id As Integer
    Public m_isZdy As Boolean

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' Trim is used only for the empty check, so the stored values keep any surrounding spaces.
        If txtNo.Text.Trim() = "" Then
            MsgBox("编码不能为空!", MsgBoxStyle.OkOnly, "提示")
            ' Load never sets m_strNo, so this restores the caller's value, which defaults to an
            ' empty string, not the loaded code.
            txtNo.Text = m_strNo
        ElseIf txtName.Text.Trim() = "" Then
            MsgBox("名称不能为空!", MsgBoxStyle.OkOnly, "提示")
            txtName.Text = m_strName
        Else
            ' With ShowDialog, setting DialogResult closes the form once this handler returns,
            ' after both fields below are copied.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            m_strNo = txtNo.Text
            m_strName = txtName.Text
        End If
    End Sub

    Private Sub GetCurrentQDNoAndName(id As Integer, isZdy As Boolean, ByRef strQdNo As String, ByRef strName As String)
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        If isZdy Then
            strSql = String.Format("select qd_no,qd_name from pub_cpt_zdy_union where id={0}", id)
        Else
            strSql = String.Format("select qd_no,qd_name from pub_cpt_qdde_union where id={0}", id)
        End If
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, "查询构件实例计算项目失败！")
        ' When nothing matches, the ByRef strings keep their empty starting values, so both boxes
        ' load blank.
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' If several rows share the id, the last row's values are kept.
        For Each row As DataRow In ds.Tables(0).Rows
            strQdNo = row.Item("qd_no")
            strName = row.Item("qd_name")
        Next
    End Sub

    Private Sub ModifyProFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim strQdNo As String = ""
        Dim strName As String = ""
        GetCurrentQDNoAndName(m_id, m_isZdy, strQdNo, strName)
        txtNo.Text = strQdNo
        txtName.Text = strName
    End Sub
End Class
