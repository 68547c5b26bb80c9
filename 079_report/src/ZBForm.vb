' Maintains indicator types, the indicator names under each type with min and max reference
' values, and the calculation items attached to each name, all stored in pub_zb_type, pub_zb_name
' and pub_zb_countitem through db. A catalog of available calculation items, grouped as
' calculation type, class and item, is read through g_db into three keyed Collections. zbcol
' mirrors which catalog items the selected indicator type already uses. The grids cascade: the
' current type row decides what grdZbName shows, and the current name row decides what GrdCountiem
' shows, while ComboBoxCptType, ComboClass and ListCountitem narrow the catalog down to items not
' yet attached. Edits, moves, deletes and text-file imports write to the database and then reload
' the affected controls, and type-level changes and imports raise LoadEvent.
Imports SqlDB
Imports Func
Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Public Class ZBForm

    ''' <summary>
    ''' Connection for the calculation-item catalog tables, read by Get_gj_countitem; init replaces
    ''' it with the caller's instance.
    ''' </summary>
    Public g_db As New DbClass
    ''' <summary>
    ''' Connection for the indicator tables; every query shares its SqlParameters list, which is why
    ''' each query clears that list before adding its own values.
    ''' </summary>
    Public db As New DbClass
    Public syspath As String

    ''' <summary>
    ''' Value of the grdZbName cell when editing began, written back when CellEndEdit rejects the
    ''' new value.
    ''' </summary>
    Private prezbname As String = ""
    ''' <summary>
    ''' Value of the GrdZBType cell when editing began, written back when a rename is rejected.
    ''' </summary>
    Private prezbtype As String = ""
    ''' <summary>
    ''' Distinct calculation-type names keyed by themselves in first-seen query order;
    ''' Load_ComboBoxCptType walks it by 1-based index.
    ''' </summary>
    Dim gjcptcol As New Collection
    ''' <summary>
    ''' Maps a calculation-type name to a Collection of the class names (typename) under it.
    ''' </summary>
    Dim gjTypeCol As New Collection
    ''' <summary>
    ''' Maps a class name to a Collection of its catalog item names; the combo loaders compare its
    ''' counts with those in zbcol.
    ''' </summary>
    Dim GjCountitemCol As New Collection
    ''' <summary>
    ''' Keyed by class name (gjname), each entry holds the items already attached to any name of the
    ''' selected type, so a count equal to the catalog's means the class has nothing left to offer.
    ''' </summary>
    Dim zbcol As New Collection '定义的指标，按类型
    ''' <summary>
    ''' Supplies the connections that ZBForm_Load and every handler query through, so it should be
    ''' called before the form is shown.
    ''' </summary>
    Public Sub init(g_db As DbClass, db As DbClass)
        Me.g_db = g_db
        Me.db = db
    End Sub
    Sub New()

        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ZBForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' The catalog has to be loaded first, because the combo loaders below look up gjcptcol,
        ' gjTypeCol and GjCountitemCol.
        Get_gj_countitem()

        ' Fills the type grid and zbcol; Load_GrdZbName and Load_GrdCountiem read the current rows
        ' this leaves behind, so the call order matters.
        load_GrdZBType()

        Load_GrdZbName()

        Load_GrdCountiem()

        ' The three combo loaders chain, each reading the Text of the control filled before it.
        Load_ComboBoxCptType()

        Load_ComboClass()

        Load_ListCountitem()
    End Sub


    ''' <summary>
    ''' Builds the catalog collections from two queries: first the defined items, joined up through
    ''' graphy, class and type; then the custom-defined items, joined through class and type. Both
    ''' passes merge into the same collections, so a class or item found in both is kept once.
    ''' Collection.Add throws on a duplicate key, hence the Contains check before every Add.
    ''' </summary>
    Private Sub Get_gj_countitem()
        Dim zcol As Collection
        Dim item As String
        Dim type, cpttype As String
        Dim ds As DataSet = Nothing
        Dim sql As String
        '从定义的计算项目表
        sql = "select a.name,c.typename,d.cpttype from pub_cpt_count a , pub_cpt_graphy b , pub_cpt_class c ,pub_cpt_type d where a.pid=b.id and b.pid=c.id and c.pid=d.id  order by c.id,b.id "
        g_db.SqlParameters.Clear()
        ' A failed query returns here, leaving the catalog empty and skipping the custom-defined
        ' pass as well.
        If g_db.QueryInterfacePara(sql, ds, "查询计算项目出错") = False Then Exit Sub

        If ds IsNot Nothing Then
            ' An empty first result returns here, so the custom-defined query below does not run
            ' in that case.
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To ds.Tables(0).Rows.Count - 1
                item = ds.Tables(0).Rows(i)(0)
                type = ds.Tables(0).Rows(i)(1)
                cpttype = ds.Tables(0).Rows(i)(2)
                ' A row with an empty item name adds nothing, not even its class or calculation
                ' type.
                If item = "" Then Continue For
                If gjcptcol.Contains(cpttype) = False Then
                    gjcptcol.Add(cpttype, cpttype)
                End If

                ' Example: rows (A, T1, CT) and (B, T1, CT) give gjTypeCol(CT) = {T1} and
                ' GjCountitemCol(T1) = {A, B}.
                If gjTypeCol.Contains(cpttype) Then
                    zcol = gjTypeCol(cpttype)
                    If zcol.Contains(type) = False Then
                        zcol.Add(type, type)
                    End If

                Else
                    zcol = New Collection
                    zcol.Add(type, type)
                    gjTypeCol.Add(zcol, cpttype)
                End If
                ' Items are grouped by class name alone, so equal typenames under different
                ' calculation types share one item set.
                If GjCountitemCol.Contains(type) Then
                    zcol = GjCountitemCol(type)
                    If zcol.Contains(item) = False Then
                        zcol.Add(item, item)
                    End If

                Else
                    zcol = New Collection
                    zcol.Add(item, item)
                    GjCountitemCol.Add(zcol, type)
                End If
            Next
        End If


        '从自定义的计算项目表
        sql = "select  a.name,b.typename ,c.cpttype from pub_class_DeFinedCount a,pub_cpt_class b,pub_cpt_type c where a.pid=b.id and b.pid=c.id order by c.id,b.id "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询计算项目出错") = False Then Exit Sub

        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To ds.Tables(0).Rows.Count - 1
                item = ds.Tables(0).Rows(i)(0)
                type = ds.Tables(0).Rows(i)(1)
                cpttype = ds.Tables(0).Rows(i)(2)
                If item = "" Then Continue For
                If gjcptcol.Contains(cpttype) = False Then
                    gjcptcol.Add(cpttype, cpttype)
                End If

                If gjTypeCol.Contains(cpttype) Then
                    zcol = gjTypeCol(cpttype)
                    If zcol.Contains(type) = False Then
                        zcol.Add(type, type)
                    End If

                Else
                    zcol = New Collection
                    zcol.Add(type, type)
                    gjTypeCol.Add(zcol, cpttype)
                End If
                If GjCountitemCol.Contains(type) Then
                    zcol = GjCountitemCol(type)
                    If zcol.Contains(item) = False Then
                        zcol.Add(item, item)
                    End If

                Else
                    zcol = New Collection
                    zcol.Add(item, item)
                    GjCountitemCol.Add(zcol, type)
                End If
            Next
        End If

    End Sub
    '查询指标类型
    Private Sub load_GrdZBType()
        ' Rebuilds GrdZBType in orderid order and clears zbcol, which is refilled only for the
        ' current row, so with no types zbcol stays empty.
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim i As Integer
        Dim dr As DataRow
        GrdZBType.Rows.Clear()
        zbcol.Clear()
        sql = "select * from pub_zb_type order by orderid "
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询指标类型出错") = False Then Exit Sub
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For Each dr In ds.Tables(0).Rows
                ' Column order id, orderid, type is relied on throughout: Cells(0) is the key,
                ' Cells(1) the order and Cells(2) the editable name.
                GrdZBType.Rows.Add(dr("id"), dr("orderid"), dr("type"))
            Next
            '查询指标包含的计算项目
            If GrdZBType.CurrentRow IsNot Nothing Then
                ' Refreshes zbcol for whichever row the grid made current.
                Get_zb_countitem(GrdZBType.CurrentRow.Cells(0).Value)
            End If
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    '查询指标包含的计算项目
    Private Sub Get_zb_countitem(pid As Integer)
        ' Filters on pid alone, so zbcol gathers the items of every name under the type, not just
        ' the selected name; the pickers therefore hide items already used anywhere in the type,
        ' and an item used by two names collapses into one key.
        Dim zcol As Collection
        Dim item As String
        Dim type As String
        Dim ds As DataSet = Nothing
        Dim sql As String
        zbcol.Clear()
        sql = "select a.countitem,a.gjname from pub_zb_countitem a where pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        If db.QueryInterfacePara(sql, ds, "查询指标的计算项目出错") = False Then Exit Sub
        If ds IsNot Nothing Then
            ' With no rows zbcol stays empty after the Clear above, meaning no catalog class is in
            ' use.
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To ds.Tables(0).Rows.Count - 1
                item = ds.Tables(0).Rows(i)(0)
                type = ds.Tables(0).Rows(i)(1)
                If zbcol.Contains(type) Then
                    zcol = zbcol(type)
                    If zcol.Contains(item) = False Then zcol.Add(item, item)
                Else
                    zcol = New Collection
                    zcol.Add(item, item)
                    zbcol.Add(zcol, type)
                End If
            Next
        End If

    End Sub
    '查询指标名字、值
    Private Sub Load_GrdZbName()
        ' Lists the names of the type in GrdZBType's current row by orderid; with no current type
        ' the grid stays empty.
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim i, pid As Integer
        Dim dr As DataRow
        grdZbName.Rows.Clear()
        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        pid = GrdZBType.CurrentRow.Cells(0).Value
        sql = "select * from pub_zb_name where pid=? order by orderid"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        If db.QueryInterfacePara(sql, ds, "查询指标名称出错") = False Then Exit Sub
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For Each dr In ds.Tables(0).Rows
                ' Cells(0) id, Cells(1) orderid, Cells(2) name, Cells(3) min and Cells(4) max;
                ' grdZbName_CellEndEdit branches on these column indexes.
                grdZbName.Rows.Add(dr("id"), dr("orderid"), dr("name"), dr("min_value"), dr("max_value"))
            Next
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    '查询指标包含的计算项目
    Private Sub Load_GrdCountiem()
        ' Shows the items attached to the selected name, filtered by both the type id and the name
        ' id; GrdZBType has a current row whenever grdZbName does, since names load only for a
        ' current type.
        Dim ds As DataSet = Nothing
        Dim sql As String

        GrdCountiem.Rows.Clear()
        If grdZbName.CurrentRow Is Nothing Then Exit Sub
        sql = "select id,order_id,zb_pid,gjname,countitem from pub_zb_countitem where pid=? and zb_pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(GrdZBType.CurrentRow.Cells(0).Value)
        db.SqlParameters.Add(grdZbName.CurrentRow.Cells(0).Value)
        If db.QueryInterfacePara(sql, ds, "查询指标的计算项目出错") = False Then Exit Sub
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' Grid columns are id, order_id, zb_pid, gjname, countitem; the delete handlers
                ' read the class from Cells(3) and the item from Cells(4).
                GrdCountiem.Rows.Add(ds.Tables(0).Rows(i)(0), ds.Tables(0).Rows(i)(1), ds.Tables(0).Rows(i)(2), ds.Tables(0).Rows(i)(3), ds.Tables(0).Rows(i)(4))
            Next
            ds.Dispose()
            ds = Nothing
        End If


    End Sub


    ''' <summary>
    ''' Lists a calculation type when at least one of its classes still has unattached catalog
    ''' items. A class counts as used up when zbcol holds as many items for it as GjCountitemCol
    ''' does; counts are compared, not names. Example: class T1 has items {A, B}; with zbcol(T1) =
    ''' {A} the counts 1 and 2 differ and the type is listed, while with {A, B} that class no longer
    ''' qualifies it.
    ''' </summary>
    Private Sub Load_ComboBoxCptType()
        Dim sql As String
        Dim m, j, i As Integer
        Dim czcol, zcol, gzcol As Collection
        Dim cptype, type, countitem As String
        Dim bool As Boolean = False
        sql = ""
        ComboBoxCptType.Items.Clear()

        For i = 1 To gjcptcol.Count
            bool = False
            cptype = gjcptcol(i)
            ' Every key in gjcptcol was added together with its gjTypeCol entry in
            ' Get_gj_countitem, so this lookup finds a collection.
            zcol = gjTypeCol(cptype)
            For m = 1 To zcol.Count
                If zbcol.Contains(zcol(m)) Then
                    gzcol = zbcol(zcol(m))

                Else
                    ' A class absent from zbcol has nothing attached yet, so the type qualifies at
                    ' once.
                    bool = True
                    Exit For
                End If
                czcol = GjCountitemCol(zcol(m))
                If gzcol.Count <> czcol.Count Then
                    bool = True
                    Exit For
                End If

            Next
            If bool Then
                ComboBoxCptType.Items.Add(gjcptcol(i))
            End If


        Next
        If ComboBoxCptType.Items.Count = 0 Then Exit Sub
        ' Selecting the first entry raises ComboBoxCptType_SelectedIndexChanged, which reloads
        ' ComboClass.
        ComboBoxCptType.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Lists the classes of the chosen calculation type that still have unattached items, using the
    ''' same count test as Load_ComboBoxCptType; a Text not found in gjTypeCol leaves the combo
    ''' empty.
    ''' </summary>
    Private Sub Load_ComboClass()
        Dim sql As String
        Dim j, i As Integer
        Dim czcol, zcol, gzcol As Collection
        Dim cptype, type, countitem As String
        Dim bool As Boolean = False
        sql = ""
        ComboClass.Items.Clear()
        If gjTypeCol.Contains(ComboBoxCptType.Text) Then
            zcol = gjTypeCol(ComboBoxCptType.Text)
            For i = 1 To zcol.Count
                If zbcol.Contains(zcol(i)) Then
                    gzcol = zbcol(zcol(i))
                Else
                    ComboClass.Items.Add(zcol(i))
                    Continue For
                End If
                czcol = GjCountitemCol(zcol(i))
                If gzcol.Count <> czcol.Count Then
                    ComboClass.Items.Add(zcol(i))
                End If

            Next
            If ComboClass.Items.Count = 0 Then Exit Sub
            ' This selection raises ComboClass_SelectedIndexChanged, which refills ListCountitem.
            ComboClass.SelectedIndex = 0
        End If


    End Sub
    ''' <summary>
    ''' Shows the catalog items of the chosen class minus those in zbcol, compared by name; when the
    ''' class has no zbcol entry every catalog item is listed.
    ''' </summary>
    Private Sub Load_ListCountitem()
        Dim sql As String
        Dim j, i As Integer
        Dim zcol, czcol As Collection
        Dim type, countitem As String
        sql = ""
        Dim ds As DataSet
        ListCountitem.Items.Clear()
        If GjCountitemCol.Contains(ComboClass.Text) Then
            zcol = GjCountitemCol(ComboClass.Text)
            If zbcol.Contains(ComboClass.Text) Then
                czcol = zbcol(ComboClass.Text)
                For i = 1 To zcol.Count
                    If czcol.Contains(zcol(i)) = False Then
                        ListCountitem.Items.Add(zcol(i))
                    End If

                Next

            Else
                For i = 1 To zcol.Count
                    ListCountitem.Items.Add(zcol(i))
                Next
            End If

        End If


    End Sub


    ''' <summary>
    ''' Remembers the pre-edit value for the rollback in CellEndEdit.
    ''' </summary>
    Private Sub GrdZBType_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles GrdZBType.CellBeginEdit
        prezbtype = GrdZBType.CurrentCell.Value
    End Sub

    ''' <summary>
    ''' Rejects an emptied cell or a type name already used by another row by restoring prezbtype;
    ''' otherwise saves the name and raises LoadEvent.
    ''' </summary>
    Private Sub GrdZBType_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles GrdZBType.CellEndEdit

        If GrdZBType.CurrentCell.Value Is Nothing Then
            GrdZBType.CurrentCell.Value = prezbtype
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To GrdZBType.Rows.Count - 1
            ' The edited row itself is skipped so that keeping its own name is not taken as a
            ' duplicate.
            If i = GrdZBType.CurrentRow.Index Then Continue For
            If GrdZBType.Rows(i).Cells(2).Value = GrdZBType.CurrentCell.Value Then
                MsgBox("已存在相同的指标类型")
                GrdZBType.CurrentCell.Value = prezbtype
                Exit Sub
            End If
        Next

        ' The edited cell's value is stored as pub_zb_type.type for the id held in Cells(0).
        Updatepub_zb_type(GrdZBType.CurrentRow.Cells(0).Value, GrdZBType.CurrentCell.Value)
        RaiseEvent LoadEvent()
    End Sub
    ''' <summary>
    ''' Moving to another type refreshes the names and items grids, rebuilds zbcol for the new type,
    ''' or clears it when the type has no names, and then rebuilds the three pickers that depend on
    ''' zbcol.
    ''' </summary>
    Private Sub GrdZBType_CurrentCellChanged(sender As Object, e As EventArgs) Handles GrdZBType.CurrentCellChanged
        Load_GrdZbName()
        Load_GrdCountiem()
        If grdZbName.CurrentRow Is Nothing Then
            zbcol.Clear()
        Else
            Get_zb_countitem(GrdZBType.CurrentRow.Cells(0).Value)
        End If
        Load_ComboBoxCptType()
        Load_ComboClass()
        Load_ListCountitem()


    End Sub
    ''' <summary>
    ''' Inserts a type named with the placeholder text, numbered by GetCopyName_zb_type if the text
    ''' is taken. It gets max(orderid) + 1, so after reloading in orderid order it is the last row,
    ''' which is why the last row's name cell is selected for editing.
    ''' </summary>
    Private Sub BTnAdd_Type_Click(sender As Object, e As EventArgs) Handles BTnAdd_Type.Click
        Dim nextid As Integer
        Dim name As String = "请输入指标类型名称"

        ADD_pub_zb_type(nextid, name)
        load_GrdZBType()

        GrdZBType.CurrentCell = GrdZBType.Rows(GrdZBType.Rows.Count - 1).Cells(2)
        Load_GrdZbName()
        Load_GrdCountiem()
        Load_ComboBoxCptType()
        Load_ComboClass()
        Load_ListCountitem()
        RaiseEvent LoadEvent()
    End Sub
    ''' <summary>
    ''' Deletes the selected type, closes the gap in orderid, removes its names and their items by
    ''' pid, then reselects the same position or the last row when the deleted one was last.
    ''' </summary>
    Private Sub BtnDel_type_Click(sender As Object, e As EventArgs) Handles BtnDel_type.Click
        Dim id, i As Integer

        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        i = GrdZBType.CurrentRow.Index
        id = GrdZBType.CurrentRow.Cells(0).Value
        Del_pub_zb_type(id)
        ' Renumbering keeps orderid equal to row position plus one, which the move handlers rely
        ' on when they reselect a row by orderid.
        Updatepub_zb_type_orderid()
        Del_pub_zb_name_bypid(id)
        Del_pub_zb_countitem_bypid(id)
        load_GrdZBType()
        ' Rows.Count is used as a Boolean here, zero meaning no row is left to select.
        If GrdZBType.Rows.Count Then
            If i <= GrdZBType.Rows.Count - 1 Then
                GrdZBType.CurrentCell = GrdZBType.Rows(i).Cells(2)
            Else
                GrdZBType.CurrentCell = GrdZBType.Rows(GrdZBType.Rows.Count - 1).Cells(2)
            End If
        End If
        Load_GrdZbName()
        Load_GrdCountiem()
        Load_ComboBoxCptType()
        Load_ComboClass()
        Load_ListCountitem()
        RaiseEvent LoadEvent()
    End Sub


    ''' <summary>
    ''' 指标类型上移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnMoveUp_type_Click(sender As Object, e As EventArgs) Handles BtnMoveUp_type.Click

        ' Swaps orderid with the row above in two updates. Each update matches both orderid and
        ' id, because after the first one two rows share orderid - 1 and only the id tells the
        ' second which to move. Example: the row at index 2 with orderid 3 becomes 2, the row
        ' above becomes 3, and after reloading Rows(3 - 2) = Rows(1) is the moved row.
        Dim orderid As Integer
        Dim sql As String
        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        If GrdZBType.CurrentRow.Index = 0 Then Exit Sub
        orderid = GrdZBType.CurrentRow.Cells(1).Value
        sql = "update pub_zb_type set orderid=? where orderid=? and id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid - 1)
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(CInt(GrdZBType.CurrentRow.Cells(0).Value))
        ' If the first update fails the second one is not attempted.
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub

        sql = "update pub_zb_type set orderid=? where orderid=? and id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(orderid - 1)
        db.SqlParameters.Add(CInt(GrdZBType.Rows(GrdZBType.CurrentRow.Index - 1).Cells(0).Value))
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub
        load_GrdZBType()
        GrdZBType.CurrentCell = GrdZBType.Rows(orderid - 2).Cells(2)
    End Sub

    ''' <summary>
    ''' 指标类型下移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnMoveDown_type_Click(sender As Object, e As EventArgs) Handles BtnMoveDown_type.Click
        ' Mirror of the move-up handler: the row takes orderid + 1 and the row below takes
        ' orderid. Example: orderid 2 at index 1 becomes 3, the next row becomes 2, and Rows(2) is
        ' the moved row at its new index.
        Dim orderid As Integer
        Dim sql As String
        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        If GrdZBType.Rows.Count - 1 = GrdZBType.CurrentRow.Index Then Exit Sub
        orderid = GrdZBType.CurrentRow.Cells(1).Value
        sql = "update pub_zb_type set orderid=? where orderid=? and id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid + 1)
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(CInt(GrdZBType.CurrentRow.Cells(0).Value))
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub

        sql = "update pub_zb_type set orderid=? where orderid=? and id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(orderid + 1)
        db.SqlParameters.Add(CInt(GrdZBType.Rows(GrdZBType.CurrentRow.Index + 1).Cells(0).Value))
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub
        load_GrdZBType()
        GrdZBType.CurrentCell = GrdZBType.Rows(orderid).Cells(2)
    End Sub

    ''' <summary>
    ''' Captures the pre-edit value of whichever column is edited; the name, min and max checks all
    ''' restore from it.
    ''' </summary>
    Private Sub grdZbName_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles grdZbName.CellBeginEdit
        prezbname = grdZbName.CurrentCell.Value
    End Sub

    ''' <summary>
    ''' Validates by column: the name (2) must be non-empty and unique within this grid, which holds
    ''' only the current type's names, while min (3) and max (4) must be numeric or empty. A
    ''' rejected value is replaced by prezbname and nothing is saved.
    ''' </summary>
    Private Sub grdZbName_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdZbName.CellEndEdit
        If grdZbName.CurrentCell.ColumnIndex = 2 Then
            If grdZbName.CurrentCell.Value Is Nothing Then
                grdZbName.CurrentCell.Value = prezbname
                Exit Sub
            End If
            Dim i As Integer
            For i = 0 To grdZbName.Rows.Count - 1
                If i = grdZbName.CurrentRow.Index Then Continue For
                If grdZbName.Rows(i).Cells(2).Value = grdZbName.CurrentCell.Value Then
                    MsgBox("已存在相同的指标名称")
                    grdZbName.CurrentCell.Value = prezbname
                    Exit Sub
                End If
            Next


            ' Saves the name for the row id in Cells(0); min and max are saved as text through
            ' their own updaters.
            Updatepub_zb_name(grdZbName.CurrentRow.Cells(0).Value, grdZbName.CurrentCell.Value)
        ElseIf grdZbName.CurrentCell.ColumnIndex = 3 Then
            If Not IsNumeric(grdZbName.CurrentCell.Value) AndAlso Not grdZbName.CurrentCell.Value = "" Then
                grdZbName.CurrentCell.Value = prezbname
                Exit Sub
            End If
            Updatepub_zb_name_min(grdZbName.CurrentRow.Cells(0).Value, grdZbName.CurrentCell.Value)
        ElseIf grdZbName.CurrentCell.ColumnIndex = 4 Then
            If Not IsNumeric(grdZbName.CurrentCell.Value) AndAlso Not grdZbName.CurrentCell.Value = "" Then
                grdZbName.CurrentCell.Value = prezbname
                Exit Sub
            End If
            Updatepub_zb_name_max(grdZbName.CurrentRow.Cells(0).Value, grdZbName.CurrentCell.Value)
        End If
    End Sub

    ''' <summary>
    ''' Selecting another name only changes the items grid; zbcol covers the whole type, so it needs
    ''' no rebuild here.
    ''' </summary>
    Private Sub grdZbName_CurrentCellChanged(sender As Object, e As EventArgs) Handles grdZbName.CurrentCellChanged
        Load_GrdCountiem()
    End Sub
    ''' <summary>
    ''' Adds a placeholder-named indicator under the selected type, made unique within that type by
    ''' GetCopyName_pub_zb_name; it gets the type's highest orderid, so it loads as the last row and
    ''' is selected there.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Dim nextid, pid As Integer
        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        pid = GrdZBType.CurrentRow.Cells(0).Value
        ADD_pub_zb_name(nextid, pid, "请输入指标名称", "", "")
        Load_GrdZbName()
        grdZbName.CurrentCell = grdZbName.Rows(grdZbName.Rows.Count - 1).Cells(2)

    End Sub


    ''' <summary>
    ''' Deletes the selected name, renumbers the type's remaining names from 1, deletes the name's
    ''' items by zb_pid, and drops those items from zbcol before anything is reloaded.
    ''' </summary>
    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        Dim id, i, pid As Integer
        If grdZbName.CurrentRow Is Nothing Then Exit Sub
        i = grdZbName.CurrentRow.Index
        id = grdZbName.CurrentRow.Cells(0).Value
        pid = GrdZBType.CurrentRow.Cells(0).Value
        Del_pub_zb_name(id)
        Updatepub_zb_name_Orderid(pid)
        Del_pub_zb_countitem(id)

        ' GrdCountiem still shows the deleted name's items here, so it supplies the class and item
        ' keys; reloading it first would lose them.
        For x = 0 To GrdCountiem.Rows.Count - 1
            Del_zbcol(GrdCountiem.Rows(x).Cells(3).Value, GrdCountiem.Rows(x).Cells(4).Value)
        Next
        Load_GrdZbName()
        ' Reselects the same position, or the last row when the deleted name was last.
        If grdZbName.Rows.Count Then
            If i <= grdZbName.Rows.Count - 1 Then
                grdZbName.CurrentCell = grdZbName.Rows(i).Cells(2)
            Else
                grdZbName.CurrentCell = grdZbName.Rows(grdZbName.Rows.Count - 1).Cells(2)
            End If
        End If

        ' The pickers are rebuilt because the removed items are available again.
        Load_GrdCountiem()
        Load_ComboBoxCptType()
        Load_ComboClass()
        Load_ListCountitem()
    End Sub

    ''' <summary>
    ''' Removes one item from a class's in-memory set; the class entry stays even when emptied, so
    ''' the count tests then see 0 against the catalog.
    ''' </summary>
    Private Sub Del_zbcol(gjtype As String, countitem As String)
        Dim zcol As Collection
        If zbcol.Contains(gjtype) Then
            zcol = zbcol(gjtype)
            zcol.Remove(countitem)
        End If
    End Sub
    ''' <summary>
    ''' 指标项目上移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnMovUp_Click(sender As Object, e As EventArgs) Handles BtnMovUp.Click
        ' Same two-step orderid swap as for types, with pid added so that only names of the
        ' selected type match. Example: a name at index 3 with orderid 4 takes 3, the row above
        ' takes 4, and Rows(4 - 2) = Rows(2) is reselected.
        Dim orderid As Integer
        Dim sql As String
        If grdZbName.CurrentRow Is Nothing Then Exit Sub
        If grdZbName.CurrentRow.Index = 0 Then Exit Sub
        orderid = grdZbName.CurrentRow.Cells(1).Value
        sql = "update pub_zb_name set orderid=? where orderid=? and id=? and pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid - 1)
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(CInt(grdZbName.CurrentRow.Cells(0).Value))
        db.SqlParameters.Add(GrdZBType.CurrentRow.Cells(0).Value)
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub

        sql = "update pub_zb_name set orderid=? where orderid=? and id=? and pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(orderid - 1)
        db.SqlParameters.Add(CInt(grdZbName.Rows(grdZbName.CurrentRow.Index - 1).Cells(0).Value))
        db.SqlParameters.Add(GrdZBType.CurrentRow.Cells(0).Value)
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub
        Load_GrdZbName()
        grdZbName.CurrentCell = grdZbName.Rows(orderid - 2).Cells(2)
    End Sub
    ''' <summary>
    ''' 指标项目下移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnMovDown_Click(sender As Object, e As EventArgs) Handles BtnMovDown.Click
        ' Swaps orderid with the next name in the same way; Rows(orderid) is the moved row's new
        ' index while orderids equal position plus one.
        Dim orderid As Integer
        Dim sql As String
        If grdZbName.CurrentRow Is Nothing Then Exit Sub
        If grdZbName.Rows.Count - 1 = grdZbName.CurrentRow.Index Then Exit Sub
        orderid = grdZbName.CurrentRow.Cells(1).Value
        sql = "update pub_zb_name set orderid=? where orderid=? and id=? and pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid + 1)
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(CInt(grdZbName.CurrentRow.Cells(0).Value))
        db.SqlParameters.Add(GrdZBType.CurrentRow.Cells(0).Value)
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub

        sql = "update pub_zb_name set orderid=? where orderid=? and id=? and pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(orderid)
        db.SqlParameters.Add(orderid + 1)
        db.SqlParameters.Add(CInt(grdZbName.Rows(grdZbName.CurrentRow.Index + 1).Cells(0).Value))
        db.SqlParameters.Add(GrdZBType.CurrentRow.Cells(0).Value)
        If db.ExecSQLPara(sql, True, "更新分部名称出错！", CommandType.Text) = False Then Exit Sub
        Load_GrdZbName()
        grdZbName.CurrentCell = grdZbName.Rows(orderid).Cells(2)

    End Sub
    ''' <summary>
    ''' Attaches the double-clicked catalog item to the selected name: inserts it, appends a grid
    ''' row without reloading, records it in zbcol, then takes it out of the pickers.
    ''' </summary>
    Private Sub ListCountitem_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListCountitem.MouseDoubleClick
        Dim countitem, gjtype As String
        Dim zb_pid As Integer, pid As Integer
        Dim nextorderid, nextid As Integer
        If grdZbName.CurrentRow Is Nothing Then Exit Sub
        zb_pid = grdZbName.CurrentRow.Cells(0).Value
        pid = GrdZBType.CurrentRow.Cells(0).Value

        countitem = ListCountitem.GetItemText(ListCountitem.SelectedItem)
        ' With no item selected the text is empty and the handler stops.
        If countitem = "" Then Exit Sub
        gjtype = ComboClass.Text

        ' nextid and nextorderid come back ByRef from the insert, so the appended grid row matches
        ' the stored row.
        Add_pub_zb_countitem(nextid, nextorderid, pid, zb_pid, countitem, gjtype)


        GrdCountiem.Rows.Add(nextid, nextorderid, zb_pid, gjtype, countitem)
        GrdCountiem.CurrentCell = GrdCountiem.Rows(GrdCountiem.Rows.Count - 1).Cells(3)
        Dim zcol As Collection
        If zbcol.Contains(gjtype) Then
            zcol = zbcol(gjtype)
            zcol.Add(Me.countitem, countitem)
        Else
            zcol = New Collection
            zcol.Add(Me.countitem, countitem)
            zbcol.Add(zcol, gjtype)
        End If

        ' When this was the list's last item the class is used up, so it is dropped from
        ' ComboClass; if it was also the last class, the calculation type is dropped from
        ' ComboBoxCptType and its classes are reloaded. Otherwise only the item leaves the list.
        If ListCountitem.Items.Count = 1 Then
            If ComboClass.Items.Count = 1 Then
                ComboBoxCptType.Items.Remove(ComboBoxCptType.SelectedItem)
                Load_ComboClass()
            Else
                ComboClass.Items.Remove(ComboClass.SelectedItem)
            End If

            ' Refills the list for whatever class is now shown.
            Load_ListCountitem()
        Else
            ListCountitem.Items.Remove(ListCountitem.SelectedItem)
        End If
    End Sub
    ''' <summary>
    ''' 删除指标项目
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelCountitem_Click(sender As Object, e As EventArgs) Handles BtnDelCountitem.Click
        ' Deletes the selected item row by id, frees it in zbcol, rebuilds the pickers, reloads
        ' the grid, and reselects the same position or the last row.
        Dim gjtype As String, id As Integer
        Dim countitem, string1 As String
        Dim i As Integer
        If GrdCountiem.CurrentRow Is Nothing Then Exit Sub

        i = GrdCountiem.CurrentRow.Index
        id = GrdCountiem.CurrentRow.Cells(0).Value
        gjtype = GrdCountiem.CurrentRow.Cells(3).Value
        countitem = GrdCountiem.CurrentRow.Cells(4).Value
        Del_pub_zb_countitem_byid(id)
        Del_zbcol(gjtype, countitem)
        ' When the rebuilt combos have entries, their selection handlers cascade into
        ' ListCountitem, so the freed item shows again.
        Load_ComboBoxCptType()
        Load_ComboClass()
        Load_GrdCountiem()
        If GrdCountiem.Rows.Count = 0 Then Exit Sub
        If i <= GrdCountiem.Rows.Count - 1 Then
            GrdCountiem.CurrentCell = GrdCountiem.Rows(i).Cells(3)
        Else
            GrdCountiem.CurrentCell = GrdCountiem.Rows(GrdCountiem.Rows.Count - 1).Cells(3)
        End If


    End Sub

    Private Sub ComboBoxCptType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBoxCptType.SelectedIndexChanged
        Load_ComboClass()
    End Sub
    Private Sub ComboClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboClass.SelectedIndexChanged
        Load_ListCountitem()
    End Sub

    ''' <summary>
    ''' Next id is max(id) + 1 over the whole table, or 1 when the table is empty and max returns
    ''' NULL. Example: ids 1, 2, 7 give 8.
    ''' </summary>
    Private Function Getpub_zb_name_Nextid() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(id) from pub_zb_name "
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_name_Nextid = 1
        Else
            Getpub_zb_name_Nextid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function
    ''' <summary>
    ''' Next orderid within one type: the highest orderid for the pid plus 1, or 1 for a type with
    ''' no names yet.
    ''' </summary>
    Private Function Getpub_zb_name_NextOrderid(pid As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(orderid) from pub_zb_name where pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_name_NextOrderid = 1
        Else
            Getpub_zb_name_NextOrderid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function

    ''' <summary>
    ''' Same max + 1 rule over pub_zb_type ids.
    ''' </summary>
    Private Function Getpub_zb_type_Nextid() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(id) from pub_zb_type "
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_type_Nextid = 1
        Else
            Getpub_zb_type_Nextid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function
    ''' <summary>
    ''' Order for a new type, one past the highest across all types, which places it last in the
    ''' grid.
    ''' </summary>
    Private Function Getpub_zb_type_NextOrderid() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(orderid) from pub_zb_type "
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_type_NextOrderid = 1
        Else
            Getpub_zb_type_NextOrderid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function
    ''' <summary>
    ''' Same max + 1 rule over pub_zb_countitem ids.
    ''' </summary>
    Private Function Getpub_zb_countitem_Nextid() As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(id) from pub_zb_countitem "
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_countitem_Nextid = 1
        Else
            Getpub_zb_countitem_Nextid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function

    ''' <summary>
    ''' Order for a new item, numbered within its indicator name (zb_pid) and starting at 1.
    ''' </summary>
    Private Function Getpub_zb_countitem_NextOrderid(zb_pid) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String
        sql = "select max(order_id) from pub_zb_countitem where zb_pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(zb_pid)
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Getpub_zb_countitem_NextOrderid = 1
        Else
            Getpub_zb_countitem_NextOrderid = ds.Tables(0).Rows(0)(0) + 1
        End If
    End Function
    ''' <summary>
    ''' Inserts positional values id, pid, name, min_value, max_value, orderid, which must follow
    ''' the table's column order. The name is made unique within the type first; the caller gets the
    ''' new id through nextid but not the adjusted name.
    ''' </summary>
    Private Sub ADD_pub_zb_name(ByRef nextid As Integer, pid As Integer, name As String, min_value As String, max_value As String)
        Dim orderid As Integer
        Dim sql As String
        nextid = Getpub_zb_name_Nextid()
        name = GetCopyName_pub_zb_name(pid, name)
        orderid = Getpub_zb_name_NextOrderid(pid)

        sql = "insert into pub_zb_name values(?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(nextid)
        db.SqlParameters.Add(pid)
        db.SqlParameters.Add(name)
        db.SqlParameters.Add(min_value)
        db.SqlParameters.Add(max_value)
        db.SqlParameters.Add(orderid)
        db.ExecSQLPara(sql, True, "新增自定义清单类型表不成功！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' Inserts id, type, orderid positionally; nextid and name are both ByRef, so the caller sees
    ''' the new id and the possibly suffixed name.
    ''' </summary>
    Private Sub ADD_pub_zb_type(ByRef nextid As Integer, ByRef name As String)
        Dim orderid As Integer
        Dim sql As String
        nextid = Getpub_zb_type_Nextid()
        orderid = Getpub_zb_type_NextOrderid()
        name = GetCopyName_zb_type(name)

        sql = "insert into pub_zb_type values(?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(nextid)
        db.SqlParameters.Add(name)
        db.SqlParameters.Add(orderid)
        db.ExecSQLPara(sql, True, "新增指标类型不成功！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' Returns srcName unchanged when no name of the type starts with it; otherwise appends a
    ''' number. For each match srcName is removed, and a numeric remainder either equals
    ''' targetIndex, which then steps by one, or exceeds it, which moves targetIndex one past it.
    ''' Example: X, X1, X2 leave "", 1, 2, so targetIndex goes 1, 2, 3 and the result is X3; X alone
    ''' gives X1. The result follows the row order the query returns.
    ''' </summary>
    Private Function GetCopyName_pub_zb_name(pid As Integer, srcName As String) As String
        Dim ds As DataSet = Nothing
        Dim sql, tmp_str, targetName As String
        Dim i As Integer, targetIndex As Integer
        sql = "select name from pub_zb_name where pid=? and  name like ?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.SqlParameters.Add(srcName & "%")
        If db.QueryInterfacePara(sql, ds, "") = False Then
            GetCopyName_pub_zb_name = srcName
            Exit Function
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            GetCopyName_pub_zb_name = srcName
            Exit Function
        End If

        targetName = ""
        i = 0
        targetIndex = 1
        For i = 0 To ds.Tables(0).Rows.Count - 1
            tmp_str = CStr(ds.Tables(0).Rows(i)("name")).Replace(srcName, "")
            If IsNumeric(tmp_str) Then
                If targetIndex <> CInt(tmp_str) Then
                    If targetIndex <= CInt(tmp_str) Then
                        targetIndex = CInt(tmp_str) + 1
                    End If

                Else
                    targetIndex = targetIndex + 1
                End If
            End If
        Next
        targetName = srcName & targetIndex
        GetCopyName_pub_zb_name = targetName
    End Function


    ''' <summary>
    ''' Same numbering as GetCopyName_pub_zb_name, but over all type names, since types have no
    ''' parent. Example: if only X5 exists, 1 ≤ 5 moves targetIndex to 6 and the result is X6.
    ''' </summary>
    Private Function GetCopyName_zb_type(srcName As String) As String
        Dim ds As DataSet = Nothing
        Dim sql, tmp_str, targetName As String
        Dim i As Integer, targetIndex As Integer
        targetName = ""
        sql = "select type from pub_zb_type where type like ?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(srcName & "%")
        If db.QueryInterfacePara(sql, ds, "") = False Then
            GetCopyName_zb_type = srcName
            Exit Function
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            GetCopyName_zb_type = srcName
            Exit Function
        End If


        tmp_str = ""
        i = 0
        targetIndex = 1
        For i = 0 To ds.Tables(0).Rows.Count - 1
            tmp_str = CStr(ds.Tables(0).Rows(i)("type")).Replace(srcName, "")
            If IsNumeric(tmp_str) Then
                If targetIndex <> CInt(tmp_str) Then
                    If targetIndex <= CInt(tmp_str) Then
                        targetIndex = CInt(tmp_str) + 1
                    End If

                Else
                    targetIndex = targetIndex + 1
                End If
            End If
        Next
        targetName = srcName & targetIndex
        GetCopyName_zb_type = targetName
    End Function
    ''' <summary>
    ''' Inserts id, pid, zb_pid, countitem, gjtype, order_id positionally; pid ties the row to its
    ''' type so deleting the type removes it, and zb_pid ties it to one name. The new id and order
    ''' return ByRef.
    ''' </summary>
    Private Sub Add_pub_zb_countitem(ByRef nextid As Integer, ByRef nextorderid As Integer, pid As Integer, zb_pid As Integer, countitem As String, gjtype As String)
        Dim sql As String
        Dim ncell As Integer
        nextid = Getpub_zb_countitem_Nextid()
        nextorderid = Getpub_zb_countitem_NextOrderid(zb_pid)
        sql = "insert into pub_zb_countitem values(?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(nextid)
        db.SqlParameters.Add(pid)
        db.SqlParameters.Add(zb_pid)
        db.SqlParameters.Add(countitem)
        db.SqlParameters.Add(gjtype)
        db.SqlParameters.Add(nextorderid)
        db.ExecSQLPara(sql, True, "新增指标项目不成功！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' Removes one name row; its items are removed separately through Del_pub_zb_countitem.
    ''' </summary>
    Private Sub Del_pub_zb_name(id As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_name where id =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Removes every name under a type, used when the type is deleted.
    ''' </summary>
    Private Sub Del_pub_zb_name_bypid(pid As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_name where pid =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Removes the type row; its names and items are removed by the caller's following calls.
    ''' </summary>
    Private Sub Del_pub_zb_type(id As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_type where id =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Removes a single attached item by its own id.
    ''' </summary>
    Private Sub Del_pub_zb_countitem_byid(id As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_countitem where id =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Removes all items of one indicator name.
    ''' </summary>
    Private Sub Del_pub_zb_countitem(zb_pid As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_countitem where zb_pid =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(zb_pid)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Removes all items under a type, across all of its names.
    ''' </summary>
    Private Sub Del_pub_zb_countitem_bypid(pid As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_countitem where pid =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Renumbers the type's names from 1 in their current order, one update per row, closing the
    ''' gap a delete leaves. Example: orderids 1, 2, 4 become 1, 2, 3.
    ''' </summary>
    Private Sub Updatepub_zb_name_Orderid(pid As Integer)
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim i As Integer
        sql = "select id from pub_zb_name where pid=? order by orderid"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        If db.QueryInterfacePara(sql, ds, "查询分部名称出错！") = False Then Exit Sub
        If ds Is Nothing Then Exit Sub
        sql = "update pub_zb_name set orderid=? where id=?  "
        For i = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(i + 1)
            db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            db.ExecSQLPara(sql, True, "更新分部名称Orderid出错！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub


    Private Sub Updatepub_zb_name(id As Integer, name As String)
        Dim sql As String
        sql = "update pub_zb_name set name=? where id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(name)
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "更新指标名称出错", CommandType.Text)
    End Sub

    Private Sub Updatepub_zb_name_min(id As Integer, min As String)
        Dim sql As String
        sql = "update pub_zb_name set min_value=? where id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(min)
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "更新指标名称出错", CommandType.Text)
    End Sub
    Private Sub Updatepub_zb_name_max(id As Integer, max As String)
        Dim sql As String
        sql = "update pub_zb_name set max_value=? where id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(max)
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "更新指标名称出错", CommandType.Text)
    End Sub


    Private Sub Updatepub_zb_type(id As Integer, name As String)
        Dim sql As String
        sql = "update pub_zb_type set type=? where id=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(name)
        db.SqlParameters.Add(id)
        db.ExecSQLPara(sql, True, "更新指标名称出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Renumbers all types from 1 by their current orderid in the same way, after a type is
    ''' deleted.
    ''' </summary>
    Private Sub Updatepub_zb_type_orderid()
        Dim ds As DataSet = Nothing
        Dim sql As String
        Dim i As Integer
        sql = "select id from pub_zb_type order by orderid"
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询分部名称出错！") = False Then Exit Sub
        If ds Is Nothing Then Exit Sub
        sql = "update pub_zb_type set orderid=? where id=? "
        For i = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(i + 1)
            db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            db.ExecSQLPara(sql, True, "更新分部名称Orderid出错！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Opens the copy dialog modally for the selected type id, with this form as owner.
    ''' </summary>
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If GrdZBType.CurrentRow Is Nothing Then Exit Sub
        Dim frm As New ZbCopyForm
        frm.Owner = Me
        frm.init(GrdZBType.CurrentRow.Cells(0).Value)

        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the export dialog modally with this form as owner.
    ''' </summary>
    Private Sub BtnOut_Click(sender As Object, e As EventArgs) Handles BtnOut.Click
        Dim frm As New ZbOutForm
        frm.Owner = Me
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Imports types, names and items from a UTF-8 text file, one record per line, recognised by
    ''' marker text. A type line creates a type and keeps its id in typenextid; a name line, split
    ''' on ☆ into name, min and max, goes under the last type; an item line, split into item and
    ''' class, attaches to the last name. Name lines before any type, and item lines before any
    ''' name, are skipped. Each line is written as it is read, so a stop part-way leaves earlier
    ''' records in the tables.
    ''' </summary>
    Private Sub BtnIn_Click(sender As Object, e As EventArgs) Handles BtnIn.Click
        Dim fd As New OpenFileDialog
        Dim filename, line As String
        Dim strs() As String
        Dim nextid, nextorderid, zbnextid, typenextorderid, zbnextorderid, typenextid As Integer
        Dim zbnamebool, typebool As Boolean
        fd.Filter = "导入文件(*.txt)|*.txt"
        fd.DefaultExt = "txt"
        fd.Title = "导入指标项目"

        If fd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        filename = fd.FileName
        typebool = False
        zbnamebool = False
        Dim f As New MarqueeProgressClass()
        Dim fs As System.IO.StreamReader = Nothing
        Try

            f.StartProgress("正在复制数据")

            fs = New System.IO.StreamReader(filename, System.Text.Encoding.UTF8)
            Dim Tmp As String = Nothing
            Do
                Tmp = fs.ReadLine()
                If Tmp Is Nothing Then Exit Do
                ' Contains is used, so the marker may appear anywhere in the line; the rest of the
                ' line becomes the type name, and ADD_pub_zb_type may add a numeric suffix if that
                ' name exists.
                If Tmp.Contains("☆项目类型名称:") Then
                    Tmp = Tmp.Replace("☆项目类型名称:", "")
                    ADD_pub_zb_type(typenextid, Tmp)
                    typebool = True
                ElseIf Tmp.Contains("☆指标名称及参考值：") Then
                    If typebool = False Then Continue Do
                    Tmp = Tmp.Replace("☆指标名称及参考值：", "")
                    strs = Tmp.Split("☆")

                    ' A wrong field count stops the import with a message; the reader is closed
                    ' here and again in Finally.
                    If strs.Length <> 3 Then
                        fs.Close()
                        MsgBox("导入出错", MsgBoxStyle.OkOnly, "信息")
                        Exit Sub
                    End If
                    ' zbnextid receives the new name's id, which later item lines use as their
                    ' zb_pid.
                    ADD_pub_zb_name(zbnextid, typenextid, strs(0), strs(1), strs(2))
                    zbnamebool = True
                ElseIf Tmp.Contains("☆指标计算项目:") Then
                    If typebool = False Then Continue Do
                    If zbnamebool = False Then Continue Do
                    Tmp = Tmp.Replace("☆指标计算项目:", "")
                    strs = Tmp.Split("☆")
                    If strs.Length <> 2 Then
                        fs.Close()
                        MsgBox("导入出错", MsgBoxStyle.OkOnly, "信息")
                        Exit Sub
                    End If
                    ' Items take pid from the last type line and zb_pid from the last name line.
                    Add_pub_zb_countitem(nextid, nextorderid, typenextid, zbnextid, strs(0), strs(1))
                End If


            Loop While (Not Tmp Is Nothing)
            fs.Close()

            ' The grid is reloaded and listeners notified once, after the whole file.
            load_GrdZBType()
            RaiseEvent LoadEvent()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "信息")
            ' Exit Sub inside Catch still runs Finally, which ends the progress display, and skips
            ' the success message.
            Exit Sub
        Finally
            If fs IsNot Nothing Then fs.Close()
            f.EndProgress()
        End Try


        ' Reached only when the loop ended without an early exit or exception.
        MsgBox("导入成功", vbOKOnly, "信息")

    End Sub

    ''' <summary>
    ''' Raised after type-level changes and imports so an owner can reload its own view of the
    ''' indicator types.
    ''' </summary>
    Public Event LoadEvent As LoadType

    ''' <summary>
    ''' Parameterless signature that LoadEvent handlers must match.
    ''' </summary>
    Public Delegate Sub LoadType()

End Class
