Imports CadLib
Imports SqlDB

''' <summary>
''' The component panel beside the drawing (构件属性), written from its callers (the tools of this library through
''' g_ProperParam, and the program's main form): the component kind (ComboType) and class (ComboClass), the list
''' of that class's components (gridComponent: id, class id, name, description, shape number), a search box, and the
''' 工程 button that switches the list between the project's component library (pub_cpt_item, IsPub) and the
''' components entered on the current paper (ins_cpt_item). PaperId is the paper of the chosen paper type and
''' floor (CalPaperId), which the drawing takes as its current paper. The property list below shows the entered
''' properties of the chosen component or of the object last picked (SetCurObjproperty).
''' </summary>
Public Class UserCtlProper
    Inherits UserControl

    ''' <summary>A picked object belongs to another paper type: the type of the object (ins_cpt_item id).</summary>
    Public Event UserCtlEvent(ByVal type As Integer)
    ''' <summary>The properties of a component are asked for (double click on the list, or a tool after a change).</summary>
    Public Event ProperEvent(ByVal IsDeFindArea As Boolean, ByVal pubid As Integer)
    Public Event ProperEvent1(ByVal type As Integer)
    ''' <summary>The kind or class changed: the layer being edited follows it.</summary>
    Public Event OperationEvent()
    Public Event ZDYAreaEvent(ByVal pubid As Integer)

    Public WithEvents ComboType As ComboBox
    Public WithEvents ComboClass As ComboBox
    Public WithEvents BtnProject As CheckBox
    Public WithEvents txtSearCh As TextBox
    Public WithEvents gridComponent As DataGridView
    Public gridProperty As DataGridView

    Public CadObj As CadCore
    Public ProjectPath As String
    Public PaperId As Integer
    ''' <summary>The library component a user-defined section (自定义截面) is drawn for.</summary>
    Public PubID As Integer
    Public IsZDYArea As Boolean
    ''' <summary>Set while a rename (ComChangeNameClass) changes the list, which then raises no OperationEvent.</summary>
    Public bChangeName As Boolean
    ''' <summary>True while the code itself fills the combos and the list.</summary>
    Private filling As Boolean

    Public Sub New()
        ComboType = New ComboBox With {.Dock = DockStyle.Top}
        ComboClass = New ComboBox With {.Dock = DockStyle.Top}
        BtnProject = New CheckBox With {.Dock = DockStyle.Top, .Appearance = Appearance.Button, .Text = "工程", .Checked = True}
        txtSearCh = New TextBox With {.Dock = DockStyle.Top}
        gridComponent = New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False}
        For Each col As String In {"ID", "PID", "名称", "描述", "图形"}
            gridComponent.Columns.Add(col, col)
        Next
        gridComponent.Columns(0).Visible = False
        gridComponent.Columns(1).Visible = False
        gridComponent.Columns(4).Visible = False
        gridProperty = New DataGridView With {.Dock = DockStyle.Bottom, .Height = 160, .AllowUserToAddRows = False,
            .ReadOnly = True, .RowHeadersVisible = False}
        gridProperty.Columns.Add("name", "属性")
        gridProperty.Columns.Add("value", "值")
        Controls.Add(gridComponent)
        Controls.Add(gridProperty)
        Controls.Add(txtSearCh)
        Controls.Add(BtnProject)
        Controls.Add(ComboClass)
        Controls.Add(ComboType)
    End Sub

    Public ReadOnly Property IsPub As Boolean
        Get
            Return BtnProject.Checked
        End Get
    End Property

    ''' <summary>
    ''' The paper of a paper type (柱网平面图 …) on a floor: it becomes the drawing's current paper, and the list of
    ''' entered components follows it.
    ''' </summary>
    Public Sub CalPaperId(ByVal paperType As String, ByVal floor As String)
        PaperId = Func.PaperClass.GetPaperId(paperType, floor)
        If CadObj IsNot Nothing Then CadObj.SetCurPaperID(PaperId)
        If Not IsPub Then LoadIns_cpt_item()
    End Sub

    Private Sub ComboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboType.SelectedIndexChanged
        If filling Then Return
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ComboType.Text)
        If Not g_db.QueryInterfacePara("select a.typename from pub_cpt_class a, pub_cpt_type b where b.cpttype=? and b.id=a.pid order by a.id", ds, "查询构件类型表不成功！") Then Return
        filling = True
        ComboClass.Items.Clear()
        For Each row As DataRow In ds.Tables(0).Rows
            ComboClass.Items.Add(row("typename"))
        Next
        filling = False
        If ComboClass.Items.Count > 0 Then ComboClass.SelectedIndex = 0 Else LoadList()
    End Sub

    Private Sub ComboClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboClass.SelectedIndexChanged
        If filling Then Return
        LoadList()
        If Not bChangeName Then RaiseEvent OperationEvent()
    End Sub

    Private Sub BtnProject_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BtnProject.CheckedChanged
        LoadList()
    End Sub

    Private Sub LoadList()
        If IsPub Then LoadPub_cpt_item() Else LoadIns_cpt_item()
    End Sub

    ''' <summary>The class's components in the project library, in their order.</summary>
    Public Sub LoadPub_cpt_item()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID(ComboType.Text, ComboClass.Text))
        If Not g_db.QueryInterfacePara("select id, pid, name, descript, graphytype from pub_cpt_item where pid=? order by orderid", ds, "查询公共构件表出错！") Then Return
        FillList(ds)
    End Sub

    ''' <summary>The class's components entered on the current paper; the id is the entry (ins_cpt_item) id.</summary>
    Public Sub LoadIns_cpt_item()
        Dim ds As DataSet = Nothing
        ' the class's id first: its query clears the parameters
        Dim classId As Integer = Func.DBOperationClass.GetCptClassID(ComboType.Text, ComboClass.Text)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PaperId)
        g_db.SqlParameters.Add(classId)
        If Not g_db.QueryInterfacePara("select b.id, b.pub_id, a.name, a.descript, a.graphytype from pub_cpt_item a, ins_cpt_item b where b.pid=? and b.pub_id=a.id and a.pid=? order by b.orderid", ds, "查询构件实例表出错！") Then Return
        FillList(ds)
    End Sub

    Private Sub FillList(ByVal ds As DataSet)
        filling = True
        gridComponent.Rows.Clear()
        For Each row As DataRow In ds.Tables(0).Rows
            gridComponent.Rows.Add(row(0), row(1), row(2), row(3), row(4))
        Next
        filling = False
        If gridComponent.Rows.Count > 0 Then gridComponent.CurrentCell = gridComponent.Rows(0).Cells(2)
        ShowProperty()
    End Sub

    ''' <summary>After the properties were edited: the row of PubID (or the first) becomes current again.</summary>
    Public Sub SetGridCurrenCell()
        For Each row As DataGridViewRow In gridComponent.Rows
            Dim id As Integer = CInt(row.Cells(0).Value)
            If (IsPub AndAlso id = PubID) OrElse (Not IsPub AndAlso CInt(row.Cells(1).Value) = PubID) Then
                gridComponent.CurrentCell = row.Cells(2)
                Return
            End If
        Next
        If gridComponent.Rows.Count > 0 Then gridComponent.CurrentCell = gridComponent.Rows(0).Cells(2)
    End Sub

    ''' <summary>After a new section shape: the list is read again and the component stays current.</summary>
    Public Sub LoadPub_cpt_graphy(ByVal pubid As Integer)
        Me.PubID = pubid
        LoadList()
        SetGridCurrenCell()
    End Sub

    Private Sub gridComponent_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridComponent.CurrentCellChanged
        If filling OrElse gridComponent.CurrentRow Is Nothing Then Return
        txtSearCh.Text = CStr(gridComponent.CurrentRow.Cells(2).Value)
        ShowProperty()
    End Sub

    Private Sub gridComponent_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridComponent.CellDoubleClick
        If gridComponent.CurrentRow Is Nothing Then Return
        Dim id As Integer = CInt(gridComponent.CurrentRow.Cells(0).Value)
        RaiseProPer(False, If(IsPub, id, Func.DBOperationClass.GetPubId(id)))
    End Sub

    ''' <summary>Enter in the search box makes the first component whose name holds the text current.</summary>
    Private Sub txtSearCh_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearCh.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        For Each row As DataGridViewRow In gridComponent.Rows
            If CStr(row.Cells(2).Value).Contains(txtSearCh.Text) Then
                gridComponent.CurrentCell = row.Cells(2)
                Return
            End If
        Next
    End Sub

    ''' <summary>The entered properties of the current component (an entry's own, else the library's).</summary>
    Private Sub ShowProperty()
        gridProperty.Rows.Clear()
        If gridComponent.CurrentRow Is Nothing Then Return
        Dim id As Integer = CInt(gridComponent.CurrentRow.Cells(0).Value)
        If IsPub Then
            ShowProperty("select name, value from pub_cpt_item_property where pid=?", id)
        Else
            ShowProperty("select name, value from ins_cpt_item_property where pid=?", id)
        End If
    End Sub

    Private Sub ShowProperty(ByVal sql As String, ByVal id As Integer)
        gridProperty.Rows.Clear()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara(sql, ds, "查询构件属性出错！") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            gridProperty.Rows.Add(row(0), row(1))
        Next
    End Sub

    ''' <summary>The properties of the object fno/fid: those entered for its component (the type on its record).</summary>
    Public Sub SetCurObjproperty(ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New GraphyRec
        If CadObj Is Nothing OrElse Not CadObj.GetRecByfid(fno, fid, rec) Then Return
        ShowProperty("select name, value from ins_cpt_item_property where pid=?", rec.type)
    End Sub

    ''' <summary>The entry of library component pubid on paper paperid, or -1 when it has none.</summary>
    Public Function IsRepeatIns_cpt_item(ByVal pubid As Integer, ByVal paperid As Integer) As Integer
        Dim id As Integer = Func.DBOperationClass.GetId(paperid, pubid)
        Return If(id > 0, id, -1)
    End Function

    ''' <summary>Enters library component pubid on paper paperid; returns the new entry id.</summary>
    Public Function InsertIns_cpt_item(ByVal pubid As Integer, ByVal paperid As Integer) As Integer
        Dim id As Integer = Func.DBOperationClass.GetNextins_cpt_item()
        Func.DBOperationClass.InsertIns_cpt_item(id, paperid, pubid, Func.DBOperationClass.GetNextins_cpt_itemOrderid(paperid, pubid))
        Return id
    End Function

    ''' <summary>The new entry takes its component's entry properties.</summary>
    Public Sub InsertIns_cpt_item_property(ByVal insid As Integer)
        Func.AddCptClass.InsertIns_cpt_item_property(insid)
    End Sub

    ''' <summary>
    ''' Component pubid of class className has a new section shape: the class's tool draws the objects of that
    ''' component again.
    ''' </summary>
    Public Sub ReDraw(ByVal className As String, ByVal pubid As Integer, ByVal graphytype As Integer)
        Dim cpt As BaseComponet = Nothing
        BaseComponet.GetCPTClass(g_db, className, cpt)
        If cpt Is Nothing OrElse CadObj Is Nothing Then Return
        cpt.CadObj = CadObj
        cpt.ReDraw(CadObj, pubid, graphytype)
        CadObj.Repaint(1)
    End Sub

    Public Sub RaiseProPer(ByVal IsDeFindArea As Boolean, ByVal pubid As Integer)
        RaiseEvent ProperEvent(IsDeFindArea, pubid)
    End Sub

    Public Sub RaiseProPer1(ByVal type As Integer)
        RaiseEvent ProperEvent1(type)
    End Sub

    Public Sub RaiseUserCtlEvent(ByVal type As Integer)
        RaiseEvent UserCtlEvent(type)
    End Sub

    Public Sub RaiseZDYAreaEvent(ByVal pubid As Integer)
        RaiseEvent ZDYAreaEvent(pubid)
    End Sub
End Class
