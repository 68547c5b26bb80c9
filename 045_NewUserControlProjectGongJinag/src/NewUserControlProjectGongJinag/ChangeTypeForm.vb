' A WinForms dialog lets the user pick a component category, a type under that category and, for
' some wall types, a material. It returns these choices through public fields with DialogResult
' Yes. Init must run first: it stores the tree, fills the category list from the tree's second
' level, and finds or creates the TextNoteType that holds the comma-separated material lists.
' Changing the category rebuilds the type list from that category's child nodes. Changing the type
' reloads the material list from the stored TextNoteType.
Imports Autodesk.Revit.DB

Namespace NewUserControlProjectGongJinag
Public Class ChangeTypeForm
    Public m_ClassName As String
    Public m_TypeName As String
    Public m_WallMaterial As String = Nothing
    Public funName As String = "" '判断启用的工程
    Public TreeView1 As TreeView
    Private WallMaterial As TextNoteType = Nothing
    Private m_activeDoc As Document
    ''' <summary>
    ''' TreeView1 is assigned before GetCombobox1 because selecting a category raises
    ''' ComboBox1_SelectedIndexChanged, which walks TreeView1. funName has to be set before this
    ''' call for the material controls to be hidden.
    ''' </summary>
    Sub Init(TreeNode As String, m_doc As Document, treeview As TreeView)
        TreeView1 = treeview
        GetCombobox1(TreeNode) '构件类型
        m_activeDoc = m_doc

        '第一次添加或者手动删除元素之后需要添加，否则所选的类型不对
        If funName = "轨道交通" Then
            Label3.Visible = False
            ComboBox3.Visible = False
        End If

        ' Looks up the existing "墙体材质类型" elements; if there are none, one is created and its three
        ' material properties are seeded, each as a comma-separated list that the type handler
        ' later splits.
        Dim textTypeCollection As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_activeDoc, "墙体材质类型")
        If textTypeCollection Is Nothing OrElse textTypeCollection.Count = 0 Then
            WallMaterial = DataGeting.NewTextNoteType(m_activeDoc, "WallMaterial", -1, 0, False, 0.004938)
            '添加为非我们自己定义的参数类型
            RevitLibIxreVik.RevitDBOClass.AddProperty(WallMaterial, RevitLibIxreVik.RevitDBOClass.GetEntity("墙体材质类型", FuncIxreVik.PubModule.doc, Nothing, ""))
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(WallMaterial, "砼墙材质", "混凝土", m_activeDoc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(WallMaterial, "砌体墙材质", "普通砖,加气砼", m_activeDoc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(WallMaterial, "栏板材质", "混凝土,砖", m_activeDoc)
        Else
            ' When several elements exist, only the first is used.
            WallMaterial = DirectCast(textTypeCollection(0), TextNoteType)
        End If

    End Sub
    ''' <summary>
    ''' Collects the text of every child of every root node, in tree order and keeping duplicates,
    ''' so only the second tree level becomes categories. "全部" selects the first category if the
    ''' list is not empty; any other value is selected by matching text.
    ''' </summary>
    Private Sub GetCombobox1(GJZ As String)
        Dim strlist As New List(Of String)
        Dim a As Integer
        For Each n1 As TreeNode In TreeView1.Nodes


            For Each n2 As TreeNode In n1.Nodes
                strlist.Add(n2.Text)
            Next
        Next

        For a = 0 To strlist.Count - 1
            Me.ComboBox1.Items.Add(strlist.Item(a))
        Next
        If GJZ = "全部" Then
            If ComboBox1.Items.Count > 0 Then
                ComboBox1.SelectedIndex = 0
            End If
        Else
            ComboBox1.SelectedItem = GJZ '选择进入的节点类型
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the type list with a blank first entry, then the children of every second-level
    ''' node whose text equals the chosen category. Same-named categories under different roots
    ''' therefore merge their types.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        cboType.SelectedItem = ""
        cboType.Items.Clear()
        cboType.Items.Add("")
        If TreeView1.Nodes.Count > 0 AndAlso Me.ComboBox1.SelectedItem IsNot Nothing Then
            For Each n1 As TreeNode In TreeView1.Nodes
                For Each n2 As TreeNode In n1.Nodes
                    If n2.Text = ComboBox1.SelectedItem.ToString Then
                        For Each n3 As TreeNode In n2.Nodes
                            Me.cboType.Items.Add(n3.Text)
                        Next
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies the choices into the public fields the caller reads after the dialog closes. "未定义" is
    ''' turned into an empty string. The material is read only when ComboBox3 is enabled; otherwise
    ''' m_WallMaterial keeps its earlier value, which starts as Nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        m_TypeName = ComboBox1.SelectedItem
        m_ClassName = cboType.SelectedItem
        If m_ClassName = "未定义" Then
            m_ClassName = ""
        End If
        If ComboBox3.Enabled Then '材质的选择方法
            m_WallMaterial = ComboBox3.SelectedItem
        End If
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
        Me.DialogResult = DialogResult.No
    End Sub

    ''' <summary>
    ''' Fills ComboBox3 from the WallMaterial property chosen by the type's text and selects the
    ''' first entry; for example, a stored "普通砖,加气砼" gives two items with "普通砖" selected. Any other
    ''' type, including the blank one, clears and disables the list so Button1 skips the material.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboType.SelectedIndexChanged
        ' Clearing cboType in the category handler can raise this event with no selection.
        If cboType.SelectedItem Is Nothing Then Exit Sub
        If cboType.SelectedItem.ToString = "砌体内墙" OrElse cboType.SelectedItem.ToString = "砌体外墙" Then
            ComboBox3.Items.Clear()
            Dim MaterialValue As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(WallMaterial, "砌体墙材质", m_activeDoc)
            Dim m_MaterialValue() As String = MaterialValue.Split(",")
            For I As Integer = 0 To m_MaterialValue.Count - 1
                ComboBox3.Items.Add(m_MaterialValue(I))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = ComboBox3.Items(0)
        ElseIf cboType.SelectedItem.ToString = "砼内墙" OrElse cboType.SelectedItem.ToString = "砼外墙" Then
            ComboBox3.Items.Clear()
            Dim MaterialValue As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(WallMaterial, "砼墙材质", m_activeDoc)
            Dim m_MaterialValue() As String = MaterialValue.Split(",")
            For I As Integer = 0 To m_MaterialValue.Count - 1
                ComboBox3.Items.Add(m_MaterialValue(I))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = ComboBox3.Items(0)
        ElseIf cboType.SelectedItem.ToString = "栏板" Then
            ComboBox3.Items.Clear()
            Dim MaterialValue As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(WallMaterial, "栏板材质", m_activeDoc)
            Dim m_MaterialValue() As String = MaterialValue.Split(",")
            For I As Integer = 0 To m_MaterialValue.Count - 1
                ComboBox3.Items.Add(m_MaterialValue(I))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = ComboBox3.Items(0)
        Else
            ComboBox3.Items.Clear()
            ComboBox3.Enabled = False
        End If
    End Sub
End Class
End Namespace
