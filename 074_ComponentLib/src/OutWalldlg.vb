''' <summary>
''' Lets the user pick exterior wall face items by moving rows from an available grid (gridkxWall)
''' to a selected grid (gridxzWall), then on OK copies the selected rows into the shared list
''' OutWallDecoClass.OutWinfo. On load, the available grid is filled with pub_cpt_item rows whose
''' class typename is "外墙面", and each item's three properties are read from pub_cpt_item_property.
''' Both grids use the same six columns: id, name, description, then the 依附墙体, 附墙材质 and 依附基层 values.
''' Adding a row first passes through IsHaveIntOutWall, which rejects items that clash with ones
''' already selected, and moving a row in either direction copies its cells and then deletes it from
''' the source grid.
''' </summary>
Public Class OutWalldlg
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OutWinfo is emptied before the empty-grid check, so OK with nothing selected leaves the
        ' shared list empty and the dialog open.
        OutWallDecoClass.OutWinfo.Clear()
        If gridxzWall.Rows.Count = 0 Then
            MsgBox("请添加可选外墙到选中外墙中")
            Exit Sub
        End If
        ' Cells 0 to 5 are read in the same order in which BtnAdd_Click and LoadkxWall fill them.
        For i As Integer = 0 To gridxzWall.Rows.Count - 1
            Dim outwall As New outWallInfo
            outwall.id = gridxzWall.Rows(i).Cells(0).Value
            outwall.name = gridxzWall.Rows(i).Cells(1).Value
            outwall.decris = gridxzWall.Rows(i).Cells(2).Value
            outwall.yfqt = gridxzWall.Rows(i).Cells(3).Value
            outwall.yfcz = gridxzWall.Rows(i).Cells(4).Value
            outwall.yfjc = gridxzWall.Rows(i).Cells(5).Value
            OutWallDecoClass.OutWinfo.Add(outwall)
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        If gridkxWall.CurrentRow Is Nothing Then Return
        ' If the check reports a clash, the row stays where it is and no message is shown.
        If IsHaveIntOutWall(gridkxWall.CurrentRow.Cells(3).Value, gridkxWall.CurrentRow.Cells(4).Value, gridkxWall.CurrentRow.Cells(5).Value) Then Return
        Me.gridxzWall.Rows.Add(gridkxWall.CurrentRow.Cells(0).Value, _
                               gridkxWall.CurrentRow.Cells(1).Value, _
                               gridkxWall.CurrentRow.Cells(2).Value, _
                               gridkxWall.CurrentRow.Cells(3).Value, _
                               gridkxWall.CurrentRow.Cells(4).Value, _
                               gridkxWall.CurrentRow.Cells(5).Value)
        ' The row is removed only after it has been copied, so each item sits in exactly one grid.
        Me.gridkxWall.Rows.RemoveAt(gridkxWall.CurrentRow.Index)
    End Sub

    ''' <summary>
    ''' Returns True when the candidate clashes. Nothing is selected: no clash. Empty yfqt: clash.
    ''' "砼墙" or "砌筑墙": clash if a selected item has an empty wall type or the same three values.
    ''' "栏板": clash if any selected item is "栏板" or empty. Any other value leaves the If with no
    ''' Return, so the function returns False. For example, selected ("砼墙","A","B") against
    ''' candidate ("砼墙","A","C") gives no match, so the result is False and the row is added.
    ''' </summary>
    Private Function IsHaveIntOutWall(ByVal yfqt As String, ByVal yfcz As String, ByVal yfjc As String) As Boolean

        If gridxzWall.Rows.Count = 0 Then Return False

        If yfqt = "" Then Return True

        If yfqt = "砼墙" Or yfqt = "砌筑墙" Then
            Dim drpid As Integer
            Dim dryfqt, dryfcz, dryfjc As String
            For i As Integer = 0 To gridxzWall.Rows.Count - 1
                drpid = gridxzWall.Rows(i).Cells(0).Value
                dryfqt = ""
                dryfcz = ""
                dryfjc = ""
                ' The properties are read again from the database by id, not from the grid's cells
                ' 3 to 5.
                GetPubProper(drpid, dryfqt, dryfcz, dryfjc)
                If dryfqt = "" Then Return True
                If dryfqt = yfqt AndAlso dryfcz = yfcz AndAlso dryfjc = yfjc Then Return True
            Next
            Return False
        ElseIf yfqt = "栏板" Then
            Dim drpid As Integer
            Dim dryfqt, dryfcz, dryfjc As String
            For i As Integer = 0 To gridxzWall.Rows.Count - 1
                drpid = gridxzWall.Rows(i).Cells(0).Value
                dryfqt = ""
                dryfcz = ""
                dryfjc = ""
                GetPubProper(drpid, dryfqt, dryfcz, dryfjc)
                If dryfqt = "栏板" Or dryfqt = "" Then Return True
            Next
            Return False
        End If
    End Function

    Private Sub OutWalldlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadkxWall()
        ' The selected grid starts empty on each load. Earlier picks stay in OutWinfo only until
        ' OK rebuilds it.
        gridxzWall.Rows.Clear()
    End Sub

    Private Sub GetPubProper(ByVal pubid As Integer, ByRef yfqt As String, ByRef yfcz As String, ByRef yfjc As String)
        Dim ds As DataSet = Nothing
        yfjc = GetPubProperParam(pubid, "依附基层")
        yfcz = GetPubProperParam(pubid, "附墙材质")
        yfqt = GetPubProperParam(pubid, "依附墙体")
    End Sub
    Private Function GetPubProperParam(ByVal pubtype As Integer, ByVal Name As String) As String
        Dim ds As DataSet = Nothing
        Dim Strsql As String = "select value from pub_cpt_item_property where pid=? and  name =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubtype)
        g_db.SqlParameters.Add(Name)
        ' A failed query gives "", the same as a missing property, and IsHaveIntOutWall treats
        ' that as an empty wall type.
        If Not g_db.QueryInterfacePara(Strsql, ds, "查询公共属性参数出错！") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then ds.Dispose() : ds = Nothing : Return ""
        ' If several property rows match, only the first one is used.
        Return ds.Tables(0).Rows(0)("value")
    End Function

    Private Sub LoadkxWall()
        gridkxWall.Rows.Clear()
        Dim strSql As String
        strSql = Nothing
        Dim ds As DataSet = Nothing
        strSql = "select b.id,b.name,b.descript from pub_cpt_class a ,pub_cpt_item b  where a.typename=? and a.id=b.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add("外墙面")
        If Not g_db.QueryInterfacePara(strSql, ds, "查询构件实例不成功！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ' If the first row's id is DBNull, the whole list is skipped.
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return
        Dim yfqt, yfcz, yfjc As String
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            '取得属性
            yfqt = ""
            yfcz = ""
            yfjc = ""
            ' Each item costs three more queries, one per property.
            GetPubProper(ds.Tables(0).Rows(i)("id"), yfqt, yfcz, yfjc)
            gridkxWall.Rows.Add(CInt(ds.Tables(0).Rows(i)("id")), _
                             CStr(ds.Tables(0).Rows(i)("name")), _
                             CStr(ds.Tables(0).Rows(i)("descript")), _
                             yfqt, _
                             yfcz, _
                             yfjc)
        Next
    End Sub

    ''' <summary>
    ''' Moves only the current row back to the available grid, where it is added at the end rather
    ''' than at its old position. The move has no clash check.
    ''' </summary>
    Private Sub BtnDelAll_Click(sender As Object, e As EventArgs) Handles BtnDelAll.Click
        If gridxzWall.CurrentRow Is Nothing Then Return
        Me.gridkxWall.Rows.Add(gridxzWall.CurrentRow.Cells(0).Value, _
                               gridxzWall.CurrentRow.Cells(1).Value, _
                               gridxzWall.CurrentRow.Cells(2).Value, _
                               gridxzWall.CurrentRow.Cells(3).Value, _
                               gridxzWall.CurrentRow.Cells(4).Value, _
                               gridxzWall.CurrentRow.Cells(5).Value)
        Me.gridxzWall.Rows.RemoveAt(gridxzWall.CurrentRow.Index)
    End Sub

    Private Sub gridkxWall_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridkxWall.CellDoubleClick
        ' The handlers ignore their arguments and act on CurrentRow, so passing Nothing is enough
        ' here.
        BtnAdd_Click(Nothing, Nothing)
    End Sub

    Private Sub gridxzWall_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridxzWall.CellDoubleClick
        BtnDelAll_Click(Nothing, Nothing)
    End Sub
End Class
