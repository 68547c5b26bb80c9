' Edits calculation-rule files (.mdb databases opened through the OLE DB provider) for the
' components listed in MainDB. A four-level tree picks a count item: type, class and component
' come from MainDB, and the count items come from the loaded rule file. The chosen item's formula,
' condition, second condition and add-floor flag are then edited in the form. Choosing a file in
' cmbRule rebinds Olecmd and runs LoadMdb, which copies the file's tables into paramCol, so most
' other methods need a file loaded first. Edits that pass IsRighteCaleRule, IsRightCalCondition or
' IsRightCalCondition2 replace entries in paramCol and record their key in DataChangedParamCol,
' which CalRuleParamClass.Save receives; AppProj instead copies all of paramCol into the project
' database. Buttons and the right-hand tree insert text at the caret of whichever box txtFlag
' names.
Imports System.Data.OleDb
Imports SqlDB
Imports System.IO
Imports CadLib
Imports ComponentLib

Public Class CalcRule
    ''' <summary>
    ''' Set by the caller before the form loads. Load appends it to LabProName, and LoadCalRule
    ''' preselects the rule file whose file name equals it. IsSameRuleType compares against it, and
    ''' an empty value accepts any file.
    ''' </summary>
    Public curProRuleName As String = ""
    ''' <summary>
    ''' Set by the MouseDown handlers of the three boxes and read by every insert button, so inserts
    ''' go to the last box pressed with the mouse; moving into a box with the keyboard does not
    ''' change it.
    ''' </summary>
    Dim txtFlag As Int32 = 1 '=1 txtcalRule ,=2 txtcondition,=3 txtcondition2
    Dim txtInsertIndex As Int32 = 0
    ''' <summary>
    ''' Opened on MainDB at load and reopened inside LoadMdb. The tree queries, LoadCalItem,
    ''' LoadCountItem and Entermbd all go through whichever instance is current.
    ''' </summary>
    Dim maindb As DbClass
    Dim Ischeck As Boolean = False
    ''' <summary>
    ''' Rebuilt by LoadMdb from the open rule file, keyed by table name with a Collection as each
    ''' value. The three rule-text tables and sys_cpt_count_proper are keyed by pid, which the
    ''' editors look up with a count item id. sys_cpt_count instead holds one inner Collection per
    ''' component pid, keyed by item id.
    ''' </summary>
    Dim paramCol As Collection
    ''' <summary>
    ''' Keyed by table name; each value is a Collection of pids whose entries in paramCol were
    ''' replaced, added or removed, and a pid appears once per table however often it is edited.
    ''' Save receives it together with paramCol, and a non-zero count triggers the save prompts when
    ''' the file changes or the form closes.
    ''' </summary>
    Dim DataChangedParamCol As New Collection
    ''' <summary>
    ''' Rows of pub_cpt_countrule_Proper grouped under their pid as a string key, each group keyed
    ''' by item id. Group "0" supplies the entries GetCalCountItem adds for every component. It
    ''' stays Nothing when the table is empty, and that switches off name checking in
    ''' IsRighteCaleRule.
    ''' </summary>
    Dim CalItemCol As Collection
    ''' <summary>
    ''' Component id of the count item last opened by double-click; GetCalCountItem uses it to
    ''' choose which CalItemCol group of names a formula may use.
    ''' </summary>
    Dim grahpyid As Int32 = 0
    ''' <summary>
    ''' Bound to a connection on the current rule file by cmbruletype_SelectedIndexChanged and
    ''' replaced there on each file change. The private QueryInterfacePara and ExecSQLPara reuse it,
    ''' so they work only after a file has been selected.
    ''' </summary>
    Dim Olecmd As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' Seeded from GetCountMaxId when a file loads and advanced by GetZDYCountNextId for every item
    ''' the add button creates.
    ''' </summary>
    Dim countMaxId As Int32 = 0
    ''' <summary>
    ''' Path of the rule file whose tables are in paramCol. The selection handler saves pending
    ''' edits to this path before overwriting it with the newly selected file.
    ''' </summary>
    Dim ruledbname As String = "" 'mbd规则文件名称
    ''' <summary>
    ''' Ids of the count items of the component last expanded, keyed by item name;
    ''' IsRightCalCondition2 accepts only these names. Add raises on a repeated key, and Collection
    ''' keys ignore case, so names within one component must differ.
    ''' </summary>
    Dim CalcItems As New Collection
    ''' <summary>
    ''' Runs sql on the shared Olecmd and hands back a new DataSet through ds; a DataSet passed in
    ''' is replaced rather than filled.
    ''' </summary>
    Private Sub QueryInterfacePara(ByVal sql As String, ByRef ds As DataSet)
        Dim da As OleDbDataAdapter
        Olecmd.CommandText = sql
        da = New OleDbDataAdapter(Olecmd)
        ds = New DataSet
        da.Fill(ds)
    End Sub

    ''' <summary>
    ''' Executes sql on the shared Olecmd. Parameters already attached to Olecmd stay in place, so
    ''' callers clear them first when the statement has none.
    ''' </summary>
    Private Sub ExecSQLPara(ByVal sql As String)
        Olecmd.CommandText = sql
        Olecmd.ExecuteNonQuery()
    End Sub

    '打开窗体加载树图
    Private Sub CalcRule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appends rather than assigns, so the label keeps its designer text as a prefix.
        LabProName.Text = LabProName.Text & curProRuleName
        maindb = New DbClass
        ' Opened here so that LoadClassType and LoadCalItem below can query it.
        maindb.DbLogin(SysPath & "\data\default\\MainDB.sdf", "<db-password>")

        ' Load order: the tree roots and CalItemCol come from MainDB first. LoadCalRule then
        ' selects a rule file, and that selection raises cmbRule's SelectedIndexChanged, which
        ' fills paramCol through LoadMdb.
        LoadClassType(maindb)
        LoadCalItem()
        '加载计算规则
        Dim loaddir As String
        loaddir = Application.StartupPath & "\计算规则"
        LoadCalRule(loaddir)

    End Sub

    '加载项目类型
    Private Sub LoadClassType(ByVal db As DbClass)
        ' If the query fails, the method returns and the existing tree is left as it was.
        Dim sql As String = "select cpttype,id from pub_cpt_type"
        Dim ds As DataSet = Nothing
        Dim i As Int32
        Dim node As TreeNode
        Dim b As Boolean = db.QueryInterfacePara(sql, ds, "")
        If b = False Then
            Exit Sub
        End If
        TreeViewsCalCount.Nodes.Clear()
        For i = 0 To ds.Tables(0).Rows.Count - 1
            node = New TreeNode()
            node.Text = ds.Tables(0).Rows(i)("cpttype")
            ' Tag holds the id as Int32 for parameter binding and Name holds it as text; later
            ' code reads both forms, for example Parent.Name in the double-click and delete
            ' handlers.
            node.Tag = CInt(ds.Tables(0).Rows(i)("id"))
            node.Name = ds.Tables(0).Rows(i)("id")
            TreeViewsCalCount.Nodes.Add(node)
            ' The blank child only makes the node expandable; a click on the node runs
            ' LoadClassName, which clears it and adds the real classes.
            node.Nodes.Add("")
        Next
    End Sub


    '加载项目分类
    Private Sub LoadClassName(ByVal node As TreeNode, ByVal db As DbClass)
        ' Children are cleared before the query, so a class row set that comes back empty leaves
        ' the node with no children at all. LoadGraphy differs: there the blank child stays in
        ' that case.
        If node Is Nothing Then Exit Sub
        node.Nodes.Clear()
        Dim sql As String = "select id,typename from pub_cpt_class where pid=?"
        db.SqlParameters.Clear()
        ' Positional binding: the single value fills the one ? in sql and is taken from the node's
        ' integer Tag.
        db.SqlParameters.Add(CInt(node.Tag), Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        db.QueryInterfacePara(sql, ds, "")
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            Dim tnode As TreeNode
            tnode = New TreeNode()
            tnode.Text = ds.Tables(0).Rows(i)("typename")
            tnode.Tag = CInt(ds.Tables(0).Rows(i)("id"))
            tnode.Name = ds.Tables(0).Rows(i)("id")
            node.Nodes.Add(tnode)
            tnode.Nodes.Add("")
        Next
    End Sub
    '加载构件
    Private Sub LoadGraphy(ByRef node As TreeNode, ByVal db As DbClass)
        ' Called for a level-1 node. The components it adds become level-2 nodes, whose Tag is the
        ' component id that LoadCalCount, LoadCountItem and the add button use as pid.
        If node Is Nothing Then Exit Sub
        Dim ds As DataSet = Nothing
        Dim typeid As Int32 = CInt(node.Tag)
        ds = Nothing
        Dim sql As String = "select id,name from pub_cpt_graphy where pid=?"

        db.SqlParameters.Clear()
        db.SqlParameters.Add(typeid, Nothing, Nothing, Nothing)
        db.QueryInterfacePara(sql, ds, "")
        ' Returns before clearing, so a class without components keeps its blank placeholder
        ' child.
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        node.Nodes.Clear()
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            Dim tnode As TreeNode
            tnode = New TreeNode()
            tnode.Text = ds.Tables(0).Rows(i)("name")
            tnode.Tag = CInt(ds.Tables(0).Rows(i)("id"))
            tnode.Name = ds.Tables(0).Rows(i)("id")
            node.Nodes.Add(tnode)
            tnode.Nodes.Add("")
        Next
    End Sub
    '加载项目倒库
    Private Sub LoadCalItem()
        ' Builds CalItemCol. For rows (id 5, pid 12), (id 6, pid 12) and (id 7, pid 0), the result
        ' is group "12" holding items 5 and 6 and group "0" holding item 7. A repeated id within
        ' one pid makes Add raise.
        Dim ds As DataSet = Nothing
        Dim sql As String = "select * from pub_cpt_countrule_Proper "
        maindb.SqlParameters.Clear()
        maindb.QueryInterfacePara(sql, ds, "")
        ' On an empty table CalItemCol is never created and stays Nothing.
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim ItemCol As Collection = Nothing
        CalItemCol = New Collection
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            Dim item As New pub_cpt_countrule_Proper
            item.id = CInt(ds.Tables(0).Rows(i)("id"))
            item.pid = CInt(ds.Tables(0).Rows(i)("pid"))
            item.name = CStr(ds.Tables(0).Rows(i)("name"))
            item.defValue = CStr(ds.Tables(0).Rows(i)("defvalue"))

            If CalItemCol.Contains(CStr(ds.Tables(0).Rows(i)("pid"))) Then
                ItemCol = CalItemCol.Item(CStr(ds.Tables(0).Rows(i)("pid")))
            Else
                ItemCol = New Collection
                CalItemCol.Add(ItemCol, CStr(ds.Tables(0).Rows(i)("pid")))

            End If
            ItemCol.Add(item, CStr(item.id))
        Next
    End Sub
    '打开数据 所有数据
    Private Sub LoadMdb(ByVal dbname As String)
        ' Replaces paramCol with a fresh copy of five tables from the rule file at dbname. It uses
        ' its own connection, which the Finally block disposes even when a read fails. Each
        ' table's Collection is registered in paramCol before its rows are added.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim Sql As String
        Dim tableCol As Collection
        Dim x As Int32
        Sql = ""
        cn = New OleDbConnection
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & dbname
        cn.Open()
        cmd = New OleDbCommand
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.Text
        cmd.Connection = cn
        Try
        ' paramCol is replaced here, so a failure part way through leaves it holding only the
        ' tables read so far.
        paramCol = New Collection
        Sql = "select * from sys_cpt_Default_countrule"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection
        paramCol.Add(tableCol, "sys_cpt_Default_countrule")
        ' One entry per pid; a second row with the same pid makes Add raise.
        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_Default_countrule
            defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
            defaultrule.calcrule = CStr(ds.Tables(0).Rows(x)("calcrule"))
            tableCol.Add(defaultrule, CStr(defaultrule.pid))
        Next

        Sql = "select * from sys_cpt_Default_condition"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection
        paramCol.Add(tableCol, "sys_cpt_Default_condition")
        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_Default_condition
            defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
            defaultrule.condition = CStr(ds.Tables(0).Rows(x)("condition"))
            tableCol.Add(defaultrule, CStr(defaultrule.pid))
        Next

        Sql = "select * from sys_cpt_Default_condition2"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection
        paramCol.Add(tableCol, "sys_cpt_Default_condition2")
        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_Default_condition2
            defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
            defaultrule.condition = CStr(ds.Tables(0).Rows(x)("condition"))
            tableCol.Add(defaultrule, CStr(defaultrule.pid))
        Next



        Sql = "select * from sys_cpt_count"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        ' Rows are grouped by component pid and then keyed by item id within each group. Example:
        ' pid 4 with ids 10 and 11 gives tableCol("4") holding entries "10" and "11".
        Dim ParamColx As Collection
        tableCol = New Collection
        ParamColx = New Collection
        paramCol.Add(tableCol, "sys_cpt_count")
        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_count
            defaultrule.id = CInt(ds.Tables(0).Rows(x)("id"))
            defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
            ' A row with a null name is skipped entirely and never reaches the tree, CalcItems or
            ' AppProj.
            If Convert.IsDBNull(ds.Tables(0).Rows(x)("name")) Then Continue For
            defaultrule.name = CStr(ds.Tables(0).Rows(x)("name"))
            defaultrule.condition = CInt(ds.Tables(0).Rows(x)("condition"))
            If tableCol.Contains(CStr(defaultrule.pid)) Then
                ParamColx = tableCol.Item(CStr(defaultrule.pid))
            Else
                ParamColx = New Collection
                tableCol.Add(ParamColx, CStr(defaultrule.pid))
            End If
            ParamColx.Add(defaultrule, CStr(defaultrule.id))
        Next


        Sql = "select * from sys_cpt_count_proper"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection
        paramCol.Add(tableCol, "sys_cpt_count_proper")
        ' maindb is closed and reopened before this table is mirrored into MainDB. Every row of
        ' pub_cpt_count_proper there is deleted and replaced with the rule file's rows, so MainDB
        ' follows the file loaded last.
        maindb.Dispose()
        maindb = New DbClass()
        maindb.DbLogin(SysPath & "\data\default\\MainDB.sdf", "<db-password>")
        Sql = "delete from pub_cpt_count_proper "
        maindb.SqlParameters.Clear()
        maindb.ExecSQLPara(Sql, True, "", CommandType.Text)
        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_count_proper
            defaultrule.id = CInt(ds.Tables(0).Rows(x)("id"))
            defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
            defaultrule.isAddfloor = CInt(ds.Tables(0).Rows(x)("isAddfloor"))
            defaultrule.KeyWord = CStr(ds.Tables(0).Rows(x)("KeyWord"))
            defaultrule.Unit = CStr(ds.Tables(0).Rows(x)("Unit"))
            tableCol.Add(defaultrule, CStr(defaultrule.pid))
            ' Values bind by position, so the order id, pid, Unit, isAddfloor, KeyWord must match
            ' the column order of pub_cpt_count_proper.
            Sql = "insert into pub_cpt_count_proper values(?,?,?,?,?)"
            maindb.SqlParameters.Clear()
            maindb.SqlParameters.Add(defaultrule.id, Nothing, Nothing, Nothing)
            maindb.SqlParameters.Add(defaultrule.pid, Nothing, Nothing, Nothing)
            maindb.SqlParameters.Add(defaultrule.Unit, Nothing, Nothing, Nothing)
            maindb.SqlParameters.Add(defaultrule.isAddfloor, Nothing, Nothing, Nothing)
            maindb.SqlParameters.Add(defaultrule.KeyWord, Nothing, Nothing, Nothing)
            maindb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Next
        Finally
            cn.Dispose()
        End Try

    End Sub


    '查询 将多笔数据合成一条数据
    Private Sub tempMdb(ByVal dbname As String)
        ' Collapses several rows per pid into one rule text per pid and inserts the results into
        ' sys_cpt_countrule and sys_cpt_condition of the file at dbname. Rows are read ordered by
        ' pid and then id, so the pieces are joined in id order.
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim Sql As String
        Dim tableCol As Collection
        Dim x As Int32
        Sql = ""
        cn = New OleDbConnection
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & dbname
        cn.Open()
        cmd = New OleDbCommand
        cmd.Parameters.Clear()
        cmd.CommandType = CommandType.Text
        cmd.Connection = cn
        paramCol = New Collection
        Sql = "select * from sys_cpt_Default_countrule order by pid,id"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection

        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_Default_countrule
            ' The first row of a pid creates its entry with that row's value. Each later row of
            ' the same pid fetches the entry from tableCol and appends its value text to calcrule.
            If tableCol.Contains(CStr(CInt(ds.Tables(0).Rows(x)("pid")))) Then
                defaultrule = tableCol.Item(CStr(ds.Tables(0).Rows(x)("pid")))
                defaultrule.calcrule = defaultrule.calcrule & CStr(ds.Tables(0).Rows(x)("value"))
            Else
                defaultrule.calcrule = CStr(ds.Tables(0).Rows(x)("value"))
                defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
                tableCol.Add(defaultrule, CStr(defaultrule.pid))
            End If
        Next
        ' Collection indexes start at 1, hence the loop from 1 to Count; each pid is inserted
        ' once.
        For x = 1 To tableCol.Count
            Dim tt As sys_cpt_Default_countrule = tableCol.Item(x)
            Sql = "insert into sys_cpt_countrule values(?,?)"
            cmd.CommandText = Sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pid", tt.pid)
            cmd.Parameters.AddWithValue("@calcrule", tt.calcrule)
            cmd.ExecuteNonQuery()
        Next
        cmd.Parameters.Clear()


        Sql = "select * from sys_cpt_Default_condition order by pid,id"
        cmd.CommandText = Sql
        ds = New DataSet
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        tableCol = New Collection

        For x = 0 To ds.Tables(0).Rows.Count - 1
            Dim defaultrule As New sys_cpt_Default_condition
            ' Same joining as the formula table above, applied to condition rows and written to
            ' sys_cpt_condition.
            If tableCol.Contains(CStr(CInt(ds.Tables(0).Rows(x)("pid")))) Then
                defaultrule = tableCol.Item(CStr(ds.Tables(0).Rows(x)("pid")))
                defaultrule.condition = defaultrule.condition & CStr(ds.Tables(0).Rows(x)("value"))
            Else
                defaultrule.condition = CStr(ds.Tables(0).Rows(x)("value"))
                defaultrule.pid = CInt(ds.Tables(0).Rows(x)("pid"))
                tableCol.Add(defaultrule, CStr(defaultrule.pid))
            End If
        Next
        For x = 1 To tableCol.Count
            Dim tt As sys_cpt_Default_condition = tableCol.Item(x)
            Sql = "insert into sys_cpt_condition values(?,?)"
            cmd.CommandText = Sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@pid", tt.pid)
            cmd.Parameters.AddWithValue("@condition", tt.condition)
            cmd.ExecuteNonQuery()
        Next

    End Sub

    '加载计算规则
    Private Sub LoadCalRule(ByVal DirectoryPath As String)
        ' A missing folder returns without touching cmbRule; an empty folder clears the list and
        ' leaves nothing selected.
        If Directory.Exists(DirectoryPath) = False Then Exit Sub
        Dim strs() As String = Directory.GetFileSystemEntries(DirectoryPath)
        cmbRule.Items.Clear()
        If strs Is Nothing OrElse strs.Length = 0 Then
            cmbRule.SelectedIndex = -1
            Exit Sub
        End If
        For i As Integer = 0 To strs.Length - 1
            ' The test is a substring match on the full path, so any entry with ".mdb" anywhere in
            ' it is listed, directories included.
            If strs(i).Contains(".mdb") Then
                cmbRule.Items.Add(strs(i))
            Else
                Continue For
            End If
        Next
        If cmbRule.Items.Count > 0 Then
            Dim itemname As String
            ' Matches on the part after the last backslash. A match is shown by setting Text;
            ' otherwise the first file is selected. Either way the selection handler then loads
            ' that file.
            For i As Int32 = 0 To cmbRule.Items.Count - 1
                itemname = cmbRule.Items(i)
                If itemname.Substring(itemname.LastIndexOf("\") + 1) = curProRuleName Then
                    cmbRule.Text = itemname
                    Exit Sub
                End If
            Next
            cmbRule.SelectedIndex = 0
        End If
    End Sub


    '加载计算项目
    Private Sub LoadCalCount(ByVal Node As TreeNode)
        ' Fills a level-2 component node from that component's in-memory sys_cpt_count group, so a
        ' rule file must be loaded. A component without a group returns early, keeping its blank
        ' child and the previous CalcItems.
        Dim tnode As TreeNode
        If Node Is Nothing Then Exit Sub
        Dim CountCol As Collection = paramCol.Item("sys_cpt_count")
        Dim countItems As Collection
        If CountCol.Contains(CStr(Node.Tag)) = False Then Exit Sub
        countItems = CountCol.Item(CStr(Node.Tag))
        ' CalcItems is rebuilt here, so it reflects the component expanded last, which need not be
        ' the one whose item is being edited.
        CalcItems.Clear()
        Node.Nodes.Clear()
        For i As Int32 = 1 To countItems.Count
            tnode = New TreeNode
            Dim item As sys_cpt_count = countItems.Item(i)
            tnode.Text = item.name
            tnode.Tag = item.id
            tnode.Name = item.id
            Node.Nodes.Add(tnode)
            CalcItems.Add(item.id, item.name)
        Next

    End Sub

    '加载当前计算项目的算量项目
    Private Sub LoadCountItem(ByVal pid As Int32, ByVal db As DbClass)
        ' Fills the right-hand tree with the names this component offers; double-clicking one
        ' inserts it into the active box. pid is an Int32, so concatenating it into sql adds only
        ' digits.
        TreeViewCountItem.Nodes.Clear()
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select id,name from pub_cpt_countrule_Proper where pid=" & pid
        db.SqlParameters.Clear()
        Dim b As Boolean = db.QueryInterfacePara(sql, ds, "")
        If b = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            Dim tnode As New TreeNode

            tnode.Text = ds.Tables(0).Rows(i)("name")
            tnode.Tag = CInt(ds.Tables(0).Rows(i)("id"))
            tnode.Name = ds.Tables(0).Rows(i)("id")
            TreeViewCountItem.Nodes.Add(tnode)
        Next

    End Sub
    Private Function GetCountMaxId() As Int32
        ' On an empty table max(id) returns one row holding DBNull, which becomes 0;
        ' GetZDYCountNextId then starts numbering at 10001.
        Dim strsql As String = "select max(id) from sys_cpt_count "
        Dim ds As DataSet = Nothing
        QueryInterfacePara(strsql, ds)
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            GetCountMaxId = 0
        Else
            Dim id As Int32 = CInt(ds.Tables(0).Rows(0).Item(0))
            ds.Dispose()
            ds = Nothing
            GetCountMaxId = id
        End If
    End Function


    ''' <summary>
    ''' Loads each level on demand. A type node gets its classes, a class node its components, and a
    ''' component node its count items from paramCol plus the right-hand list from MainDB. Levels 0
    ''' and 1 also clear the right-hand list.
    ''' </summary>
    Private Sub TreeViewsCalCount_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewsCalCount.NodeMouseClick
        If e.Node Is Nothing Then
            Exit Sub
        ElseIf e.Node.Level = 0 Then
            TreeViewCountItem.Nodes.Clear()
            LoadClassName(e.Node, maindb)
        ElseIf e.Node.Level = 1 Then
            TreeViewCountItem.Nodes.Clear()
            LoadGraphy(e.Node, maindb)
        ElseIf e.Node.Level = 2 Then
            LoadCalCount(e.Node)
            LoadCountItem(CInt(e.Node.Tag), maindb)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Only count item nodes, at level 3, open an item for editing; other levels are ignored.
    ''' </summary>
    Private Sub TreeViewsCalCount_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewsCalCount.NodeMouseDoubleClick
        If e.Node Is Nothing Then
            Exit Sub
        ElseIf e.Node.Level = 3 Then
            Ischeck = False
            txtCurcountItem.Text = e.Node.Text
            ' Tag and grahpyid are set before the boxes are filled, because filling fires
            ' TextChanged, whose check reads grahpyid and whose write-back keys on Tag. A text
            ' that passes the check is therefore written back and recorded in DataChangedParamCol
            ' as soon as the item is opened.
            txtCurcountItem.Tag = CInt(e.Node.Tag)
            grahpyid = CInt(e.Node.Parent.Name)
            LoadCurCountItemRule(CInt(txtCurcountItem.Tag), CInt(e.Node.Parent.Name))
            Ischeck = True
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Each text loader resets its box to the normal background before filling it, so a red mark
    ''' left from the previous item disappears even when the new item has no entry.
    ''' </summary>
    Private Sub LoadCurCountItemRule(ByVal id As Int32, ByVal pid As Int32)
        LoadTextItemRule(id, pid)
        LoadCalCondition(id, pid)
        LoadCalCondition2(id, pid)
        LoadAddFloor(id)

    End Sub
    '加载该计算项目扣减项目
    Private Sub LoadCalCondition2(ByVal id As Int32, ByVal pid As Int32)
        ' Assigning "" fires TextChanged with an empty box, which only resets the colour; an item
        ' with no entry keeps the empty text.
        txtcondition2.Text = ""
        txtcondition2.BackColor = System.Drawing.SystemColors.Window
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_condition2")
        If tableCol.Contains(CStr(id)) Then
            Dim param As sys_cpt_Default_condition2 = tableCol.Item(CStr(id))
            txtcondition2.Text = param.condition
        Else

        End If
    End Sub
    '加载计算规则
    Private Sub LoadTextItemRule(ByVal id As Int32, ByVal pid As Int32)
        ' The key is the count item id, which is what the rule tables' pid holds.
        txtcalRule.Text = ""
        txtcalRule.BackColor = System.Drawing.SystemColors.Window
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_countrule")
        If tableCol.Contains(CStr(id)) Then
            Dim param As sys_cpt_Default_countrule = tableCol.Item(CStr(id))
            txtcalRule.Text = param.calcrule
        Else

        End If
    End Sub
    '加载计算条件
    Private Sub LoadCalCondition(ByVal id As Int32, ByVal pid As Int32)
        ' Same pattern as LoadTextItemRule, for the condition table.
        txtcondition.Text = ""
        txtcondition.BackColor = System.Drawing.SystemColors.Window
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_condition")
        If tableCol.Contains(CStr(id)) Then
            Dim param As sys_cpt_Default_condition = tableCol.Item(CStr(id))
            txtcondition.Text = param.condition
        Else

        End If
    End Sub
    ''' <summary>
    ''' An item with no entry leaves the check box as it was for the previous item. When the value
    ''' does change, CheckedChanged fires and writes the flag under the current item.
    ''' </summary>
    Private Sub LoadAddFloor(ByVal pid As Int32)
        Dim tableCol As Collection = paramCol.Item("sys_cpt_count_proper")
        If tableCol.Contains(CStr(pid)) = False Then
            Exit Sub
        End If
        Dim param As sys_cpt_count_proper = tableCol.Item(CStr(pid))
        checkBoxAddFloor.Checked = (param.isAddfloor <> 0)
    End Sub

    ''' <summary>
    ''' Inserts the double-clicked name at the caret of the box txtFlag names. CInt of an unset Tag
    ''' (Nothing) is 0, which is how the check detects that no count item has been opened yet.
    ''' </summary>
    Private Sub TreeViewCountItem_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewCountItem.NodeMouseDoubleClick
        Dim ItemName As String
        Dim ItemTag As Int32
        Dim cid As Int32 = CInt(txtCurcountItem.Tag)
        If cid = 0 Then
            MsgBox("先调用计算项目", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ItemTag = CInt(e.Node.Tag)
        ItemName = e.Node.Text
        Dim uv As String = ""
        ' This one entry inserts the literal 1 instead of its own name.
        If ItemName = "数值(默认为1)" Then
            uv = "1"
        Else
            uv = e.Node.Text
        End If

        UpdateText(txtFlag, txtInsertIndex, uv)

    End Sub
    '   获取当前构件可以调用的项目数据
    Private Sub GetCalCountItem(ByRef calCount As Collection)
        ' With CalItemCol Nothing, calCount stays Nothing, and IsRighteCaleRule then accepts any
        ' non-empty formula without checking names or brackets.
        If CalItemCol Is Nothing Then Exit Sub

        ' Both groups must exist, because Collection.Item raises on a missing key.
        Dim ItemCol As Collection = CalItemCol.Item(CStr(grahpyid))
        Dim zyCol As Collection = CalItemCol.Item("0")
        Dim item As pub_cpt_countrule_Proper
        Dim assist As String
        calCount = New Collection

        ' The component's names come first, and repeats are skipped. Group "0" names follow, with
        ' >= and <= renamed A and B, the same single letters GetItemValues splits on and
        ' IsRightCalCondition substitutes. A group "0" name that repeats one already added makes
        ' Add raise.
        For Each item In ItemCol
            If calCount.Contains(item.name) Then
                Continue For
            Else
                calCount.Add(item.id, item.name)
            End If
        Next
        For Each item In zyCol
            assist = item.name
            If assist = ">=" Then
                assist = "A"
            ElseIf assist = "<=" Then
                assist = "B"
            End If

            calCount.Add(item.id, assist)
        Next

    End Sub
    '更新语法变后数据
    Private Sub Updatesys_cpt_Default_condition(ByVal pid As Int32, ByVal condition As String)
        ' Replaces rather than updates: the old entry is removed and a new one is added under the
        ' same pid key, which moves it to the end of tableCol's order. The pid is then recorded
        ' once under this table's key in DataChangedParamCol.
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_condition")
        If tableCol.Contains(CStr(pid)) = True Then
            tableCol.Remove(CStr(pid))
        End If
        Dim param As New sys_cpt_Default_condition
        param.pid = pid
        param.condition = condition
        tableCol.Add(param, CStr(pid))
        If (DataChangedParamCol Is Nothing) Then
            DataChangedParamCol = New Collection
        End If
        If DataChangedParamCol.Contains("sys_cpt_Default_condition") = True Then
            Dim col As Collection = DataChangedParamCol.Item("sys_cpt_Default_condition")
            If col.Contains(CStr(pid)) Then
            Else
                col.Add(pid, CStr(pid))
            End If
        Else
            Dim newItemCol As New Collection
            DataChangedParamCol.Add(newItemCol, "sys_cpt_Default_condition")
            newItemCol.Add(pid, CStr(pid))
        End If
    End Sub
    '更新语法变后数据
    Private Sub Updatesys_cpt_Default_condition2(ByVal pid As Int32, ByVal condition As String)
        ' Same replace-and-record steps as Updatesys_cpt_Default_condition, on the
        ' second-condition table.
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_condition2")
        If tableCol.Contains(CStr(pid)) = True Then
            tableCol.Remove(CStr(pid))
        End If
        Dim param As New sys_cpt_Default_condition2
        param.pid = pid
        param.condition = condition
        tableCol.Add(param, CStr(pid))
        If (DataChangedParamCol Is Nothing) Then
            DataChangedParamCol = New Collection
        End If
        If DataChangedParamCol.Contains("sys_cpt_Default_condition2") = True Then
            Dim col As Collection = DataChangedParamCol.Item("sys_cpt_Default_condition2")
            If col.Contains(CStr(pid)) Then
            Else
                col.Add(pid, CStr(pid))
            End If
        Else
            Dim newItemCol As New Collection
            DataChangedParamCol.Add(newItemCol, "sys_cpt_Default_condition2")
            newItemCol.Add(pid, CStr(pid))
        End If
    End Sub
    '更新计算规则
    Private Sub Updatesys_cpt_Default_countrule(ByVal pid As Int32, ByVal CalRule As String)
        ' Same steps on the formula table; the new object carries only pid and calcrule.
        Dim tableCol As Collection = paramCol.Item("sys_cpt_Default_countrule")
        If tableCol.Contains(CStr(pid)) = True Then
            tableCol.Remove(CStr(pid))
        End If
        Dim param As New sys_cpt_Default_countrule
        param.pid = pid
        param.calcrule = CalRule
        tableCol.Add(param, CStr(pid))
        If (DataChangedParamCol Is Nothing) Then DataChangedParamCol = New Collection
        If DataChangedParamCol.Contains("sys_cpt_Default_countrule") = True Then
            Dim col As Collection = DataChangedParamCol.Item("sys_cpt_Default_countrule")
            If col.Contains(CStr(pid)) Then
            Else
                col.Add(pid, CStr(pid))
            End If
        Else
            Dim newItemCol As New Collection
            DataChangedParamCol.Add(newItemCol, "sys_cpt_Default_countrule")
            newItemCol.Add(pid, CStr(pid))
        End If
    End Sub
    '更新sys_cpt_count_proper 是否增加层标识
    Private Sub Updatesys_cpt_count_proper(ByVal pid As Int32, ByVal isAddfloor As Int32)
        ' An existing entry keeps its id, KeyWord and Unit and only takes the new flag. A new
        ' entry gets id 0 with empty text and takes the passed flag.
        Dim tableCol As Collection = paramCol.Item("sys_cpt_count_proper")
        Dim param As sys_cpt_count_proper = Nothing
        If tableCol.Contains(CStr(pid)) = True Then
            param = tableCol.Item(CStr(pid))
            param.isAddfloor = isAddfloor
        Else
            param = New sys_cpt_count_proper
            param.id = 0
            param.pid = pid
            param.isAddfloor = isAddfloor
            param.KeyWord = ""
            param.Unit = ""
        End If
        ' Removing and re-adding under the same key moves the entry to the end of the collection,
        ' the same as in the other update methods.
        If tableCol.Contains(CStr(pid)) = True Then
            tableCol.Remove(CStr(pid))
        End If
        tableCol.Add(param, CStr(pid))
        If (DataChangedParamCol Is Nothing) Then DataChangedParamCol = New Collection
        If DataChangedParamCol.Contains("sys_cpt_count_proper") = True Then
            Dim col As Collection = DataChangedParamCol.Item("sys_cpt_count_proper")
            If col.Contains(CStr(pid)) Then
            Else
                col.Add(pid, CStr(pid))
            End If
        Else
            Dim newItemCol As New Collection
            DataChangedParamCol.Add(newItemCol, "sys_cpt_count_proper")
            newItemCol.Add(pid, CStr(pid))
        End If
    End Sub

    ''' <summary>
    ''' An empty box is neutral and is not stored here; a failing rule turns the box red and is not
    ''' stored; only a passing rule replaces the entry. Leave stores the box unless it is red, so an
    ''' emptied box is stored on leaving.
    ''' </summary>
    Private Sub txtcalRule_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcalRule.TextChanged
        If txtcalRule.Text = "" Then
            txtcalRule.BackColor = System.Drawing.SystemColors.Window
        ElseIf IsRighteCaleRule(txtcalRule.Text) = False Then
            txtcalRule.BackColor = Color.Red
        Else
            txtcalRule.BackColor = System.Drawing.SystemColors.Window
            Updatesys_cpt_Default_countrule(CInt(txtCurcountItem.Tag), txtcalRule.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same three cases as txtcalRule_TextChanged, checked as a condition.
    ''' </summary>
    Private Sub txtcondition_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcondition.TextChanged
        If (txtcondition.Text = "") Then
            txtcondition.BackColor = System.Drawing.SystemColors.Window
        ElseIf (IsRightCalCondition(txtcondition.Text) = False) Then
            txtcondition.BackColor = Color.Red
        Else
            Updatesys_cpt_Default_condition(CInt(txtCurcountItem.Tag), txtcondition.Text)
            txtcondition.BackColor = System.Drawing.SystemColors.Window
        End If
    End Sub
    '   获取计算式中各项
    Private Sub GetItemValues(ByVal formale As String, ByRef ItemValues As Collection)
        ' Tokenizer shared by all checks. Each separator character becomes its own token, and the
        ' text between separators becomes one token, spaces included. Example: "(x+y)*2" gives
        ' "(", "x", "+", "y", ")", "*", "2". Because A and B are separators, a name such as "AREA"
        ' splits into "A", "RE", "A". Empty input gives Nothing, not an empty Collection.
        ItemValues = Nothing
        If formale = "" Then Exit Sub
        ItemValues = New Collection
        Dim t As String = ""
        Dim temp As String = ""
        For j As Int32 = 0 To formale.Length - 1
            t = formale.Substring(j, 1)
            If t = "[" Or t = "]" Or t = "(" Or t = ")" Or t = "+" Or t = "-" Or t = "*" _
             Or t = "×" Or t = "/" Or t = ">" Or t = "<" Or t = "A" Or t = "B" Then
                If temp = "" Then
                    ItemValues.Add(t)
                Else
                    ItemValues.Add(temp)
                    ItemValues.Add(t)
                End If
                temp = ""
            Else
                temp = temp & t
            End If
        Next
        If temp <> "" Then
            ItemValues.Add(temp)
        End If
    End Sub

    '判断算式公式是否是合法的
    Private Function IsRighteCaleRule(ByVal formale As String) As Boolean
        '不存在的算量项目返回False
        Dim ItemValues As Collection = Nothing
        ' An empty formula yields Nothing and so fails.
        GetItemValues(formale, ItemValues)
        If ItemValues Is Nothing Then
            Return False
        End If
        Dim calCount As Collection = Nothing
        GetCalCountItem(calCount)
        ' With no item list loaded there is no name check and no bracket check, so the formula
        ' passes as soon as it is non-empty.
        If calCount Is Nothing Then
            Return True
        End If
        Dim key As String = ""
        ' Every token, separators included, must be a key of calCount or numeric, so operators
        ' pass only when group "0" or the component's group lists them. A number such as 2.5
        ' passes through IsNumeric.
        For Each key In ItemValues
            If calCount.Contains(key) Then Continue For
            If IsNumeric(key) = True Then Continue For
            Return False
        Next
        ' Each bracket kind has its own counter, so "[(])" still balances. A closer with no open
        ' partner fails, and so does a closer directly after its own opener, which rejects "()".
        ' temp holds the previous token.
        Dim openBraces As Int32 = 0
        Dim openBrackets As Int32 = 0
        Dim openParens As Int32 = 0
        Dim temp As String = ""
        Dim item As String
        For i As Int32 = 1 To ItemValues.Count
            item = ItemValues.Item(i)
            Select Case item
                ' Braces are not separators in GetItemValues, so these cases match only when a
                ' brace stands alone between separators.
                Case "{"
                    openBraces = openBraces + 1
                    temp = item
                Case "["
                    openBrackets = openBrackets + 1
                    temp = item
                Case "("
                    openParens = openParens + 1
                    temp = item
                Case "}"
                    If openBraces = 0 Then Return False
                    openBraces = openBraces - 1
                    If temp = "{" Then Return False
                    temp = item
                Case "]"
                    If openBrackets = 0 Then Return False
                    openBrackets = openBrackets - 1
                    If temp = "[" Then Return False
                    temp = item
                Case ")"
                    If openParens = 0 Then Return False
                    openParens = openParens - 1
                    If temp = "(" Then Return False
                    temp = item
                ' These two tokens follow their operand. They fail when the previous token is an
                ' operator, and they leave temp unchanged.
                Case "平方根", "平方"
                    If temp = "+" Or temp = "-" Or temp = "*" Or temp = "×" _
                 Or temp = "/" Or temp = ">" Or temp = "<" Or temp = "A" Or temp = "B" Then Return False
                Case Else
                    temp = item
            End Select
        Next
        ' Example: "(x+y" leaves openParens at 1 and fails here. "x+" gets past this check but
        ' fails below, because its last token is an operator.
        If (openBraces <> 0 Or openBrackets <> 0 Or openParens <> 0) Then
            Return False
        End If
        If (temp = "+" Or temp = "-" Or temp = "*" Or temp = "×" _
                 Or temp = "/" Or temp = ">" Or temp = "<" Or temp = "A" Or temp = "B" Or temp = "平方根" Or temp = "平方") Then

            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Splits the condition first at every occurrence of one joiner character, then splits each
    ''' part at the other, and checks each clause. Nothing passes; an empty string yields one empty
    ''' clause, which fails for lacking a comparison.
    ''' </summary>
    Private Function IsRightCalCondition(ByVal formal As String) As Boolean
        If formal Is Nothing Then Return True
        Dim t(), t1() As String
        Dim tem As String = formal

        t = Nothing
        t1 = Nothing

        While tem.Contains("或")
            If t1 Is Nothing Then
                ReDim t1(0)
            Else
                ReDim Preserve t1(t1.Length)
            End If
            ' Each pass moves the text before the joiner into t1 and keeps the rest, and the last
            ' remainder is appended after the loop. For "p或q或r" the parts are "p", "q", "r".
            t1(t1.Length - 1) = tem.Substring(0, tem.IndexOf("或"))
            tem = tem.Substring(tem.IndexOf("或") + 1, tem.Length - tem.IndexOf("或") - 1)
        End While
        If t1 Is Nothing Then
            ReDim t1(0)
        Else
            ReDim Preserve t1(t1.Length)
        End If
        t1(t1.Length - 1) = tem
        Dim i, j, pos As Int32
        Dim ctemp, a, b As String
        For i = 0 To t1.Length - 1
            tem = t1(i)
            While tem.Contains("与")
                If t Is Nothing Then
                    ReDim t(0)
                Else
                    ReDim Preserve t(t.Length)
                End If
                t(t.Length - 1) = tem.Substring(0, tem.IndexOf("与"))
                tem = tem.Substring(tem.IndexOf("与") + 1, tem.Length - tem.IndexOf("与") - 1)
            End While
            If t Is Nothing Then
                ReDim t(0)
            Else
                ReDim Preserve t(t.Length)
            End If
            t(t.Length - 1) = tem
            For j = 0 To t.Length - 1
                ctemp = t(j)
                ' All comparison forms are mapped to A only to count them; >= and <= are replaced
                ' before > and <, so each counts once. A clause must hold exactly one comparison,
                ' and not at its start. For "x>=2", ctemp is "xA2", pos is 1, a is "x" and b is
                ' "2". A letter A already in a name also counts here.
                ctemp = ctemp.Replace(">=", "A")
                ctemp = ctemp.Replace("<=", "A")
                ctemp = ctemp.Replace(">", "A")
                ctemp = ctemp.Replace("<", "A")

                If ctemp.Contains("A") = False Then
                    Return False
                End If
                a = "" : b = ""
                pos = ctemp.IndexOf("A")

                If pos = 0 Or pos = formal.Length - 1 Then Return False
                a = ctemp.Substring(0, pos)
                b = ctemp.Substring(pos + 1, ctemp.Length - pos - 1)
                If a.Contains("A") Then Return False
                If b.Contains("A") Then Return False
                ' The clause is rebuilt from its original text, with >= as A, <= as B and spaces
                ' removed, to match the renamed entries from GetCalCountItem. Plain > and < stay
                ' as they are. The clause is then checked as a formula, so its names and symbols
                ' must all be known.
                ctemp = t(j)
                ctemp = ctemp.Replace(">=", "A")
                ctemp = ctemp.Replace("<=", "B")
                ctemp = ctemp.Replace(" ", "")
                If IsRighteCaleRule(ctemp) = False Then
                    Return False
                End If
            Next
        Next

        Return True
    End Function
    ''' <summary>
    ''' Unlike IsRightCalCondition, this accepts no numbers: each token must be a count item name in
    ''' CalcItems or one operator or bracket character. An empty text passes. Because it reads
    ''' CalcItems, the result depends on which component was expanded last.
    ''' </summary>
    Private Function IsRightCalCondition2(ByVal formal As String) As Boolean
        Dim ItemValues As Collection = Nothing
        GetItemValues(formal, ItemValues)
        If ItemValues Is Nothing Then
            Return True
        End If
        Dim v As String
        For i As Int32 = 1 To ItemValues.Count
            v = ItemValues.Item(i)
            ' String.Contains on the symbol list matches one-character tokens; a longer token
            ' passes only when it is an item name.
            If CalcItems.Contains(v) OrElse "[]()+-*×/><AB".Contains(v) Then
            Else
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Same three cases as the other TextChanged handlers, using the second-condition check.
    ''' </summary>
    Private Sub txtcondition2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcondition2.TextChanged
        If txtcondition2.Text = "" Then
            txtcondition2.BackColor = System.Drawing.SystemColors.Window
        ElseIf (IsRightCalCondition2(txtcondition2.Text) = False) Then
            txtcondition2.BackColor = Color.Red
        Else
            Updatesys_cpt_Default_condition2(CInt(txtCurcountItem.Tag), txtcondition2.Text)
            txtcondition2.BackColor = System.Drawing.SystemColors.Window
        End If
    End Sub

    ''' <summary>
    ''' Writes the box back on leaving unless it is marked red; unlike TextChanged, this also stores
    ''' an empty text.
    ''' </summary>
    Private Sub txtcalRule_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcalRule.Leave
        If txtcalRule.BackColor = Color.Red Then
            Exit Sub
        End If
        Updatesys_cpt_Default_countrule(CInt(txtCurcountItem.Tag), txtcalRule.Text)
    End Sub

    Private Sub txtcondition_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcondition.Leave
        If txtcondition.BackColor = Color.Red Then
            Exit Sub
        End If
        Updatesys_cpt_Default_condition(CInt(txtCurcountItem.Tag), txtcondition.Text)
    End Sub

    Private Sub txtcondition2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcondition2.Leave
        If txtcondition2.BackColor = Color.Red Then
            Exit Sub
        End If
        Updatesys_cpt_Default_condition2(CInt(txtCurcountItem.Tag), txtcondition2.Text)
    End Sub
    Private Sub txtCurcountItem_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCurcountItem.Leave

    End Sub
    ''' <summary>
    ''' Stores 1 or 0 under the current item. It also fires when LoadAddFloor changes the box while
    ''' an item is being opened.
    ''' </summary>
    Private Sub checkBoxAddFloor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkBoxAddFloor.CheckedChanged
        Dim tt As Int32 = 0
        If checkBoxAddFloor.Checked Then
            tt = 1
        Else
            tt = 0
        End If
        Updatesys_cpt_count_proper(CInt(txtCurcountItem.Tag), tt)
    End Sub
    ''' <summary>
    ''' On a component node the new item is added under that node; on a count item it goes under the
    ''' parent. Either way it belongs to the component whose Tag is pid.
    ''' </summary>
    Private Sub BtnAddCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddCount.Click
        If TreeViewsCalCount.SelectedNode Is Nothing Then Exit Sub
        If TreeViewsCalCount.SelectedNode.Level <= 1 Then Exit Sub
        Dim tnode As TreeNode = TreeViewsCalCount.SelectedNode
        If tnode.Level = 2 Then
            Dim pid As Int32 = CInt(tnode.Tag)
            AddNode(tnode, pid)
        ElseIf tnode.Level = 3 Then
            Dim pid As Int32 = CInt(tnode.Parent.Tag)
            AddNode(tnode.Parent, pid)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' The new item has condition 0 and is added in memory under its component, whose item group
    ''' GetNextZDYCountStuf has made. The change is recorded by component pid, not by item id.
    ''' </summary>
    Private Sub AddZDYCountName(ByVal pid As Int32, ByVal nextid As Int32, ByVal name As String)
        Dim tc As New sys_cpt_count
        tc.condition = 0
        tc.id = nextid
        tc.name = name
        tc.pid = pid
        Dim tableCol As Collection = paramCol.Item("sys_cpt_count")
        Dim ParamColx As Collection = tableCol.Item(CStr(pid))
        ParamColx.Add(tc, CStr(tc.id))
        If DataChangedParamCol Is Nothing Then DataChangedParamCol = New Collection
        If DataChangedParamCol.Contains("sys_cpt_count") = True Then
            Dim ParamCol2 As Collection = DataChangedParamCol.Item("sys_cpt_count")
            If ParamCol2.Contains(CStr(pid)) = False Then
                ParamCol2.Add(pid, CStr(pid))
            End If
        Else
            Dim ParamColx2 As New Collection
            DataChangedParamCol.Add(ParamColx2, "sys_cpt_count")
            ParamColx2.Add(pid, CStr(pid))
        End If


    End Sub



    ''' <summary>
    ''' The first id after a load jumps to 10001 whenever the stored maximum is below 1000; later
    ''' calls count up from the current value. Example: a maximum of 250 gives 10001 and then 10002,
    ''' and a maximum of 10005 gives 10006.
    ''' </summary>
    Private Function GetZDYCountNextId() As Int32
        If countMaxId < 1000 Then
            countMaxId = 10001
            Return (countMaxId)
        Else
            countMaxId = countMaxId + 1
            Return (countMaxId)
        End If
    End Function

    ''' <summary>
    ''' Picks the number to append to the fixed name prefix: the highest number left after removing
    ''' the prefix from existing names, plus one. For names prefix1, prefix3 and one other item, the
    ''' result is 4. An empty group, or one with no numbered names, gives 1. It also creates the
    ''' component's group in paramCol when missing.
    ''' </summary>
    Private Function GetNextZDYCountStuf(ByVal pid As Int32) As Int32
        Dim itemName As String
        itemName = "自定义项目"
        Dim paraCol As Collection = paramCol.Item("sys_cpt_count")
        If paraCol.Contains(CStr(pid)) = False Then paraCol.Add(New Collection, CStr(pid))
        Dim item As Collection = paraCol.Item(CStr(pid))
        Dim maxid As Int32 = 0
        Dim nextid As Int32 = 0
        If item.Count = 0 Then
            nextid = 1
        Else
            maxid = 0
            nextid = 0
            For Each tt As sys_cpt_count In item
                Dim id As Int32 = 0
                ' Replace removes the prefix wherever it occurs, and IsNumeric rejects the empty
                ' remainder of a name that is only the prefix.
                Dim stuf As String = tt.name.Replace(itemName, "")
                If IsNumeric(stuf) Then
                    If CInt(stuf) > nextid Then
                        nextid = CInt(stuf)
                    End If
                Else
                End If

            Next
            nextid = nextid + 1
        End If
        GetNextZDYCountStuf = nextid
    End Function
    Private Function GetZDYCountName(ByVal pid As Int32) As String

        Dim name As String
        name = "自定义项目" & GetNextZDYCountStuf(pid)
        GetZDYCountName = name
    End Function

    ''' <summary>
    ''' GetZDYCountName must run before AddZDYCountName, because it creates the component's group
    ''' that AddZDYCountName then looks up. The new node carries the id as Tag and Name, like the
    ''' nodes from LoadCalCount.
    ''' </summary>
    Private Sub AddNode(ByVal node As TreeNode, ByVal pid As Int32)
        Dim name As String = GetZDYCountName(pid)
        Dim nextid As Int32 = GetZDYCountNextId()
        AddZDYCountName(pid, nextid, name)
        Dim tnode As New TreeNode
        tnode.Text = name
        tnode.Tag = nextid
        tnode.Name = nextid
        node.Nodes.Add(tnode)
    End Sub

    ''' <summary>
    ''' Only count item nodes are deleted. The item leaves its component group in paramCol and the
    ''' component pid is recorded as changed. Its formula and condition entries, keyed by the item
    ''' id, stay in paramCol, and its name stays in CalcItems.
    ''' </summary>
    Private Sub BtnDelCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelCount.Click
        If TreeViewsCalCount.SelectedNode Is Nothing Then Exit Sub
        If TreeViewsCalCount.SelectedNode.Level <= 1 Then Exit Sub
        Dim tnode As TreeNode = TreeViewsCalCount.SelectedNode
        Dim ParamCol2 As Collection
        If tnode.Level = 3 Then
            Dim id As Int32 = CInt(tnode.Tag)
            ' Parent.Name holds the component id as text, as set by LoadGraphy.
            Dim pid As Int32 = CInt(tnode.Parent.Name)
            Dim tableCol As Collection = paramCol.Item("sys_cpt_count")
            Dim ParamColx As Collection = tableCol.Item(CStr(pid))
            ParamColx.Remove(CStr(id))
            If DataChangedParamCol Is Nothing Then DataChangedParamCol = New Collection
            If DataChangedParamCol.Contains("sys_cpt_count") = True Then
                ParamCol2 = DataChangedParamCol.Item("sys_cpt_count")
                If ParamCol2.Contains(CStr(pid)) = False Then
                    ParamCol2.Add(pid, CStr(pid))
                End If
            Else
                Dim ParamColx2 As New Collection
                DataChangedParamCol.Add(ParamColx2, "sys_cpt_count")
                ParamColx2.Add(pid, CStr(pid))
            End If
            TreeViewsCalCount.SelectedNode.Remove()
        Else

            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Each operator button inserts its own caption, so the button's text is exactly what lands in
    ''' the box.
    ''' </summary>
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub
    Private Sub BtnReduction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReduction.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnMultiply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMultiply.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDivide.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnBracketsLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBracketsLeft.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnBracketsRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBracketsRight.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnLeftZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLeftZ.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnRightZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRightZ.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btndyh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndyh.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnxyh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnxyh.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btndydy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndydy.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnxydy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnxydy.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnPf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPf.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnpfg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnpfg.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub
    '更新计算规则文本
    Private Sub UpdateText(ByVal txtFlag As Int32, ByVal txtInsertIndex As Int32, ByVal Value As String)
        ' Replaces the current selection of the chosen box with Value and puts the caret just
        ' after it. Example: text "ab", caret at 1 with nothing selected and Value "+" give "a+b"
        ' with the caret at 2. Setting Text fires TextChanged, so the result is checked and stored
        ' at once. A txtFlag outside 1 to 3 does nothing.
        If txtFlag = 1 Then

            Dim reduceIndex, tmpLen, startIndex As Int32
            Dim leftStr, rightStr As String
            tmpLen = txtcalRule.Text.Length
            startIndex = txtcalRule.SelectionStart
            reduceIndex = startIndex + txtcalRule.SelectionLength
            leftStr = txtcalRule.Text.Substring(0, startIndex)
            rightStr = txtcalRule.Text.Substring(reduceIndex, tmpLen - reduceIndex)
            Dim Str As String = leftStr + Value + rightStr
            txtcalRule.Text = Str

            ' Set after Text, because assigning Text resets the selection.
            txtcalRule.SelectionStart = startIndex + Value.Length
            txtcalRule.Focus()
        ElseIf txtFlag = 2 Then

            Dim reduceIndex, tmpLen, startIndex As Int32
            Dim leftStr, rightStr As String
            tmpLen = txtcondition.Text.Length
            startIndex = txtcondition.SelectionStart
            reduceIndex = startIndex + txtcondition.SelectionLength
            leftStr = txtcondition.Text.Substring(0, startIndex)
            rightStr = txtcondition.Text.Substring(reduceIndex, tmpLen - reduceIndex)
            Dim Str As String = leftStr + Value + rightStr
            txtcondition.Text = Str

            ' Same splice as the formula box, applied to the condition box.
            txtcondition.SelectionStart = startIndex + Value.Length
            txtcondition.Focus()
        ElseIf txtFlag = 3 Then
            Dim reduceIndex, tmpLen, startIndex As Int32
            Dim leftStr, rightStr As String
            tmpLen = txtcondition2.Text.Length
            startIndex = txtcondition2.SelectionStart
            reduceIndex = startIndex + txtcondition2.SelectionLength
            leftStr = txtcondition2.Text.Substring(0, startIndex)
            rightStr = txtcondition2.Text.Substring(reduceIndex, tmpLen - reduceIndex)
            Dim Str As String = leftStr + Value + rightStr
            txtcondition2.Text = Str

            ' Same splice, applied to the second-condition box.
            txtcondition2.SelectionStart = startIndex + Value.Length
            txtcondition2.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Records which box inserts go to; only a mouse press on the box sets it.
    ''' </summary>
    Private Sub txtcalRule_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcalRule.MouseDown
        txtFlag = 1
    End Sub
    Private Sub txtcondition_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcondition.MouseDown
        txtFlag = 2
    End Sub
    Private Sub txtcondition2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcondition2.MouseDown
        txtFlag = 3
    End Sub

    '修改过的参数需要先保存
    Private Sub cmbruletype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRule.SelectedIndexChanged

        ' Pending edits belong to the file still named in ruledbname, so they are offered for
        ' saving before ruledbname is overwritten. Whatever the answer, paramCol and the change
        ' list are then emptied, dropping unsaved edits.
        If DataChangedParamCol IsNot Nothing AndAlso DataChangedParamCol.Count > 0 Then
            If MsgBox("是否保存已编辑的计算规则", MsgBoxStyle.YesNo, "提示信息") = MsgBoxResult.Yes Then
                Dim paramclass As New CalRuleParamClass
                paramclass.Save(ruledbname, paramCol, DataChangedParamCol)
            End If
            paramCol.Clear()
            DataChangedParamCol.Clear()
        End If

        TreeViewsCalCount.CollapseAll()
        ruledbname = cmbRule.Text
        ' A missing file stops here. If edits were pending, paramCol has already been emptied, so
        ' the tree and editors have nothing to show until another file is chosen.
        If System.IO.File.Exists(ruledbname) = False Then
            MsgBox("文件不存在")
            Exit Sub
        End If
        Dim cn As OleDbConnection

        cn = New OleDbConnection
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruledbname
        cn.Open()
        ' The old command's connection is closed and the command disposed before a new command is
        ' bound to the new connection, so Olecmd never holds more than one rule-file connection.
        If Not Olecmd Is Nothing Then
            If Olecmd.Connection IsNot Nothing Then Olecmd.Connection.Close()
            Olecmd.Dispose()
            Olecmd = Nothing
        End If
        If (Olecmd Is Nothing) Then
            Olecmd = New System.Data.OleDb.OleDbCommand
        Else
            Olecmd.Dispose()
            Olecmd = New System.Data.OleDb.OleDbCommand
        End If
        Olecmd.CommandType = CommandType.Text
        Olecmd.Connection = cn
        ' LoadMdb opens its own connection; Olecmd, bound above, serves GetCountMaxId and the
        ' later private queries.
        LoadMdb(ruledbname)
        countMaxId = GetCountMaxId()


    End Sub
    '判断所选择的文件是否是同一种类型
    Private Function IsSameRuleType() As Boolean
        ' Only the file name after the last backslash is compared with curProRuleName, so the
        ' folder may differ.
        If curProRuleName = "" Then
            Return (True)
        End If
        Dim ruleName As String = cmbRule.Text
        ruleName = ruleName.Substring(ruleName.LastIndexOf("\") + 1)
        If ruleName = curProRuleName Then
            Return (True)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies every entry of paramCol, not only the changed ones, into g_Projectdb. Each target
    ''' table is emptied and then refilled. Each insert binds its values by position, so the
    ''' parameter order must follow the target columns.
    ''' </summary>
    Private Sub AppProj()
        Dim Sql As String
        Dim tableCol, ParamColx As Collection
        Dim param As sys_cpt_Default_condition
        Dim cond2 As sys_cpt_Default_condition2
        Dim i As Int32
        Sql = "delete from pub_cpt_condition "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        tableCol = paramCol.Item("sys_cpt_Default_condition")
        ' Items are read by position starting at 1, because Collection indexes start at 1.
        For i = 1 To tableCol.Count
            param = tableCol.Item(i)
            Sql = "insert into pub_cpt_condition values(?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(param.pid, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(param.condition, Nothing, Nothing, Nothing)
            g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Next

        Sql = "delete from pub_cpt_condition2 "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        tableCol = paramCol.Item("sys_cpt_Default_condition2")
        For i = 1 To tableCol.Count
            cond2 = tableCol.Item(i)
            Sql = "insert into pub_cpt_condition2 values(?,?)"

            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(cond2.pid, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(cond2.condition, Nothing, Nothing, Nothing)
            g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Next

        Sql = "delete from pub_cpt_countrule "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        tableCol = paramCol.Item("sys_cpt_Default_countrule")
        For i = 1 To tableCol.Count
            Dim p As sys_cpt_Default_countrule = tableCol.Item(i)
            Sql = "insert into pub_cpt_countrule values(?,?)"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(p.pid, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(p.calcrule, Nothing, Nothing, Nothing)
            g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Next

        Sql = "delete from pub_cpt_count "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Dim pid, id, condition As Int32
        Dim name As String
        tableCol = paramCol.Item("sys_cpt_count")
        ' The count table is nested: the outer loop walks the component groups and the inner loop
        ' the items in each, so each item becomes one row.
        For i = 1 To tableCol.Count
            ParamColx = tableCol.Item(i)
            For Each param2 As sys_cpt_count In ParamColx
                pid = param2.pid
                id = param2.id
                name = param2.name
                condition = param2.condition
                Sql = "insert into pub_cpt_count values(?,?,?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                g_Projectdb.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                g_Projectdb.SqlParameters.Add(name, Nothing, Nothing, Nothing)
                g_Projectdb.SqlParameters.Add(condition, Nothing, Nothing, Nothing)
                g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
            Next
        Next

        Sql = "delete from pub_cpt_count_proper "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        tableCol = paramCol.Item("sys_cpt_count_proper")
        For i = 1 To tableCol.Count
            Dim p As sys_cpt_count_proper = tableCol.Item(i)
            pid = p.pid
            id = p.id
            Dim isAddfloor As Int32 = p.isAddfloor
            Dim KeyWord As String = p.KeyWord
            Dim Unit As String = p.Unit
            Sql = "insert into pub_cpt_count_proper values(?,?,?,?,?)"
            g_Projectdb.SqlParameters.Clear()
            ' Same column order as the insert in LoadMdb: id, pid, Unit, isAddfloor, KeyWord.
            g_Projectdb.SqlParameters.Add(id, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(Unit, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(isAddfloor, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(KeyWord, Nothing, Nothing, Nothing)
            g_Projectdb.ExecSQLPara(Sql, True, "", CommandType.Text)
        Next

    End Sub
    '应用到工程
    Private Sub BtnAppProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAppProj.Click
        ' Refuses a file whose name differs from the project's rule name. Applying comes before
        ' saving, so an exception from AppProj skips the save; any exception is shown and the
        ' success notice is not.
        If IsSameRuleType() = False Then
            MsgBox("与当前工程的计算规则不同")
            Exit Sub
        End If
        Try
            MsgBox("应用到工程前会先自动保存当前编辑的计算规则")
            AppProj()
            Dim paramclass As New CalRuleParamClass

            paramclass.Save(ruledbname, paramCol, DataChangedParamCol)

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        MsgBox("应用成功！")
    End Sub

    ''' <summary>
    ''' Runs Entermbd, which refreshes the currently loaded rule file from MainDB's default tables.
    ''' </summary>
    Private Sub BtnDefauleAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDefauleAll.Click
        Dim Str As String = Application.StartupPath & "\计算规则\福建计算规则.mdb"
        Entermbd(Str)
    End Sub

    ''' <summary>
    ''' Deletes the file at cmbRule.Text after confirmation; on failure it reports the error and
    ''' changes nothing. The selection handler is then called directly to reload from whatever entry
    ''' cmbRule now shows; it does not read its arguments, so Nothing is passed.
    ''' </summary>
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        Dim selectindex As Int32
        If MsgBox("确定删除", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        Try
            IO.File.Delete(cmbRule.Text)

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        selectindex = cmbRule.SelectedIndex
        cmbRule.Items.RemoveAt(selectindex)
        TreeViewsCalCount.CollapseAll()
        cmbruletype_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '保存数据
    Private Sub BtnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveAs.Click

        ' Writes all of paramCol to a new file through SaveAs; an existing file is refused rather
        ' than overwritten.
        Dim filestr As String
        Dim SaveFileDialog1 As New SaveFileDialog()

        SaveFileDialog1.Filter = "算量文件(*.mdb)|*.mdb"
        SaveFileDialog1.DefaultExt = "xls"

        SaveFileDialog1.Title = "计算规则另存为"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        filestr = SaveFileDialog1.FileName
        If File.Exists(filestr) Then
            MsgBox("计算规则文件已存在，不能另存")
            Exit Sub
        End If
        Dim paramclass As New CalRuleParamClass
        paramclass.SaveAs(filestr, paramCol)
        MsgBox("保存成功", MsgBoxStyle.Information)
    End Sub
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Writes to the file shown in cmbRule and passes the change list, so Save receives which
        ' entries were edited.
        Dim paramclass As New CalRuleParamClass
        paramclass.Save(cmbRule.Text, paramCol, DataChangedParamCol)
        MsgBox("保存成功！", MsgBoxStyle.Information, "算量")
    End Sub




    ''' <summary>
    ''' Refreshes three tables of the rule file opened from ruledbname with default rows from
    ''' MainDB: each target table is emptied and then refilled row by row. Olecmd is rebound to a
    ''' new connection on that file. paramCol is not reloaded here, so the editors keep the old
    ''' rules until the file is selected again.
    ''' </summary>
    Private Sub Entermbd(ByVal sroucedbname As String)
        Dim ds As DataSet
        Dim cn As OleDbConnection
        cn = New OleDbConnection
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruledbname
        cn.Open()
        Olecmd = New System.Data.OleDb.OleDbCommand
        Olecmd.CommandType = CommandType.Text
        Olecmd.Connection = cn
        Dim sql As String = ""
        Dim conditionid, flid, id, pid As Int32
        Dim value As String


        sql = "select * from pub_cpt_default_condition order by id"
        ds = Nothing
        maindb.SqlParameters.Clear()
        maindb.QueryInterfacePara(sql, ds, "")

        sql = "delete from sys_cpt_Default_condition "
        ' This delete runs through ExecSQLPara on the fresh Olecmd, which has no parameters yet.
        ' The later deletes clear Olecmd's parameters first, because the inserts leave theirs
        ' attached.
        ExecSQLPara(sql)
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            pid = CInt(ds.Tables(0).Rows(i)("pid"))
            id = CInt(ds.Tables(0).Rows(i)("id"))
            flid = CInt(ds.Tables(0).Rows(i)("flid"))
            value = CStr(ds.Tables(0).Rows(i)("value"))
            conditionid = CInt(ds.Tables(0).Rows(i)("conditionId"))
            sql = "insert into sys_cpt_Default_condition values(?,?,?,?,?)"
            Olecmd.CommandText = sql
            Olecmd.Parameters.Clear()
            Olecmd.Parameters.AddWithValue("@pid", pid)
            Olecmd.Parameters.AddWithValue("@id", id)
            Olecmd.Parameters.AddWithValue("@flid", flid)
            Olecmd.Parameters.AddWithValue("@value", value)
            Olecmd.Parameters.AddWithValue("@conditionId", conditionid)
            Olecmd.ExecuteNonQuery()
        Next


        sql = "select * from pub_cpt_default_countrule order by id"
        maindb.SqlParameters.Clear()
        ' ds is passed ByRef and replaced by the new result, so the loop below reads the formula
        ' rows, not the condition rows.
        maindb.QueryInterfacePara(sql, ds, "")
        sql = "delete from sys_cpt_Default_countrule "
        Olecmd.CommandText = sql
        Olecmd.Parameters.Clear()
        Olecmd.ExecuteNonQuery()
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            pid = CInt(ds.Tables(0).Rows(i)("pid"))
            id = CInt(ds.Tables(0).Rows(i)("id"))
            flid = CInt(ds.Tables(0).Rows(i)("flid"))
            value = CStr(ds.Tables(0).Rows(i)("value"))
            sql = "insert into sys_cpt_Default_countrule values(?,?,?,?)"

            Olecmd.CommandText = sql
            Olecmd.Parameters.Clear()
            Olecmd.Parameters.AddWithValue("@pid", pid)
            Olecmd.Parameters.AddWithValue("@id", id)
            Olecmd.Parameters.AddWithValue("@flid", flid)
            Olecmd.Parameters.AddWithValue("@value", value)
            Olecmd.ExecuteNonQuery()
        Next

        sql = "select * from pub_cpt_count order by id"
        maindb.SqlParameters.Clear()
        ' ds is replaced again, so the loop below reads the count rows.
        maindb.QueryInterfacePara(sql, ds, "")
        sql = "delete from sys_cpt_count "
        Olecmd.CommandText = sql
        Olecmd.Parameters.Clear()
        Olecmd.ExecuteNonQuery()
        Dim name As String
        Dim condition As Int32
        For i As Int32 = 0 To ds.Tables(0).Rows.Count - 1
            pid = CInt(ds.Tables(0).Rows(i)("pid"))
            id = CInt(ds.Tables(0).Rows(i)("id"))
            name = CStr(ds.Tables(0).Rows(i)("name"))
            condition = CInt(ds.Tables(0).Rows(i)("condition"))
            sql = "insert into sys_cpt_count values(?,?,?,?)"

            Olecmd.CommandText = sql
            Olecmd.Parameters.Clear()
            Olecmd.Parameters.AddWithValue("@pid", pid)
            Olecmd.Parameters.AddWithValue("@id", id)
            Olecmd.Parameters.AddWithValue("@name", name)
            Olecmd.Parameters.AddWithValue("@condition", condition)
            Olecmd.ExecuteNonQuery()
        Next
        Olecmd.Parameters.Clear()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CalcRule_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Offers to save whenever any change is recorded; the target is the file shown in cmbRule.
        If DataChangedParamCol.Count > 0 Then
            If MsgBox("是否需要保存调整的计算规则？", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.Yes Then
                Dim paramclass As New CalRuleParamClass

                paramclass.Save(cmbRule.Text, paramCol, DataChangedParamCol)
            Else

            End If
        End If
    End Sub
    Private Sub BtnProper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProper.Click

    End Sub

    Private Sub BtnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDefault.Click

    End Sub

End Class
