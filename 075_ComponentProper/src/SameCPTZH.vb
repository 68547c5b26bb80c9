' A dialog for choosing one component small type and a set of its items, plus a different small
' type in the same category. The cascade runs from big type to small type to item tree. Setting
' SelectedIndex on either combo raises its SelectedIndexChanged handler, and that handler reloads
' the lists below it. CadObj must be assigned before the form loads, because LoadCPTName reads
' CadObj.CurPaper.
Imports CadLib.CadDataClass
Public Class SameCPTZH

    Public CadObj As CadLib.CadCore

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SameCPTZH_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadCPTBigType()
        LoadCPTSmallType()
        LoadCPTName()

    End Sub
    ''' <summary>
    ''' Fills the big-type combo from pub_cpt_type, limited to the three listed categories and
    ''' ordered by id.
    ''' </summary>
    Private Sub LoadCPTBigType()

        Dim ds As DataSet = Nothing
        Dim sSql As String = "select cpttype from pub_cpt_type where cpttype='柱' or cpttype='梁' or cpttype='墙,栏板(杆)' order by id"

        ' Clearing the shared parameter list stops values left from an earlier query being bound
        ' to this one.
        g_db.SqlParameters.Clear()
        ' If the query fails, the combo keeps its old items and no selection is made.
        If Not g_db.QueryInterfacePara(sSql, ds, "") Then
            Exit Sub
        End If

        Me.ComboCptBigType.Items.Clear()
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1

            Me.ComboCptBigType.Items.Add(CStr(ds.Tables(0).Rows(i)("cpttype")))

        Next

        If Me.ComboCptBigType.Items.Count > 0 Then Me.ComboCptBigType.SelectedIndex = 0

    End Sub

    Private Sub LoadCPTSmallType()
        Dim ds As DataSet = Nothing
        ' The single "?" placeholder is bound by position to the currently selected big type.
        Dim sSql As String = "select b.typename from pub_cpt_type a, pub_cpt_class b where a.cpttype=? and b.pid=a.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.ComboCptBigType.Text, Nothing, Nothing, Nothing)

        If Not g_db.QueryInterfacePara(sSql, ds, "") Then
            Exit Sub
        End If

        Me.ComboCptSmalltype.Items.Clear()
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Me.ComboCptSmalltype.Items.Add(CStr(ds.Tables(0).Rows(i)("typename")))
        Next
        ' Selecting the first small type triggers ComboCptSmalltype_SelectedIndexChanged, which
        ' rebuilds the item tree and cmbZHType.
        If Me.ComboCptSmalltype.Items.Count > 0 Then Me.ComboCptSmalltype.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Rebuilds the tree with one top-level node per item of the selected small type, all checked
    ''' by default.
    ''' </summary>
    Private Sub LoadCPTName()
        TreeCPTName.Nodes.Clear()

        Dim layfrom As Integer = Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
        Dim layto As Integer = Func.PaperClass.Getlayerto(Me.CadObj.CurPaper)

        Dim TreeNod As New TreeNode
        Dim ds As DataSet = Nothing
        ''保存的时候是按照顺序属性从小到大来排列的，所以这个也按照顺序来排列，要不会有问题
        Dim SQL As String = ""
        SQL = "select a.id,a.name,a.descript from pub_cpt_item a,pub_cpt_class b where b.typename=? and b.id=a.pid  order by a.orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.ComboCptSmalltype.Text, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(SQL, ds, "查询构件不成功！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim j As Integer = 0
        For j = 0 To ds.Tables(0).Rows.Count - 1
            ' Node text joins the name and the description, so name "A" with descript "B" shows as
            ' "A(B)".
            Dim ssst As String = CStr(ds.Tables(0).Rows(j)("name")) & "(" & CStr(ds.Tables(0).Rows(j)("descript")) & ")"
            TreeNod = TreeCPTName.Nodes.Add(ssst)

            ' The item id is kept in Tag so a checked node can be mapped back to its database row.
            TreeNod.Tag = CInt(ds.Tables(0).Rows(j)("id"))
            TreeNod.Checked = True

        Next
    End Sub

    Private Sub ComboCptBigType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptBigType.SelectedIndexChanged
        LoadCPTSmallType()
        LoadCPTName()
    End Sub

    Private Sub ComboCptSmalltype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptSmalltype.SelectedIndexChanged
        LoadCPTName()
        LoadZHType()
    End Sub

    Private Sub BtnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectAll.Click
        If TreeCPTName.Nodes.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        ' Only top-level nodes are touched, which matches the flat tree that LoadCPTName builds.
        For i = 0 To TreeCPTName.Nodes.Count - 1
            TreeCPTName.Nodes(i).Checked = True
        Next
    End Sub
    Private Sub BtnSelectNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectNot.Click
        If TreeCPTName.Nodes.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        For i = 0 To TreeCPTName.Nodes.Count - 1
            TreeCPTName.Nodes(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Offers every small type except the selected one. For example, with A, B and C listed and B
    ''' selected, the result is A and C, and A is preselected.
    ''' </summary>
    Private Sub LoadZHType()
        Me.cmbZHType.Items.Clear()
        If ComboCptSmalltype.Items.Count = 0 Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To ComboCptSmalltype.Items.Count - 1
            If CStr(ComboCptSmalltype.Items(i)) <> ComboCptSmalltype.Text Then
                Me.cmbZHType.Items.Add(CStr(ComboCptSmalltype.Items(i)))
            End If
        Next
        If Me.cmbZHType.Items.Count > 0 Then cmbZHType.SelectedIndex = 0
    End Sub

    Private Sub cmbZHType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbZHType.SelectedIndexChanged
    End Sub
End Class
