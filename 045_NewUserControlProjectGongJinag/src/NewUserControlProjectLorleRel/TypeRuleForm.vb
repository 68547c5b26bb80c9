' Edits, per component category, the keyword string attached to each element name, held in a
' category → (element name → keywords) dictionary that is the caller's own object, which OK,
' export and import write into. Load fills TypeRuleDatas and the grid from that dictionary, then
' builds a three-level tree (all, category, element) whose selection filters the grid through
' updateDGV or GetAllData. A grid double-click opens CategoriesFrom; a changed keyword is copied
' into TypeRuleDatas and its element name noted in UpdateCol. Nothing reaches the dictionary until
' OK or export replays UpdateCol through ChangeDic. Import and restore read the same XML shape
' that export writes.
Namespace NewUserControlProjectLorleRel
Public Class TypeRuleForm
    Public col As New Collection
    ''' <summary>
    ''' One record per element, built in grid order; tree filtering, OK and export read keywords
    ''' from these records, not from the grid.
    ''' </summary>
    Public TypeRuleDatas As New List(Of TypeRuleData)
    Public funName As String = ""
    Public treeview As TreeView = Nothing
    Public RowIndex As Integer = 0
    ''' <summary>
    ''' Category name to (element name to keyword string). The constructor replaces this default
    ''' instance with the caller's, so every change made here is seen by the caller.
    ''' </summary>
    Public m_dicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
    ''' <summary>
    ''' Element names whose edited keywords are still to be written into m_dicXmlKeyRule. Each is
    ''' stored with the name as its key, so Contains is checked before Add, since adding an existing
    ''' key throws.
    ''' </summary>
    Public UpdateCol As New Collection
    ''' <summary>
    ''' Keeps the caller's dictionary object rather than a copy, so the edits written by ChangeDic
    ''' and by import land in it.
    ''' </summary>
    Public Sub New(ByVal m_dicXmlKeyRule As Dictionary(Of String, Dictionary(Of String, String)))
        Me.m_dicXmlKeyRule = m_dicXmlKeyRule

        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The grid and TypeRuleDatas must be filled before InitTreeView, because selecting the root
    ''' node there raises AfterSelect, which redraws the grid from TypeRuleDatas.
    ''' </summary>
    Private Sub TypeRuleForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        DataGridViewBind_Load()
        InitTreeView()
        ' The gray text is a placeholder: the Enter and Leave handlers swap it out and back, and
        ' the search button treats it as no input.
        txtKeyword.Text = "输入关键字"
        txtKeyword.ForeColor = Color.Gray
    End Sub
    ''' <summary>
    ''' Node levels carry meaning that AfterSelect, the search button and restore depend on: level 0
    ''' is the single root, level 1 a category key and level 2 an element name, each in the
    ''' dictionary's enumeration order.
    ''' </summary>
    Private Sub InitTreeView()
        tvwComponentType.Nodes.Clear()
        tvwComponentType.Nodes.Add("全部")
        Dim pair As KeyValuePair(Of String, Dictionary(Of String, String))
        For Each pair In m_dicXmlKeyRule
            Dim tn As TreeNode = tvwComponentType.Nodes(0).Nodes.Add(pair.Key)
            Dim pair1 As KeyValuePair(Of String, String)
            For Each pair1 In pair.Value
                tn.Nodes.Add(pair1.Key)
            Next
        Next

        tvwComponentType.SelectedNode = tvwComponentType.Nodes.Item(0)
        tvwComponentType.Nodes(0).Expand()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid and TypeRuleDatas together from m_dicXmlKeyRule, one row and one record
    ''' per element across all categories.
    ''' </summary>
    Private Sub DataGridViewBind_Load()
        DGVMappingFrom.Rows.Clear()
        TypeRuleDatas.Clear()
        Dim i As Integer = 0
        Dim item As KeyValuePair(Of String, Dictionary(Of String, String))
        For Each item In m_dicXmlKeyRule
            Dim value As KeyValuePair(Of String, String)
            For Each value In item.Value
                DGVMappingFrom.Rows.Insert(i)
                DGVMappingFrom.Rows.Item(i).Cells(0).Value = i
                DGVMappingFrom.Rows.Item(i).Cells(1).Value = value.Key
                DGVMappingFrom.Rows.Item(i).Cells(2).Value = value.Value
                DGVMappingFrom.Rows.Item(i).Cells(3).Value = i
                i = i + 1


                Dim TypeRuleData As New TypeRuleData
                ' i is raised between writing the cells and building the record, so the first
                ' element shows 0 in columns 0 and 3 while its record holds Num and ID "1". Grids
                ' rebuilt later from TypeRuleDatas show the 1-based values.
                TypeRuleData.Num = CStr(i)
                TypeRuleData.ElemName = value.Key
                TypeRuleData.KeyWords = value.Value
                TypeRuleData.ID = CStr(i)
                TypeRuleDatas.Add(TypeRuleData)
            Next
        Next

    End Sub
    Private Sub btnImportSetting_Click(sender As Object, e As EventArgs) Handles btnImportSetting.Click
        Dim targetFilePath As String
        Try
            Dim openFileDialog As New OpenFileDialog
            openFileDialog.Title = "请打开配置文件"
            openFileDialog.Filter = "(*.xml)|*.xml"
            If (openFileDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK) Then Exit Sub
            targetFilePath = openFileDialog.FileName
            Dim docConfig As New ProjectXmlAndImge.docConfigLib()
            ' Any exception while reading or parsing, including DocumentElement being read from a
            ' Nothing result here, ends in the warning box below.
            Dim xmlDoc As Xml.XmlDocument = docConfig.loadXml(targetFilePath)
            Dim rootNode As Xml.XmlElement = xmlDoc.DocumentElement
            ' The file is parsed into a new dictionary first. If a step throws (a duplicate name in
            ' Dictionary.Add, a failed cast), the rules, grid and tree keep the old ones.
            Dim newRules As New Dictionary(Of String, Dictionary(Of String, String))
            ' Expected shape: each child of the root is a category with a name attribute, and each
            ' of its children is an element with name and tag attributes. The tag becomes the
            ' keyword string.
            For Each node As Xml.XmlElement In rootNode.ChildNodes
                Dim name As String = node.GetAttribute("name")
                Dim newDict As New Dictionary(Of String, String)
                For Each snode As Xml.XmlElement In node.ChildNodes
                    Dim key As String = snode.GetAttribute("name")
                    Dim value As String = snode.GetAttribute("tag")
                    newDict.Add(key, value)
                Next
                newRules.Add(name, newDict)
            Next
            ' The dictionary is cleared and refilled instead of replaced, so the caller's
            ' dictionary object receives the imported rules.
            m_dicXmlKeyRule.Clear()
            For Each newPair As KeyValuePair(Of String, Dictionary(Of String, String)) In newRules
                m_dicXmlKeyRule.Add(newPair.Key, newPair.Value)
            Next
            ' Pending names are dropped because they describe edits to the rules just replaced.
            ' The grid and tree are then rebuilt, which reselects the root.
            UpdateCol.Clear()
            DataGridViewBind_Load()
            InitTreeView()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "构件分类规则", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
    End Sub

    Private Sub btnOutPutSetting_Click(sender As Object, e As EventArgs) Handles btnOutPutSetting.Click
        Dim targetFilePath As String
        Try
            Dim saveFileDialog As New SaveFileDialog
            saveFileDialog.Title = "请选择导出配置路径"
            saveFileDialog.Filter = "(*.xml)|*.xml"
            If (saveFileDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK) Then Exit Sub
            targetFilePath = saveFileDialog.FileName
            If (System.IO.File.Exists(targetFilePath)) AndAlso (MessageBox.Show(Me, String.Format("已存在文件""{0}""，是否覆盖？", targetFilePath), "配置导出", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> System.Windows.Forms.DialogResult.Yes) Then Exit Sub
            Dim docConfig As New ProjectXmlAndImge.docConfigLib()
            Dim xmlDoc As New Xml.XmlDocument
            Dim rootNode As Xml.XmlElement = xmlDoc.CreateElement("root")
            Dim rootNode2 As Xml.XmlNode = xmlDoc.AppendChild(rootNode)
            '实际上，UpdateCol是和m_dicXmlKeyRule绑定的
            If UpdateCol.Count = 0 Then
                ' With no pending names, goes straight to writing the dictionary as it stands.
                GoTo ForeachDic

            End If
            ' Pending edits are first pushed into m_dicXmlKeyRule the same way OK does it. The
            ' file then holds them, and the dictionary keeps them even if the dialog is afterwards
            ' closed without OK.
            For Each componentType As String In UpdateCol
                For Each dataitem As TypeRuleData In TypeRuleDatas
                    If dataitem.ElemName = componentType Then
                        Dim value As String = dataitem.KeyWords
                        ' A record with no keywords is written as an empty string rather than
                        ' Nothing.
                        If value Is Nothing Then value = ""
                        Dim num As Integer = dataitem.Num
                        Dim key As String = dataitem.ElemName
                        ChangeDic(key, value)
                        Exit For
                    End If
                Next
            Next
ForeachDic:
            ' Writes one param element per category with its name, holding one param child per
            ' element with name and tag attributes, which is the shape import and restore read.
            For Each item As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
                Dim rootNode3 As Xml.XmlElement = xmlDoc.CreateElement("param")
                rootNode3.SetAttribute("name", item.Key)
                For Each value As KeyValuePair(Of String, String) In item.Value
                    Dim rootNode4 As Xml.XmlElement = xmlDoc.CreateElement("param")
                    rootNode4.SetAttribute("name", value.Key)
                    rootNode4.SetAttribute("tag", value.Value)
                    rootNode3.AppendChild(rootNode4)
                Next
                rootNode2.AppendChild(rootNode3)
            Next
            ' The file is saved first, and EncryptionXml is then called on that saved path.
            xmlDoc.Save(saveFileDialog.FileName)
            docConfig.EncryptionXml(saveFileDialog.FileName)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "构件分类规则", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Commits pending edits: for each name in UpdateCol, the first TypeRuleData with that ElemName
    ''' supplies the keywords, and ChangeDic writes them into the caller's dictionary before the
    ''' dialog closes with OK.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        If UpdateCol Is Nothing Then Me.Close()
        If UpdateCol.Count = 0 Then Me.Close()
        For Each componentType As String In UpdateCol
            For Each dataitem As TypeRuleData In TypeRuleDatas
                If dataitem.ElemName = componentType Then
                    Dim value As String = dataitem.KeyWords
                    If value Is Nothing Then value = ""
                    Dim num As Integer = dataitem.Num
                    Dim key As String = dataitem.ElemName
                    ChangeDic(key, value)
                    ' Only the first record with the name is used, matching the first-match
                    ' lookups in the double-click handler and ChangeDic.
                    Exit For
                End If
            Next
        Next

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Finds the first category, in enumeration order, whose inner dictionary holds the element
    ''' name, and replaces that value. A name found in no category changes nothing.
    ''' </summary>
    Private Sub ChangeDic(ByVal componentType As String, ByVal keyValueString As String)
        '不论是在此窗体中编辑信息，还是保存到xml，都应当将编辑好的信息保存到内存中
        Dim item As KeyValuePair(Of String, Dictionary(Of String, String))
        For Each item In m_dicXmlKeyRule
            Dim value As KeyValuePair(Of String, String)
            For Each value In item.Value
                If value.Key.Equals(componentType) Then
                    ' The Return right after Remove and Add is required, because changing
                    ' item.Value while its For Each is running would make the next step of the
                    ' enumeration throw InvalidOperationException.
                    item.Value.Remove(value.Key)
                    item.Value.Add(componentType, keyValueString)
                    Return
                End If
            Next
        Next
    End Sub
    Private Sub DGVMappingFrom_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGVMappingFrom.DoubleClick
        ' Only column 2, the keyword cell, opens the editor. The name and old keywords are read
        ' before it opens, so that a change can be detected afterwards.
        If DGVMappingFrom.CurrentCell Is Nothing OrElse DGVMappingFrom.CurrentCell.ColumnIndex <> 2 Then
            Return
        End If
        Dim TypeRuleName As String = ""
        TypeRuleName = DGVMappingFrom.CurrentRow.Cells(1).Value.ToString()
        Dim TypeRuleKeyWord As String
        TypeRuleKeyWord = DGVMappingFrom.CurrentRow.Cells(2).Value
        Dim CurrentIndex As Integer
        CurrentIndex = DGVMappingFrom.CurrentRow.Index
        '这只是原来的分类码与名称的对应关系。
        Dim CategoryFrom As New CategoriesFrom
        CategoryFrom.Owner = Me
        ' CategoriesFrom receives the element name, the row index and the current keywords, with
        ' this form as its Owner.
        CategoryFrom.Inti(TypeRuleName, CurrentIndex, TypeRuleKeyWord)
        CategoryFrom.ShowDialog()
        CategoryFrom.Dispose()

        ' The edit counts only if column 2 of the current row differs afterwards from the value
        ' read before. For example, "a,b" before and "a,b" after returns with nothing recorded.
        If TypeRuleKeyWord = CStr(DGVMappingFrom.CurrentRow.Cells(2).Value) Then '如果编辑后返回值相同
            Return
        Else
            '构件类型名称列表
            If Not UpdateCol.Contains(TypeRuleName) Then
                ' The key and the item are both the name, so the Contains check above keeps a
                ' second edit of the same element from raising a duplicate-key error.
                UpdateCol.Add(TypeRuleName, TypeRuleName, Nothing, Nothing)
            End If

            ' The new value is copied into the first record with that name, which is what OK and
            ' export read later.
            For Each dataitem As TypeRuleData In TypeRuleDatas
                If dataitem.ElemName = TypeRuleName Then
                    dataitem.KeyWords = DGVMappingFrom.CurrentRow.Cells(2).Value
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwComponentType.BeforeSelect
        If (Me.tvwComponentType.SelectedNode Is Nothing) Then Exit Sub
        ' Setting BackColor to Nothing gives Color.Empty, so the node leaves the gray highlight
        ' and takes the tree's own color again.
        Me.tvwComponentType.SelectedNode.BackColor = Nothing
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwComponentType.AfterSelect
        If (Me.tvwComponentType.SelectedNode Is Nothing) Then Exit Sub
        Me.tvwComponentType.SelectedNode.BackColor = System.Drawing.Color.Gray
        Dim list As New List(Of String)
        ' Level 0 shows every record, level 1 shows the records named by the category's child
        ' nodes, and level 2 shows the one element.
        If tvwComponentType.SelectedNode.Level = 0 Then
            GetAllData()
        ElseIf tvwComponentType.SelectedNode.Level = 1 Then
            For Each child As TreeNode In tvwComponentType.SelectedNode.Nodes
                list.Add(child.Text)
            Next
            updateDGV(list)
        ElseIf tvwComponentType.SelectedNode.Level = 2 Then
            list.Add(tvwComponentType.SelectedNode.Text)
            updateDGV(list)
        End If
    End Sub
    ''' <summary>
    ''' Redraws the grid with the records of TypeRuleDatas whose ElemName is in nodeStrs, in list
    ''' order. Matching is by name alone, so a name that also appears under another category shows
    ''' that record too.
    ''' </summary>
    Public Sub updateDGV(ByVal nodeStrs As List(Of String))

        DGVMappingFrom.Rows.Clear()
        Dim i As Integer = 0
        For Each TypeRuleData As TypeRuleData In TypeRuleDatas
            If nodeStrs.Contains(TypeRuleData.ElemName) Then
                DGVMappingFrom.Rows.Insert(i)
                DGVMappingFrom.Rows.Item(i).Cells(0).Value = TypeRuleData.Num
                DGVMappingFrom.Rows.Item(i).Cells(1).Value = TypeRuleData.ElemName
                DGVMappingFrom.Rows.Item(i).Cells(2).Value = TypeRuleData.KeyWords
                DGVMappingFrom.Rows.Item(i).Cells(3).Value = TypeRuleData.ID
                i = i + 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same as updateDGV, but with no filter.
    ''' </summary>
    Public Sub GetAllData()
        DGVMappingFrom.Rows.Clear()
        Dim i As Integer = 0
        For Each TypeRuleData As TypeRuleData In TypeRuleDatas
            DGVMappingFrom.Rows.Insert(i)
            DGVMappingFrom.Rows.Item(i).Cells(0).Value = TypeRuleData.Num
            DGVMappingFrom.Rows.Item(i).Cells(1).Value = TypeRuleData.ElemName
            DGVMappingFrom.Rows.Item(i).Cells(2).Value = TypeRuleData.KeyWords
            DGVMappingFrom.Rows.Item(i).Cells(3).Value = TypeRuleData.ID
            i = i + 1
        Next
    End Sub

    ''' <summary>
    ''' An emptied box gets the gray placeholder back when focus leaves it.
    ''' </summary>
    Private Sub txtKeyword_Leave(sender As Object, e As EventArgs) Handles txtKeyword.Leave
        If txtKeyword.Text = "" Then
            txtKeyword.Text = "输入关键字"
            txtKeyword.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub txtKeyword_Enter(sender As Object, e As EventArgs) Handles txtKeyword.Enter
        If txtKeyword.Text = "输入关键字" Then
            txtKeyword.Text = ""
            txtKeyword.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Searches only the rows the grid currently shows. A search is therefore limited to the tree
    ''' selection, and a second search narrows the first result.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        If txtKeyword.Text = "输入关键字" Then
            Return
        End If
        ' Text that is empty or only spaces resets the grid to the tree selection instead. Tabs
        ' and other whitespace still count as search text.
        If (Not txtKeyword.Text = vbNullString) AndAlso (Not Replace(txtKeyword.Text, " ", "") = "") Then
            Dim lstDatas As New List(Of TypeRuleData)
            For i = 0 To DGVMappingFrom.Rows.Count - 1
                ' String.Contains is case-sensitive and ordinal, so "Wall" does not match "wall".
                If DGVMappingFrom.Rows.Item(i).Cells(2).Value.ToString.Contains(txtKeyword.Text) Then
                    Dim data As New TypeRuleData
                    data.Num = DGVMappingFrom.Rows.Item(i).Cells(0).Value.ToString
                    data.ElemName = DGVMappingFrom.Rows.Item(i).Cells(1).Value.ToString
                    data.KeyWords = DGVMappingFrom.Rows.Item(i).Cells(2).Value.ToString
                    data.ID = DGVMappingFrom.Rows.Item(i).Cells(3).Value.ToString
                    lstDatas.Add(data)
                End If
            Next
            ' Matches are copied out before Rows.Clear, because they are read from the very rows
            ' being cleared.
            DGVMappingFrom.Rows.Clear()
            Dim insertIndex As Integer = 0
            For Each TypeRuleData As TypeRuleData In lstDatas
                DGVMappingFrom.Rows.Insert(insertIndex)
                DGVMappingFrom.Rows.Item(insertIndex).Cells(0).Value = TypeRuleData.Num
                DGVMappingFrom.Rows.Item(insertIndex).Cells(1).Value = TypeRuleData.ElemName
                DGVMappingFrom.Rows.Item(insertIndex).Cells(2).Value = TypeRuleData.KeyWords
                DGVMappingFrom.Rows.Item(insertIndex).Cells(3).Value = TypeRuleData.ID
                insertIndex = insertIndex + 1
            Next
        Else
            Dim list As New List(Of String)
            If tvwComponentType.SelectedNode Is Nothing OrElse tvwComponentType.SelectedNode.Level = 0 Then
                GetAllData()
            ElseIf tvwComponentType.SelectedNode.Level = 1 Then
                For Each child As TreeNode In tvwComponentType.SelectedNode.Nodes
                    list.Add(child.Text)
                Next
                updateDGV(list)
            ElseIf tvwComponentType.SelectedNode.Level = 2 Then
                list.Add(tvwComponentType.SelectedNode.Text)
                updateDGV(list)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the default template GJXYTemplate.xml from the PropertyConfig folder next to the
    ''' running assembly.
    ''' </summary>
    Private Sub btnRestoreSetting_Click(sender As Object, e As EventArgs) Handles btnRestoreSetting.Click
        txtKeyword.Text = "输入关键字"
        txtKeyword.ForeColor = Color.Gray
        '读取配置表，m_dicXmlKeyRule
        Dim docConfig As New ProjectXmlAndImge.docConfigLib
        Dim deployXmlPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\" & "GJXYTemplate.xml"
        Dim xmlDoc As Xml.XmlDocument = docConfig.loadXml(deployXmlPath)
        ' A Nothing result leads to one EncryptionXml call on the file and a second load.
        If xmlDoc Is Nothing Then
            docConfig.EncryptionXml(deployXmlPath) '如果文件未加密，此处加密
            xmlDoc = docConfig.loadXml(deployXmlPath)
        End If
        Dim rootNode As Xml.XmlElement = xmlDoc.DocumentElement
        ' A duplicate category or element name in the template makes Add throw.
        Dim m_dicXmlKeyRuleLocal As New Dictionary(Of String, Dictionary(Of String, String))
        For Each node As Xml.XmlElement In rootNode.ChildNodes
            Dim name As String = node.GetAttribute("name")
            Dim newDict As New Dictionary(Of String, String)
            For Each snode As Xml.XmlElement In node.ChildNodes()
                Dim key As String = snode.GetAttribute("name")
                Dim value As String = snode.GetAttribute("tag")
                newDict.Add(key, value)
            Next
            m_dicXmlKeyRuleLocal.Add(name, newDict)
        Next

        Dim col As New List(Of String)
        DGVMappingFrom.Rows.Clear()
        ' Restore scope follows the tree selection: the root rebuilds everything, level 1 one
        ' category, level 2 one element. Only TypeRuleDatas, UpdateCol and the grid change, and
        ' m_dicXmlKeyRule keeps its values until OK; a restore names each restored element in UpdateCol.
        If tvwComponentType.SelectedNode Is Nothing OrElse tvwComponentType.SelectedNode.Level = 0 Then
            ' A root restore rebuilds TypeRuleDatas with the same numbering as
            ' DataGridViewBind_Load and lists every template name in UpdateCol, so OK rewrites all
            ' of them. ChangeDic only updates names already in m_dicXmlKeyRule, so template-only
            ' names are not added and names missing from the template keep their values.
            TypeRuleDatas.Clear()
            UpdateCol.Clear()
            Dim i As Integer = 0
            Dim item As KeyValuePair(Of String, Dictionary(Of String, String))
            For Each item In m_dicXmlKeyRuleLocal
                Dim value As KeyValuePair(Of String, String)
                For Each value In item.Value
                    DGVMappingFrom.Rows.Insert(i)
                    DGVMappingFrom.Rows.Item(i).Cells(0).Value = i
                    DGVMappingFrom.Rows.Item(i).Cells(1).Value = value.Key
                    DGVMappingFrom.Rows.Item(i).Cells(2).Value = value.Value
                    DGVMappingFrom.Rows.Item(i).Cells(3).Value = i
                    i = i + 1


                    Dim TypeRuleData As New TypeRuleData
                    TypeRuleData.Num = CStr(i)
                    TypeRuleData.ElemName = value.Key
                    TypeRuleData.KeyWords = value.Value
                    TypeRuleData.ID = CStr(i)
                    TypeRuleDatas.Add(TypeRuleData)
                    If Not UpdateCol.Contains(value.Key) Then UpdateCol.Add(value.Key, value.Key)
                Next
            Next
        ElseIf tvwComponentType.SelectedNode.Level = 1 Then
            '一级节点
            For Each item In m_dicXmlKeyRuleLocal
                ' Only the category matching the selected node's text is restored, and its grid
                ' rows are numbered from 0.
                If item.Key.Equals(tvwComponentType.SelectedNode.Text) Then
                    Dim i As Integer = 0
                    Dim value As KeyValuePair(Of String, String)
                    For Each value In item.Value
                        DGVMappingFrom.Rows.Insert(i)
                        DGVMappingFrom.Rows.Item(i).Cells(0).Value = i
                        DGVMappingFrom.Rows.Item(i).Cells(1).Value = value.Key
                        DGVMappingFrom.Rows.Item(i).Cells(2).Value = value.Value
                        DGVMappingFrom.Rows.Item(i).Cells(3).Value = i
                        i = i + 1
                        '判断关键字是否被更新
                        '不用判断，直接更新
                        For Each data As TypeRuleData In TypeRuleDatas
                            If Not UpdateCol.Contains(value.Key) Then UpdateCol.Add(value.Key, value.Key)
                            ' The old record is removed and a new one appended, so restored
                            ' records move to the end of TypeRuleDatas and appear last when the
                            ' grid is next built from it. Exit For is needed because the list
                            ' changed inside its own For Each.
                            If data.ElemName.Equals(value.Key) Then
                                TypeRuleDatas.Remove(data)
                                Dim typeRuleData As New TypeRuleData
                                ' Num and ID take i after the increment, so the first restored
                                ' element's record holds "1" while its row shows 0.
                                typeRuleData.Num = CStr(i)
                                typeRuleData.ElemName = value.Key
                                typeRuleData.KeyWords = value.Value
                                typeRuleData.ID = CStr(i)
                                TypeRuleDatas.Add(typeRuleData)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Next
        ElseIf tvwComponentType.SelectedNode.Level = 2 Then
            '只有二级节点，即只有构件类型名

            For Each item In m_dicXmlKeyRuleLocal
                Dim value As KeyValuePair(Of String, String)
                For Each value In item.Value
                    ' An element name found under several template categories is restored once per
                    ' category, and each pass adds a row at the top of the grid.
                    If Not value.Key.Equals(tvwComponentType.SelectedNode.Text) Then
                        Continue For
                    End If
                    '现有数据
                    For i As Integer = 0 To TypeRuleDatas.Count - 1
                        Dim data As TypeRuleData = TypeRuleDatas(i)
                        If Not data.ElemName.Equals(value.Key) Then
                            Continue For
                        End If
                        ' RemoveAt followed by Insert at the same index keeps the record's
                        ' position. Num and ID become "0", matching the row added at the top of
                        ' the grid.
                        TypeRuleDatas.RemoveAt(i)
                        Dim TypeRuleData1 As New TypeRuleData
                        TypeRuleData1.Num = CStr(0)
                        TypeRuleData1.ElemName = value.Key
                        TypeRuleData1.KeyWords = value.Value
                        TypeRuleData1.ID = CStr(0)
                        TypeRuleDatas.Insert(i, TypeRuleData1)
                        DGVMappingFrom.Rows.Insert(0)
                        DGVMappingFrom.Rows.Item(0).Cells(0).Value = 0
                        DGVMappingFrom.Rows.Item(0).Cells(1).Value = value.Key
                        DGVMappingFrom.Rows.Item(0).Cells(2).Value = value.Value
                        DGVMappingFrom.Rows.Item(0).Cells(3).Value = 0
                        If Not UpdateCol.Contains(value.Key) Then
                            UpdateCol.Add(value.Key, value.Key)
                        End If
                        ' Only the first record with the name is replaced.
                        Exit For
                    Next
                Next
            Next
        End If
    End Sub

End Class
End Namespace
