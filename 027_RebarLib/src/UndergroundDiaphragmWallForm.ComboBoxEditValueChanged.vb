' Handles edits to the underground diaphragm wall form's combo boxes. It keeps their recent-value
' lists, the rebar tables behind two grids and the rebar group records in step with the element
' chosen in TreeView1. When focus leaves either count combo, the count is checked and stored rows
' numbered above it are deleted. The grid is then rebuilt from stored rows, then from rows already
' in the grid, then from defaults, and only the defaults are also inserted. The shared
' value-changed handler records each accepted value as a rebar group row and as a property value
' of the selected element. OldValue is shared state: the value-changed handler sets it and the
' leave handlers restore it on bad input.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RegexLib
Imports SqlDbOperating
Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements IBExcutePro

    ''' <summary>
    ''' Runs when focus leaves the ACL count combo. The number typed is the row count wanted for the
    ''' element whose id is in the selected tree node's Tag, and GridControl_CZFBJ ends up with
    ''' exactly that many rows.
    ''' </summary>
    Private Sub ComboBoxEdit_CZJLX_Leave(sender As DevExpress.XtraEditors.ComboBoxEdit, e As System.EventArgs)
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Nothing text only reloads the panel, and nothing is written to the database.
        If TreeView1.SelectedNode IsNot Nothing AndAlso ComboBoxEdit_CZJLX.Text Is Nothing Then
            LoadUnderWallPanel()
        ElseIf ComboBoxEdit_CZJLX.Text <> "" AndAlso Not RegexClass.VerifyInput(ComboBoxEdit_CZJLX.Text) OrElse ComboBoxEdit_CZJLX.Text = "" Then
            ComboBoxEdit_CZJLX.Text = OldValue
            MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
            AddItems(sender)
            Exit Sub
        Else
            ' ListCZJLX acts as a fixed-length recent list: a new value pushes out the oldest
            ' entry at index 0, and the drop-down is rebuilt from the list, so its length does not
            ' grow here.
            If Not ListCZJLX.Contains(ComboBoxEdit_CZJLX.Text) Then
                ListCZJLX.Remove(ListCZJLX(0))
                ListCZJLX.Add(ComboBoxEdit_CZJLX.Text)
                ComboBoxEdit_CZJLX.Properties.Items.Clear()
                For Each item In ListCZJLX
                    ComboBoxEdit_CZJLX.Properties.Items.Add(item)
                Next
            End If
            Dim elem As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))
            Dim sql As String = "select * from rebar_getRebarElementAcl where hostElementId=" & elem.Id.ToString & ""
            Dim ds As New DataSet
            g_db.QueryInterfacePara(sql, ds)
            Dim dr As DataRow
            ' Rows numbered above the new count are deleted first; for example, stored AclNumbers
            ' 1 to 5 with a count of 3 leave 1 to 3.
            If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
                For Each dr In ds.Tables(0).Rows
                    If CInt(dr.Item("AclNumber")) > CInt(ComboBoxEdit_CZJLX.Text) Then
                        sql = "delete from rebar_getRebarElementAcl where hostElementId=@hostElementId and AclNumber=@AclNumber"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(elem.Id.ToString)
                        g_db.SqlParameters.Add(dr.Item("AclNumber").ToString)
                        g_db.ExecSQLPara(sql)
                    End If
                Next
            End If
            ' The requery is in ascending order so that row i of the result fills table position
            ' i, keeping the number stored in that row.
            sql = "select * from rebar_getRebarElementAcl where hostElementId=@hostElementId order by AclNumber asc"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(elem.Id.ToString)
            ds = New DataSet
            g_db.QueryInterfacePara(sql, ds)

            Dim datatab As New DataTable
            datatab.Columns.Add("AclNumber")
            datatab.Columns.Add("Diameter")
            datatab.Columns.Add("RebarSpacing")
            datatab.Columns.Add("UpLongitudinalDistance")
            datatab.Columns.Add("DownLongitudinalDistance")

            ' Each position is filled from the stored row at the same index if there is one,
            ' otherwise from the grid's current row at that index, otherwise from defaults. Only
            ' the default case writes to the database, so rows copied from the grid are not saved
            ' here.
            For i As Integer = 0 To CInt(ComboBoxEdit_CZJLX.Text) - 1
                Dim rowData As DataRow = datatab.NewRow()
                If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 AndAlso (i + 1) <= ds.Tables(0).Rows.Count Then
                    dr = ds.Tables(0).Rows(i)
                    rowData(0) = dr.Item("AclNumber")
                    rowData(1) = dr.Item("Diameter")
                    rowData(2) = dr.Item("RebarSpacing")
                    rowData(3) = dr.Item("UpLongitudinalDistance")
                    rowData(4) = dr.Item("DownLongitudinalDistance")
                Else
                    Dim dat As DataTable = CType(GridControl_CZFBJ.DataSource, DataTable)
                    rowData(0) = i + 1
                    ' Columns 1 to 4 of the old grid table are read by position, so that table
                    ' must keep the same column order as datatab.
                    If dat IsNot Nothing AndAlso i < dat.Rows.Count Then
                        Dim diwarow As DataRow = dat.Rows(i)
                        rowData(1) = diwarow.Item(1).ToString
                        rowData(2) = diwarow.Item(2).ToString
                        rowData(3) = diwarow.Item(3).ToString
                        rowData(4) = diwarow.Item(4).ToString
                    Else
                        '默认值
                        rowData(1) = "DB12"
                        rowData(2) = "@200"
                        ' The default upper distance grows by 50 per row, so positions 4 and 5 (i
                        ' = 3 and 4) get 200 and 250. rowData(4) is never set here, so its DBNull
                        ' turns into an empty string when passed below.
                        rowData(3) = (i + 1) * 50
                        sql = "insert into rebar_getRebarElementAcl(hostElementId,AclNumber,AclPosition,RebarSpacing,Diameter,UpLongitudinalDistance,DownLongitudinalDistance)values(@hostElementId,@AclNumber,@AclPosition,@RebarSpacing,@Diameter,@UpLongitudinalDistance,@DownLongitudinalDistance)"
                        ' Values are added without names, in the same order as the placeholders in
                        ' the statement, so the two must be changed together.
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(elem.Id.ToString)
                        g_db.SqlParameters.Add((i + 1).ToString)
                        g_db.SqlParameters.Add("")
                        g_db.SqlParameters.Add(rowData(2).ToString)
                        g_db.SqlParameters.Add(rowData(1).ToString)
                        g_db.SqlParameters.Add(rowData(3).ToString)
                        g_db.SqlParameters.Add(rowData(4).ToString)
                        g_db.ExecSQLPara(sql)
                    End If
                End If
                datatab.Rows.Add(rowData)
            Next
            ' The grid source is set after LoadUnderWallPanel, so the table built here is what
            ' this handler leaves in the grid.
            LoadUnderWallPanel()
            GridControl_CZFBJ.DataSource = datatab
        End If
    End Sub

    ''' <summary>
    ''' Follows the ACL handler's flow for the connection point rows of rebar_getRebarElementDs and
    ''' GridControl_LJ. The differences are that Nothing text just exits and the panel is not
    ''' reloaded.
    ''' </summary>
    Private Sub ComboBoxEdit_LJDS_Leave(sender As DevExpress.XtraEditors.ComboBoxEdit, e As System.EventArgs)
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        If TreeView1.SelectedNode IsNot Nothing AndAlso ComboBoxEdit_LJDS.Text Is Nothing Then
            Exit Sub
        ElseIf ComboBoxEdit_LJDS.Text <> "" AndAlso Not RegexClass.VerifyInput(ComboBoxEdit_LJDS.Text) OrElse ComboBoxEdit_LJDS.Text = "" Then
            ComboBoxEdit_LJDS.Text = OldValue
            MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
            AddItems(sender)
            Exit Sub
        Else
            If Not ListLJDS.Contains(ComboBoxEdit_LJDS.Text) Then
                ListLJDS.Remove(ListLJDS(0))
                ListLJDS.Add(ComboBoxEdit_LJDS.Text)
                ComboBoxEdit_LJDS.Properties.Items.Clear()
                For Each item In ListLJDS
                    ComboBoxEdit_LJDS.Properties.Items.Add(item)
                Next
            End If

            Dim elem As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))
            Dim sql As String = "select * from rebar_getRebarElementDs where hostElementId=" & elem.Id.ToString & ""
            Dim ds As New DataSet
            g_db.QueryInterfacePara(sql, ds)
            Dim dr As DataRow
            If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
                For Each dr In ds.Tables(0).Rows
                    If CInt(dr.Item("DsNumber")) > CInt(ComboBoxEdit_LJDS.Text) Then
                        ' This delete puts the ids into the SQL text instead of adding parameters.
                        sql = "delete from rebar_getRebarElementDs where hostElementId=" & elem.Id.ToString & " and DsNumber=" & dr.Item("DsNumber").ToString() & ""
                        g_db.ExecSQLPara(sql)
                    End If
                Next
            End If


            sql = "select * from rebar_getRebarElementDs where hostElementId=" & elem.Id.ToString & "  order by DsNumber asc"
            ds = New DataSet
            g_db.QueryInterfacePara(sql, ds)

            Dim datatab As New DataTable
            datatab.Columns.Add("DsNumber")
            datatab.Columns.Add("AclNumber")
            datatab.Columns.Add("RebarSpacing")
            datatab.Columns.Add("Diameter")


            ' Uses the same three-way fill as above, with four columns. A default row leaves
            ' AclNumber unset and stores an empty string for it, with spacing @500 and diameter
            ' DB12.
            For i As Integer = 0 To CInt(ComboBoxEdit_LJDS.Text) - 1
                Dim rowData As DataRow = datatab.NewRow()
                If ds IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 AndAlso (i + 1) <= ds.Tables(0).Rows.Count Then
                    dr = ds.Tables(0).Rows(i)
                    rowData(0) = dr.Item("DsNumber")
                    rowData(1) = dr.Item("AclNumber")
                    rowData(2) = dr.Item("RebarSpacing")
                    rowData(3) = dr.Item("Diameter")
                Else
                    Dim dat As DataTable = CType(GridControl_LJ.DataSource, DataTable)
                    rowData(0) = i + 1
                    If dat IsNot Nothing AndAlso i < dat.Rows.Count Then
                        Dim diwarow As DataRow = dat.Rows(i)
                        rowData(1) = diwarow.Item(1).ToString
                        rowData(2) = diwarow.Item(2).ToString
                        rowData(3) = diwarow.Item(3).ToString
                    Else
                        '默认值
                        rowData(2) = "@500"
                        rowData(3) = "DB12"
                        sql = "insert into rebar_getRebarElementDs(hostElementId,DsNumber,AclNumber,RebarSpacing,Diameter)values(@hostElementId,@DsNumber,@AclNumber,@RebarSpacing,@Diameter)"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(elem.Id.ToString)
                        g_db.SqlParameters.Add((i + 1).ToString)
                        g_db.SqlParameters.Add("")
                        g_db.SqlParameters.Add("@500")
                        g_db.SqlParameters.Add("DB12")
                        g_db.ExecSQLPara(sql)
                    End If
                End If
                datatab.Rows.Add(rowData)
            Next
            GridControl_LJ.DataSource = datatab
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for six combo boxes, told apart by sender.Name. It does nothing while CSH is
    ''' True, when no tree node is selected, or when the text equals OldValue.
    ''' </summary>
    Private Sub ComboBoxEditValueChanged(sender As DevExpress.XtraEditors.ComboBoxEdit, e As System.EventArgs)
        Dim NewValue As String = sender.Text
        If TreeView1.SelectedNode Is Nothing OrElse CSH = True OrElse OldValue = NewValue Then
            Exit Sub
        End If
        Dim ids As String = CStr(TreeView1.SelectedNode.Tag)
        Dim rebarid As String = ""
        Dim strPtarray As String = ""
        ' Each case picks the rebarId key stored in the group row and the property name passed to
        ' SqlRebarData. Only the three count combos are checked as positive integers, and a name
        ' outside these cases leaves both strings empty but still reaches the insert.
        Select Case sender.Name
            Case "ComboBoxEdit_LJDS"
                If RegexClass.CheckValue("PositiveInteger", NewValue) = False Then
                    sender.Text = OldValue
                    MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
                rebarid = "DsNumber"
                strPtarray = "连接点数"
            Case "ComboBoxEdit_CZJLX"
                If RegexClass.CheckValue("PositiveInteger", NewValue) = False Then
                    sender.Text = OldValue
                    MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
                rebarid = "AclNumber"
                strPtarray = "层长加腋筋"
            Case "ComboBoxEdit_KTDL"
                If RegexClass.CheckValue("PositiveInteger", NewValue) = False Then
                    sender.Text = OldValue
                    MsgBox("请输入正整数！", MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
                rebarid = "ConnectRebarCount"
                strPtarray = "塔筋道数"
            Case "ComboBoxEdit_CZJLY"
                rebarid = "AclNumberDirection"
                strPtarray = "层长加腋筋单侧"
            Case "ComboBoxEdit_CZGJFS"
                rebarid = "ConnectionDirection"
                strPtarray = "层长筋连接方式"
            Case "ComboBoxEdit_SUKFS"
                rebarid = "水平筋狗腿入墙长设置"
                strPtarray = "水平筋狗腿入墙长设置"
        End Select

        ' GetTableNextID supplies the id for the new cpt_rebarGroup row. The new value goes into
        ' ptarray, singleBar is stored empty, and rebarLayout, groupNumber and both dismantle
        ' flags are fixed at 3, 1, 0 and 0.
        Dim idss As Integer = DBOperationClass.GetTableNextID("cpt_rebarGroup")
        Dim ptarray As String = ""
        Dim rebarName As String = "地下连续墙"
        Dim sgl As String = "insert into cpt_rebarGroup(id,ptarray,singleBar,categoryName,rebarId,rebarLayout,groupNumber,isStartDismantle,isEndDismantle) values(@id,@ptarray,@singleBar,@categoryName,@rebarId,3,1,0,0)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(idss.ToString)
        g_db.SqlParameters.Add(NewValue)
        g_db.SqlParameters.Add(ptarray)
        g_db.SqlParameters.Add(rebarName)
        g_db.SqlParameters.Add(rebarid)
        g_db.ExecSQLPara(sgl, True, "插入钢筋组", CommandType.Text)
        ' The same value is also written as a property of the selected element, whose id is the
        ' tree node's Tag.
        SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(CInt(ids), strPtarray, NewValue)

        Select Case sender.Name
            ' Only the connection-method and horizontal-bar length combos reload the basic
            ' settings page.
            Case "ComboBoxEdit_CZGJFS", "ComboBoxEdit_SUKFS"
                LoadPage_JBSZ()
            Case Else

        End Select
        ' OldValue is updated last, so a rejected or skipped value leaves the previous one in
        ' place for the leave handlers to restore.
        OldValue = sender.Text
    End Sub

    ''' <summary>
    ''' Keeps the drop-down at five entries or fewer. With five present, the oldest is dropped
    ''' before the current text is added, if that text is non-empty and not already listed. Because
    ''' the drop happens even when the text is already listed, the list can shrink to four.
    ''' </summary>
    Private Sub AddItems(ByRef sender As DevExpress.XtraEditors.ComboBoxEdit)
        If sender Is Nothing Then
            Exit Sub
        End If
        If sender.Properties.Items.Count >= 5 Then
            sender.Properties.Items.RemoveAt(0)
        End If
        If sender.Text.ToString() <> "" AndAlso Not sender.Properties.Items.Contains(sender.Text.ToString()) Then
            sender.Properties.Items.Add(sender.Text.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Applies the same rule to a repository combo item, using NewValue in place of an editor's
    ''' text.
    ''' </summary>
    Private Sub AddItems(ByVal sender As DevExpress.XtraEditors.Repository.RepositoryItemComboBox, ByVal NewValue As String)
        If sender Is Nothing Then
            Exit Sub
        End If
        If sender.Items.Count >= 5 Then
            sender.Items.RemoveAt(0)
        End If
        If NewValue <> "" AndAlso Not sender.Items.Contains(NewValue) Then
            sender.Items.Add(NewValue)
        End If
    End Sub
    ''' <summary>
    ''' Turns a range written with a dash into an ascending pair, each formatted to three decimals
    ''' and joined by 至. Any other input comes back with only its range dashes changed.
    ''' </summary>
    Private Function GetNewValue(OldValue As String) As String
        Dim IsZ As Boolean = False
        Dim chartemp As Char() = OldValue.ToArray()
        Dim GetString As String = ""
        Dim GetVlues As String()
        ' IsZ records whether the previous character was a digit. A dash right after a digit
        ' becomes the split mark ~, while a dash anywhere else stays as a minus sign.
        For i As Integer = 0 To chartemp.Count - 1
            If IsNumeric(chartemp(i)) Then
                IsZ = True
            ElseIf chartemp(i) = "-" AndAlso IsZ = True Then
                chartemp(i) = "~"c
                IsZ = False
            Else
                IsZ = False
            End If
            GetString = GetString & chartemp(i)
        Next
        GetVlues = GetString.Split("~"c)
        ' With a dot decimal separator, "10-2" becomes "10~2", and the parts are swapped so the
        ' smaller comes first, giving 2.000至10.000. "1--2" gives parts 1 and -2, so -2.000至1.000.
        ' Three parts, as in "1-2-3", return "1~2~3".
        If GetVlues.Count = 2 AndAlso IsNumeric(GetVlues(0)) AndAlso IsNumeric(GetVlues(1)) Then
            Dim news As String = ""
            Dim mode As String = ""
            If CDbl(GetVlues(0)) > CDbl(GetVlues(1)) Then
                news = FormatNumber(GetVlues(1), 3, TriState.True)
                mode = FormatNumber(GetVlues(0), 3, TriState.True)
            Else
                news = FormatNumber(GetVlues(0), 3, TriState.True)
                mode = FormatNumber(GetVlues(1), 3, TriState.True)
            End If
            GetString = news & "至" & mode
        End If
        Return GetString
    End Function

End Class
