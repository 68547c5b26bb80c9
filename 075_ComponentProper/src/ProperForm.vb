Imports CadLib
Imports ComponentLib

''' <summary>
''' The component properties dialog (构件属性定义), written from its callers: ProperClass.ShowProperDlg (the program's
''' main form opens it for a component kind ClassType, class ClassName and component PubId), MapForm (the section
''' shape of the current component, and the user-defined section that closes this dialog so that the program draws
''' it) and CountRuleForm (the rules of the current component, CPid). The tabs (TabCtrCTP) are the component kinds
''' (pub_cpt_type), ComboClass the classes of the chosen kind, gridPubComponent the class's components in the
''' project library (pub_cpt_item: id, class id, name, description, shape number graphytype), below them the shape
''' parameters of the current component and its entries on the paper chosen by paper type and floor.
''' </summary>
Public Class ProperForm
    Inherits Form

    ''' <summary>Set by MapForm when a user-defined section is to be drawn; the program reads it after the dialog.</summary>
    Public Shared IsZDYArea As Boolean
    Public Shared CurPubID As Integer
    Public Shared ZDYPaperID As Integer
    Public Shared ZDYClassType As String = ""
    Public Shared ZDYClassName As String = ""
    Public Shared ZDYGjViewIndex As Integer

    Public Cadobj As CadCore
    Public ClassType As String = ""
    Public ClassName As String = ""
    Public PubId As Integer

    Public WithEvents TabCtrCTP As New TabControl With {.Dock = DockStyle.Top, .Height = 24}
    Public WithEvents ComboClass As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public WithEvents gridPubComponent As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
        .ReadOnly = True, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False}
    Public WithEvents ComboPaperType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}
    Public WithEvents Combofloor As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 60}
    Public ComboBoxGjView As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 80}
    Public gridParam As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 110, .AllowUserToAddRows = False,
        .ReadOnly = True, .RowHeadersVisible = False}
    Public gridInsComponent As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 90, .AllowUserToAddRows = False,
        .ReadOnly = True, .RowHeadersVisible = False}
    Public WithEvents BtnMap As New Button With {.Text = "截面", .Width = 60}
    Public WithEvents BtnClose As New Button With {.Text = "关闭", .Width = 60}
    ''' <summary>True while the code itself fills the tabs, combos and lists.</summary>
    Private filling As Boolean

    Public Sub New()
        Text = "构件属性定义"
        ClientSize = New Size(520, 480)
        StartPosition = FormStartPosition.CenterParent
        For Each col As String In {"id", "pid", "name", "descript", "graphytype"}
            gridPubComponent.Columns.Add(col, col)
        Next
        gridPubComponent.Columns(0).Visible = False
        gridPubComponent.Columns(1).Visible = False
        gridPubComponent.Columns(2).HeaderText = "名称"
        gridPubComponent.Columns(3).HeaderText = "描述"
        gridPubComponent.Columns(4).Visible = False
        gridParam.Columns.Add("id", "参数")
        gridParam.Columns.Add("value", "值")
        gridInsComponent.Columns.Add("id", "id")
        gridInsComponent.Columns.Add("name", "图上构件")
        gridInsComponent.Columns(0).Visible = False
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
        bar.Controls.AddRange(New Control() {ComboPaperType, Combofloor, ComboBoxGjView, BtnMap, BtnClose})
        Controls.Add(gridPubComponent)
        Controls.Add(gridParam)
        Controls.Add(gridInsComponent)
        Controls.Add(bar)
        Controls.Add(ComboClass)
        Controls.Add(TabCtrCTP)
    End Sub

    ''' <summary>The component current in the list (pub_cpt_item id), 0 when there is none.</summary>
    Public ReadOnly Property CPid As Integer
        Get
            If gridPubComponent.CurrentRow Is Nothing Then Return 0
            Return CInt(gridPubComponent.CurrentRow.Cells(0).Value)
        End Get
    End Property

    Private Sub ProperForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ds As DataSet = Nothing
        filling = True
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select name from prj_paper_type order by id", ds, "查询图纸类型出错！") Then
            For Each row As DataRow In ds.Tables(0).Rows
                ComboPaperType.Items.Add(row(0))
            Next
        End If
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select floorNum from prj_floor", ds, "查询楼层出错！") Then
            For Each row As DataRow In ds.Tables(0).Rows
                Combofloor.Items.Add(CStr(row(0)))
            Next
        End If
        If ComboPaperType.Items.Count > 0 Then ComboPaperType.SelectedIndex = 0
        If Combofloor.Items.Count > 0 Then Combofloor.SelectedIndex = 0
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select cpttype from pub_cpt_type order by id", ds, "查询构件类型表不成功！") Then
            For Each row As DataRow In ds.Tables(0).Rows
                TabCtrCTP.TabPages.Add(CStr(row(0)))
            Next
        End If
        filling = False
        ' the kind and class the program asks for, else the first
        Dim tab As TabPage = TabCtrCTP.TabPages.Cast(Of TabPage)().FirstOrDefault(Function(t) t.Text = ClassType)
        If tab IsNot Nothing AndAlso TabCtrCTP.SelectedTab IsNot tab Then TabCtrCTP.SelectedTab = tab Else LoadClass()
        If ComboClass.Items.Contains(ClassName) Then ComboClass.SelectedItem = ClassName
        For Each row As DataGridViewRow In gridPubComponent.Rows
            If CInt(row.Cells(0).Value) = PubId Then gridPubComponent.CurrentCell = row.Cells(2)
        Next
    End Sub

    Private Sub TabCtrCTP_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabCtrCTP.SelectedIndexChanged
        If Not filling Then LoadClass()
    End Sub

    ''' <summary>The classes of the chosen kind.</summary>
    Private Sub LoadClass()
        ComboClass.Items.Clear()
        If TabCtrCTP.SelectedTab IsNot Nothing Then
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(TabCtrCTP.SelectedTab.Text)
            If g_db.QueryInterfacePara("select a.typename from pub_cpt_class a, pub_cpt_type b where b.cpttype=? and b.id=a.pid order by a.id", ds, "查询构件类型表不成功！") Then
                For Each row As DataRow In ds.Tables(0).Rows
                    ComboClass.Items.Add(row(0))
                Next
            End If
        End If
        If ComboClass.Items.Count > 0 Then ComboClass.SelectedIndex = 0 Else LoadPub_cpt_item()
    End Sub

    Private Sub ComboClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboClass.SelectedIndexChanged
        LoadPub_cpt_item()
    End Sub

    ''' <summary>The class's components in the project library, in their order.</summary>
    Private Sub LoadPub_cpt_item()
        gridPubComponent.Rows.Clear()
        If TabCtrCTP.SelectedTab IsNot Nothing AndAlso ComboClass.Text <> "" Then
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID(TabCtrCTP.SelectedTab.Text, ComboClass.Text))
            If g_db.QueryInterfacePara("select id, pid, name, descript, graphytype from pub_cpt_item where pid=? order by orderid", ds, "查询公共构件表出错！") Then
                For Each row As DataRow In ds.Tables(0).Rows
                    gridPubComponent.Rows.Add(row(0), row(1), row(2), row(3), row(4))
                Next
            End If
        End If
        If gridPubComponent.Rows.Count > 0 Then gridPubComponent.CurrentCell = gridPubComponent.Rows(0).Cells(2)
        LoadPub_cpt_graphy()
        LoadIns_cpt_item()
    End Sub

    Private Sub gridPubComponent_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridPubComponent.CurrentCellChanged
        LoadPub_cpt_graphy()
        LoadIns_cpt_item()
    End Sub

    ''' <summary>The section shape parameters of the current component (pub_cpt_item_param), in their order.</summary>
    Public Sub LoadPub_cpt_graphy()
        gridParam.Rows.Clear()
        If CPid = 0 Then Return
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CPid)
        If Not g_db.QueryInterfacePara("select id, value from pub_cpt_item_param where pid=? order by id", ds, "查询构件图形参数出错！") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            gridParam.Rows.Add(row(0), row(1))
        Next
    End Sub

    ''' <summary>The entries (ins_cpt_item) of the current component on the paper of the chosen paper type and floor.</summary>
    Public Sub LoadIns_cpt_item()
        gridInsComponent.Rows.Clear()
        If CPid = 0 Then Return
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Func.PaperClass.GetPaperId(ComboPaperType.Text, Combofloor.Text))
        g_db.SqlParameters.Add(CPid)
        If Not g_db.QueryInterfacePara("select b.id, a.name from pub_cpt_item a, ins_cpt_item b where b.pid=? and b.pub_id=? and b.pub_id=a.id order by b.orderid", ds, "查询构件实例表出错！") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            gridInsComponent.Rows.Add(row(0), row(1))
        Next
    End Sub

    Private Sub ComboPaper_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboPaperType.SelectedIndexChanged, Combofloor.SelectedIndexChanged
        If Not filling Then LoadIns_cpt_item()
    End Sub

    ''' <summary>
    ''' Component pubid of class className has a new section shape: the class's tool draws the objects of that
    ''' component again.
    ''' </summary>
    Public Sub ReDraw(ByVal className As String, ByVal pubid As Integer, ByVal graphytype As Integer)
        Dim cpt As BaseComponet = Nothing
        BaseComponet.GetCPTClass(g_db, className, cpt)
        If cpt Is Nothing OrElse Cadobj Is Nothing Then Return
        cpt.CadObj = Cadobj
        cpt.ReDraw(Cadobj, pubid, graphytype)
        Cadobj.Repaint(1)
    End Sub

    ''' <summary>截面: the section shape of the current component (MapForm).</summary>
    Private Sub BtnMap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnMap.Click
        If gridPubComponent.CurrentRow Is Nothing Then Return
        Using f As New MapForm
            f.Callform = Me
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub
End Class
