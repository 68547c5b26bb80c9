' Edits a two-level keyword rule table that maps each specialty to element names and their keyword
' strings, shown as a tree of specialties and elements beside a grid. The dictionary given to the
' constructor is kept by reference. The load fills the grid and a flat TypeRuleData list from it,
' and tree selection, search and restore redraw the grid from that list or from the grid itself,
' not from the dictionary. Double-click edits change only the list and queue an ElemName &
' Specialty key in UpdateCol; ChangeDic writes the queued values into the dictionary when OK or
' export runs. Import replaces the dictionary contents from an XML file, export writes the same
' param/name/tag layout, and restore reads a template file beside the assembly.
Imports ProjectXmlAndImge

Public Class TypeRuleForm
    Public col As New Collection
    ''' <summary>
    ''' One record per dictionary pair, in dictionary order after a load or import; tree filters
    ''' redraw the grid from here, so an edited keyword must be stored here to survive a filter
    ''' change.
    ''' </summary>
    Public TypeRuleDatas As New List(Of TypeRuleData)
    ''' <summary>
    ''' Suffix placed between BillKeyNameTemplate and .xml when restore builds the template path.
    ''' </summary>
    Public funName As String = ""
    Public treeview As TreeView = Nothing
    Public RowIndex As Integer = 0
    ''' <summary>
    ''' Specialty name to (element name to keyword string). The constructor replaces this instance
    ''' with the caller's dictionary, so changes made by ChangeDic and import are seen by the
    ''' caller.
    ''' </summary>
    Public m_dicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
    ''' <summary>
    ''' Each entry uses ElemName &amp; Specialty as both its key and its item. For Each
    ''' yields the items, while Contains and Remove use the keys.
    ''' </summary>
    Public UpdateCol As New Collection
    ''' <summary>
    ''' Only stores the dictionary; nothing reads it until the Load event fills the grid and the
    ''' tree.
    ''' </summary>
    Public Sub New(m_dicXmlKeyRule As Dictionary(Of String, Dictionary(Of String, String)))

        Me.m_dicXmlKeyRule = m_dicXmlKeyRule
        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    Private Sub TypeRuleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Grid and list are filled before the tree because InitTreeView selects the root node, and
        ' its AfterSelect handler redraws the grid from TypeRuleDatas.
        DataGridViewBind_Load()
        '初始化左侧树
        InitTreeView()
        ' Gray placeholder text; the Enter, Leave, search and restore handlers compare against or
        ' set this exact string, so it must match in all of them.
        txtKeyword.Text = "输入关键字"
        txtKeyword.ForeColor = Color.Gray
    End Sub

    ''' <summary>
    ''' 初始化左侧的树控件
    ''' </summary>
    Private Sub InitTreeView()
        tvwComponentType.Nodes.Clear()
        ' Level 0 is the single "all" node, level 1 one node per specialty, level 2 one node per
        ' element name; AfterSelect and the search button branch on these levels.
        tvwComponentType.Nodes.Add("全部")
        For Each m_Keyvaluepair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
            Dim m_TreeNode1 As TreeNode = tvwComponentType.Nodes(0).Nodes.Add(m_Keyvaluepair1.Key)
            For Each m_Keyvaluepair2 As KeyValuePair(Of String, String) In m_Keyvaluepair1.Value
                m_TreeNode1.Nodes.Add(m_Keyvaluepair2.Key)
            Next
        Next
        tvwComponentType.SelectedNode = tvwComponentType.Nodes(0)
        tvwComponentType.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' 绑定dgv的数据
    ''' </summary>
    Private Sub DataGridViewBind_Load()
        Me.DGVMappingFrom.Rows.Clear()
        Me.TypeRuleDatas.Clear()
        Dim n As Integer = 0
        For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
            For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value
                ' Inserting at n while the grid holds n rows appends the row. Cells 0 and 3 take n
                ' before the increment, the record's Num and ID after it: the first pair shows 0
                ' here but its record carries "1", which later redraws from TypeRuleDatas display.
                DGVMappingFrom.Rows.Insert(n)
                DGVMappingFrom.Rows(n).Cells(0).Value = n
                DGVMappingFrom.Rows(n).Cells(1).Value = m_KeyValuePair2.Key
                DGVMappingFrom.Rows(n).Cells(2).Value = m_KeyValuePair2.Value
                DGVMappingFrom.Rows(n).Cells(3).Value = n
                DGVMappingFrom.Rows(n).Cells(4).Value = m_KeyValuePair1.Key
                n = n + 1
                Dim m_TypeRuleData As New TypeRuleData
                m_TypeRuleData.Num = CStr(n)
                m_TypeRuleData.ElemName = m_KeyValuePair2.Key
                m_TypeRuleData.KeyWords = m_KeyValuePair2.Value
                m_TypeRuleData.ID = CStr(n)
                m_TypeRuleData.Specialty = m_KeyValuePair1.Key
                Me.TypeRuleDatas.Add(m_TypeRuleData)
            Next

        Next

    End Sub


    ''' <summary>
    ''' 导入设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnImportSetting_Click(sender As Object, e As EventArgs) Handles btnImportSetting.Click
        Try
            Dim m_OpenFileDialog As New OpenFileDialog
            m_OpenFileDialog.Title = "请打开配置文件"
            m_OpenFileDialog.Filter = "(*.xml)|*.xml"
            If m_OpenFileDialog.ShowDialog() <> DialogResult.OK Then
                Return
            End If
            Dim xmlpath As String = m_OpenFileDialog.FileName
            Dim docConfigLib As New ProjectXmlAndImge.docConfigLib

            Dim xmlDoc As Xml.XmlDocument = docConfigLib.loadXml(xmlpath)
            Dim xmlElem As Xml.XmlElement = xmlDoc.DocumentElement
            Dim newDicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
            ' Expected layout: a root, one element per specialty with a name attribute, each
            ' holding elements with name and tag attributes. A non-element child such as an XML
            ' comment fails the XmlElement cast and ends in the message box below.
            For Each ElemNode As Xml.XmlElement In xmlElem.ChildNodes
                Dim ElemNodeName As String = ElemNode.GetAttribute("name")
                Dim ElemNodeRulelist As New Dictionary(Of String, String)
                For Each ChildNode As Xml.XmlElement In ElemNode.ChildNodes
                    Dim ChildNodeName As String = ChildNode.GetAttribute("name")
                    Dim ChildNodeRulelist As String = ChildNode.GetAttribute("tag")
                    ' A repeated name within one discipline, or a repeated discipline, makes Add
                    ' throw before m_dicXmlKeyRule is changed.
                    ElemNodeRulelist.Add(ChildNodeName, ChildNodeRulelist)
                Next
                newDicXmlKeyRule.Add(ElemNodeName, ElemNodeRulelist)
            Next
            ' Cleared and refilled rather than reassigned, so the dictionary object the caller
            ' passed in receives the imported rules.
            m_dicXmlKeyRule.Clear()
            For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In newDicXmlKeyRule
                m_dicXmlKeyRule.Add(m_KeyValuePair1.Key, m_KeyValuePair1.Value)
            Next
            ' Queued keys belong to edits of the replaced rules, and the rebuilt list already
            ' holds the imported keywords, so nothing is left to write back.
            UpdateCol.Clear()
            DataGridViewBind_Load()
            InitTreeView()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "构件分类规则", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub btnOutPutSetting_Click(sender As Object, e As EventArgs) Handles btnOutPutSetting.Click
        Try
            Dim saveFileDialog As New SaveFileDialog
            saveFileDialog.Title = "请选择导出配置路径"
            saveFileDialog.Filter = "(*.xml)|*.xml"
            If saveFileDialog.ShowDialog() <> DialogResult.OK Then
                Return
            End If
            Dim savePath As String = saveFileDialog.FileName
            If System.IO.File.Exists(savePath) Then
                If MessageBox.Show(Me, String.Format("已存在文件""{0}""，是否覆盖？", savePath), "配置导出", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                    Return
                End If
            End If
            Dim docConfigLib As New ProjectXmlAndImge.docConfigLib
            Dim xmlDoc As New Xml.XmlDocument
            Dim xmlElem As Xml.XmlElement = xmlDoc.CreateElement("root")
            Dim xmlRoot As Xml.XmlNode = xmlDoc.AppendChild(xmlElem)
            ' Queued grid edits are written into m_dicXmlKeyRule first so the file contains them;
            ' UpdateCol is not cleared, so a later OK writes the same values again.
            If Me.UpdateCol.Count <> 0 Then

                For Each m_key As String In UpdateCol
                    For Each m_TypeRuleData In Me.TypeRuleDatas


                        ' Keys are the plain concatenation of element name then specialty, the
                        ' form the double-click handler queues; only the first matching record is
                        ' used.
                        If m_TypeRuleData.ElemName + m_TypeRuleData.Specialty = m_key Then
                            Dim keyString As String = m_TypeRuleData.KeyWords
                            If keyString Is Nothing Then
                                keyString = ""
                            End If
                            Dim num As Integer = CInt(m_TypeRuleData.Num)
                            Dim ElemName As String = m_TypeRuleData.ElemName
                            Dim Specialty As String = m_TypeRuleData.Specialty
                            ChangeDic(ElemName, keyString, Specialty)
                            Exit For
                        End If
                    Next
                Next

            End If
            ' Writes the layout the import handler reads: one param per specialty carrying name,
            ' containing one param per element carrying name and tag.
            For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule

                Dim ElemNodeXmlElem As Xml.XmlElement = xmlDoc.CreateElement("param")
                ElemNodeXmlElem.SetAttribute("name", m_KeyValuePair1.Key)
                For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value
                    Dim ChildNodeXmlElem As Xml.XmlElement = xmlDoc.CreateElement("param")
                    ChildNodeXmlElem.SetAttribute("name", m_KeyValuePair2.Key)
                    ChildNodeXmlElem.SetAttribute("tag", m_KeyValuePair2.Value)
                    ElemNodeXmlElem.AppendChild(ChildNodeXmlElem)
                Next
                xmlRoot.AppendChild(ElemNodeXmlElem)
            Next
            ' The document is saved first and then handed to EncryptionXml by path, so that call
            ' works on the written file rather than on xmlDoc.
            xmlDoc.Save(saveFileDialog.FileName)
            docConfigLib.EncryptionXml(saveFileDialog.FileName)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "构件分类规则", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        If Me.UpdateCol Is Nothing Then
            Me.Close()
        End If
        ' Close does not leave this handler, so execution goes on; with an empty UpdateCol the
        ' loop does nothing and the form still ends with DialogResult.OK.
        If Me.UpdateCol.Count = 0 Then
            Me.Close()
        End If

        ' Each queued key is resolved to its record in TypeRuleDatas, whose KeyWords hold the
        ' edited text; a Nothing keyword is written as an empty string.
        For Each m_key As String In UpdateCol
            For Each m_TypeRuleData In Me.TypeRuleDatas


                If m_TypeRuleData.ElemName & m_TypeRuleData.Specialty = m_key Then
                    Dim keyString As String = m_TypeRuleData.KeyWords
                    If keyString Is Nothing Then
                        keyString = ""
                    End If
                    Dim num As Integer = CInt(m_TypeRuleData.Num)
                    Dim ElemName As String = m_TypeRuleData.ElemName
                    Dim Specialty As String = m_TypeRuleData.Specialty
                    ChangeDic(ElemName, keyString, Specialty)
                    Exit For
                End If
            Next
        Next

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 添加或更新dic
    ''' </summary>
    ''' <param name="componentType">构件名称</param>
    ''' <param name="keyValueString">关键字</param>
    ''' <param name="Specialty">专业</param>
    Private Sub ChangeDic(componentType As String,
                          keyValueString As String,
                          Specialty As String)
        ' Replaces the keyword string of an existing specialty/element pair only; if either name
        ' is absent nothing changes, so this never adds entries. Example: ChangeDic("Beam", "KL",
        ' "Struct") updates m_dicXmlKeyRule("Struct")("Beam") only when both keys already exist.
        For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In Me.m_dicXmlKeyRule
            If m_KeyValuePair1.Key = Specialty Then
                For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value
                    If m_KeyValuePair2.Key.Equals(componentType) Then
                        ' The inner dictionary is changed while being enumerated; the immediate
                        ' Return means its enumerator is never advanced afterwards, which would
                        ' otherwise throw InvalidOperationException.
                        m_KeyValuePair1.Value.Remove(m_KeyValuePair2.Key)
                        m_KeyValuePair1.Value.Add(componentType, keyValueString)
                        Return
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub DGVMappingFrom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVMappingFrom.DoubleClick
        If Me.DGVMappingFrom.CurrentCell Is Nothing Then Return
        ' Only the keyword column opens the editor. Name, specialty and current keywords are read
        ' before the dialog so the cell can be compared afterwards.
        If Me.DGVMappingFrom.CurrentCell.ColumnIndex = 2 Then
            Dim ElemName As String = DGVMappingFrom.CurrentRow.Cells(1).Value.ToString
            Dim Specialty As String = DGVMappingFrom.CurrentRow.Cells(4).Value.ToString
            Dim KeyNames As String = CStr(DGVMappingFrom.CurrentRow.Cells(2).Value)
            Dim index As Integer = DGVMappingFrom.CurrentRow.Index
            Dim CurrenDataRuleForm As New CategoriesFrom
            CurrenDataRuleForm.Owner = Me
            CurrenDataRuleForm.Inti(ElemName, index, KeyNames)
            CurrenDataRuleForm.ShowDialog()


            ' An edit counts only when the keyword cell differs after the modal dialog returns.
            ' The dictionary is not touched here; only UpdateCol and the matching record change,
            ' and ChangeDic applies them on OK or export.
            If KeyNames <> CStr(Me.DGVMappingFrom.CurrentRow.Cells(2).Value) Then
                ' Collection.Add throws on a duplicate key, so a row edited twice is queued once.
                If Not UpdateCol.Contains(ElemName & Specialty) Then
                    UpdateCol.Add(ElemName & Specialty, ElemName & Specialty)
                End If

                For Each m_TypeRuleData In Me.TypeRuleDatas
                    If m_TypeRuleData.ElemName = ElemName AndAlso m_TypeRuleData.Specialty = Specialty Then
                        ' Storing the new text in the record keeps it across filter redraws, which
                        ' rebuild rows from TypeRuleDatas.
                        m_TypeRuleData.KeyWords = CStr(Me.DGVMappingFrom.CurrentRow.Cells(2).Value)
                        Exit For
                    End If
                Next


            End If

        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub TreeView1_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles tvwComponentType.BeforeSelect
        If tvwComponentType.SelectedNode Is Nothing Then Return
        ' Clears the highlight of the node being left; AfterSelect then grays the new one.
        tvwComponentType.SelectedNode.BackColor = Nothing
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwComponentType.AfterSelect
        If tvwComponentType.SelectedNode Is Nothing Then Return
        tvwComponentType.SelectedNode.BackColor = Color.Gray
        Dim nodeStrs As New List(Of String)
        ' Root shows every record; a specialty node shows its element names within that specialty;
        ' an element node shows that name under its parent specialty.
        If tvwComponentType.SelectedNode.Level = 0 Then
            GetAllData()
        ElseIf tvwComponentType.SelectedNode.Level = 1 Then
            For Each tv1 As TreeNode In tvwComponentType.SelectedNode.Nodes
                nodeStrs.Add(tv1.Text)
            Next
            updateDGV(nodeStrs, tvwComponentType.SelectedNode.Text)
        ElseIf tvwComponentType.SelectedNode.Level = 2 Then
            nodeStrs.Add(tvwComponentType.SelectedNode.Text)
            updateDGV(nodeStrs, tvwComponentType.SelectedNode.Parent.Text)
        End If
    End Sub
    ''' <summary>
    ''' 通过名称列表各专业来筛选要显示的数据（组件类型/构件类型）
    ''' </summary>
    ''' <param name="nodeStrs">名称列表</param>
    ''' <param name="Specialty">专业</param>
    Public Sub updateDGV(nodeStrs As List(Of String), Specialty As String)
        Me.DGVMappingFrom.Rows.Clear()
        Dim index As Integer = 0
        For Each m_TypeRuleData In TypeRuleDatas
            ' Specialty is matched by substring, so an empty string lets every specialty through
            ' and a specialty whose name contains the given text also matches. Example: nodeStrs
            ' {"Beam"} with Specialty "" shows Beam rows from all specialties.
            If Not m_TypeRuleData.Specialty.Contains(Specialty) Then

                Continue For
            End If
            If nodeStrs.Contains(m_TypeRuleData.ElemName) Then
                Me.DGVMappingFrom.Rows.Insert(index)
                ' Num and ID come from the record rather than from index, so rows keep the numbers
                ' they have in the full list.
                Me.DGVMappingFrom.Rows(index).Cells(0).Value = m_TypeRuleData.Num
                Me.DGVMappingFrom.Rows(index).Cells(1).Value = m_TypeRuleData.ElemName
                Me.DGVMappingFrom.Rows(index).Cells(2).Value = m_TypeRuleData.KeyWords
                Me.DGVMappingFrom.Rows(index).Cells(3).Value = m_TypeRuleData.ID
                Me.DGVMappingFrom.Rows(index).Cells(4).Value = m_TypeRuleData.Specialty
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取所有的数据
    ''' </summary>
    Public Sub GetAllData()
        Me.DGVMappingFrom.Rows.Clear()
        Dim index As Integer = 0
        ' Rows follow list order; records replaced by a specialty-level restore sit at the end of
        ' the list.
        For Each m_TypeRuleData In TypeRuleDatas
            Me.DGVMappingFrom.Rows.Insert(index)
            Me.DGVMappingFrom.Rows(index).Cells(0).Value = m_TypeRuleData.Num
            Me.DGVMappingFrom.Rows(index).Cells(1).Value = m_TypeRuleData.ElemName
            Me.DGVMappingFrom.Rows(index).Cells(2).Value = m_TypeRuleData.KeyWords
            Me.DGVMappingFrom.Rows(index).Cells(3).Value = m_TypeRuleData.ID
            Me.DGVMappingFrom.Rows(index).Cells(4).Value = m_TypeRuleData.Specialty
            index = index + 1
        Next
    End Sub


    Private Sub txtKeyword_Leave(sender As Object, e As EventArgs) Handles txtKeyword.Leave
        ' Puts the placeholder back when the box is left empty; the search button treats that text
        ' as no input.
        If txtKeyword.Text = "" Then
            txtKeyword.Text = "输入关键字"
            txtKeyword.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub txtKeyword_Enter(sender As Object, e As EventArgs) Handles txtKeyword.Enter
        ' Clears only the placeholder, so text the user typed stays when the box is entered again.
        If txtKeyword.Text = "输入关键字" Then
            txtKeyword.Text = ""
            txtKeyword.ForeColor = Color.Black
        End If
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' The placeholder means nothing was typed, so the grid is left as it is.
        If txtKeyword.Text = "输入关键字" Then
            Return
        End If
        ' Only spaces are stripped for the empty test; text of spaces alone goes to the branch
        ' that redraws by tree selection.
        If txtKeyword.Text <> Nothing AndAlso Replace(txtKeyword.Text, " ", "") <> "" Then
            Dim MatchTypeRuleDatas As New List(Of TypeRuleData)
            ' Searches the rows currently shown, not TypeRuleDatas, so repeated searches narrow an
            ' already filtered grid; the test is a case-sensitive substring match on the keyword
            ' column. Matches are copied out first because clearing the rows discards the values.
            For i As Integer = 0 To Me.DGVMappingFrom.Rows.Count - 1
                If Me.DGVMappingFrom.Rows(i).Cells(2).Value.ToString.Contains(txtKeyword.Text) Then
                    Dim m_TypeRuleData As New TypeRuleData
                    m_TypeRuleData.Num = Me.DGVMappingFrom.Rows(i).Cells(0).Value.ToString
                    m_TypeRuleData.ElemName = Me.DGVMappingFrom.Rows(i).Cells(1).Value.ToString
                    m_TypeRuleData.KeyWords = Me.DGVMappingFrom.Rows(i).Cells(2).Value.ToString
                    m_TypeRuleData.ID = Me.DGVMappingFrom.Rows(i).Cells(3).Value.ToString
                    m_TypeRuleData.Specialty = Me.DGVMappingFrom.Rows(i).Cells(4).Value.ToString
                    MatchTypeRuleDatas.Add(m_TypeRuleData)
                End If
            Next
            Me.DGVMappingFrom.Rows.Clear()
            Dim index As Integer = 0
            For Each m_MatchData As TypeRuleData In MatchTypeRuleDatas
                Me.DGVMappingFrom.Rows.Insert(index)
                Me.DGVMappingFrom.Rows(index).Cells(0).Value = m_MatchData.Num
                Me.DGVMappingFrom.Rows(index).Cells(1).Value = m_MatchData.ElemName
                Me.DGVMappingFrom.Rows(index).Cells(2).Value = m_MatchData.KeyWords
                Me.DGVMappingFrom.Rows(index).Cells(3).Value = m_MatchData.ID
                Me.DGVMappingFrom.Rows(index).Cells(4).Value = m_MatchData.Specialty
                index = index + 1
            Next
        Else
            Dim componentTypes As New List(Of String)
            If (tvwComponentType.SelectedNode Is Nothing) OrElse tvwComponentType.SelectedNode.Level = 0 Then
                GetAllData()
                Return
            ElseIf tvwComponentType.SelectedNode.Level = 1 Then
                For Each tvn As TreeNode In tvwComponentType.SelectedNode.Nodes
                    componentTypes.Add(tvn.Text)
                Next
                updateDGV(componentTypes, tvwComponentType.SelectedNode.Text)
                Return
            ElseIf tvwComponentType.SelectedNode.Level = 2 Then
                componentTypes.Add(tvwComponentType.SelectedNode.Text)
                ' Unlike AfterSelect, an empty specialty is passed here, so the element name is
                ' shown under every specialty that has it.
                updateDGV(componentTypes, "")
                Return
            End If
        End If

    End Sub

    Private Sub btnRestoreSetting_Click(sender As Object, e As EventArgs) Handles btnRestoreSetting.Click
        ' Restore never changes m_dicXmlKeyRule; it rewrites TypeRuleDatas, the grid and UpdateCol
        ' for the scope of the selected tree node, and what reaches the dictionary is decided
        ' later by OK or export through UpdateCol.
        Me.txtKeyword.Text = "输入关键字"
        Me.txtKeyword.ForeColor = Color.Gray
        Dim docConfigLib As New ProjectXmlAndImge.docConfigLib
        Dim xmlpath As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\BillKeyNameTemplate" + funName + ".xml"

        Dim xmlDoc As Xml.XmlDocument = docConfigLib.loadXml(xmlpath)
        ' When the first load gives Nothing, EncryptionXml is run on the template file and the
        ' load is tried once more.
        If xmlDoc Is Nothing Then
            docConfigLib.EncryptionXml(xmlpath)
            xmlDoc = docConfigLib.loadXml(xmlpath)
        End If
        Dim xmlElem As Xml.XmlElement = xmlDoc.DocumentElement
        ' Parsed the same way as an import, but into a local dictionary.
        Dim pm_dicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
        For Each ElemNode As Xml.XmlElement In xmlElem.ChildNodes
            Dim ElemNodeName As String = ElemNode.GetAttribute("name")
            Dim ElemNodeRulelist As New Dictionary(Of String, String)
            For Each ChildNode As Xml.XmlElement In ElemNode.ChildNodes
                Dim ChildNodeName As String = ChildNode.GetAttribute("name")
                Dim ChildNodeRulelist As String = ChildNode.GetAttribute("tag")
                ElemNodeRulelist.Add(ChildNodeName, ChildNodeRulelist)
            Next
            pm_dicXmlKeyRule.Add(ElemNodeName, ElemNodeRulelist)
        Next
        Dim FlagRegister As New List(Of String)
        '清空DGV
        Me.DGVMappingFrom.Rows.Clear()
        ' Whole-table restore: records are rebuilt from the template and every pair is queued, so
        ' OK rewrites each existing dictionary entry with its template keyword; template pairs
        ' absent from m_dicXmlKeyRule are ignored by ChangeDic. The tree is not rebuilt.
        If (tvwComponentType.SelectedNode Is Nothing) OrElse tvwComponentType.SelectedNode.Level = 0 Then
            Me.TypeRuleDatas.Clear()
            UpdateCol.Clear()
            Dim n As Integer = 0
            For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In pm_dicXmlKeyRule
                For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value
                    DGVMappingFrom.Rows.Insert(n)
                    DGVMappingFrom.Rows(n).Cells(0).Value = n
                    DGVMappingFrom.Rows(n).Cells(1).Value = m_KeyValuePair2.Key
                    DGVMappingFrom.Rows(n).Cells(2).Value = m_KeyValuePair2.Value
                    DGVMappingFrom.Rows(n).Cells(3).Value = n
                    DGVMappingFrom.Rows(n).Cells(4).Value = m_KeyValuePair1.Key
                    n = n + 1
                    Dim m_TypeRuleData As New TypeRuleData
                    m_TypeRuleData.Num = CStr(n)
                    m_TypeRuleData.ElemName = m_KeyValuePair2.Key
                    m_TypeRuleData.KeyWords = m_KeyValuePair2.Value
                    m_TypeRuleData.ID = CStr(n)
                    m_TypeRuleData.Specialty = m_KeyValuePair1.Key
                    Me.TypeRuleDatas.Add(m_TypeRuleData)
                    ' UpdateCol was cleared above, so each pair's key is added here once.
                    UpdateCol.Add(m_KeyValuePair2.Key & m_KeyValuePair1.Key, m_KeyValuePair2.Key & m_KeyValuePair1.Key)

                Next
            Next
        ElseIf tvwComponentType.SelectedNode.Level = 1 Then

            ' Specialty restore: only the specialty whose name equals the node text is read; n
            ' restarts at zero, so grid numbers and record numbers count within that specialty.
            For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In pm_dicXmlKeyRule

                If Not m_KeyValuePair1.Key.Equals(tvwComponentType.SelectedNode.Text) Then
                    Continue For
                End If
                Dim n As Integer = 0

                For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value
                    '重新加载dgv的数据
                    DGVMappingFrom.Rows.Insert(n)
                    DGVMappingFrom.Rows(n).Cells(0).Value = n
                    DGVMappingFrom.Rows(n).Cells(1).Value = m_KeyValuePair2.Key
                    DGVMappingFrom.Rows(n).Cells(2).Value = m_KeyValuePair2.Value
                    DGVMappingFrom.Rows(n).Cells(3).Value = n
                    DGVMappingFrom.Rows(n).Cells(4).Value = m_KeyValuePair1.Key
                    n = n + 1
                    '恢复数据
                    '从之前变化的data中找到匹配的值，将之前的删除，然后重新添加新的
                    For Each m_TypeRuleData As TypeRuleData In TypeRuleDatas
                        ' Pending keys for these entries are removed rather than added, so OK and
                        ' export leave their dictionary values as they are; only the records and
                        ' the grid take the template text.
                        If UpdateCol.Contains(m_KeyValuePair2.Key + m_KeyValuePair1.Key) Then
                            UpdateCol.Remove(m_KeyValuePair2.Key + m_KeyValuePair1.Key)
                        End If

                        If m_TypeRuleData.ElemName.Equals(m_KeyValuePair2.Key) AndAlso m_TypeRuleData.Specialty.Equals(m_KeyValuePair1.Key) Then


                            ' The list is changed inside its own For Each; the Exit For right
                            ' after keeps the enumerator from advancing and throwing. The
                            ' replacement is appended, so the record moves to the end of the list.
                            TypeRuleDatas.Remove(m_TypeRuleData)
                            Dim NewTypeRuleData As New TypeRuleData
                            NewTypeRuleData.Num = CStr(n)
                            NewTypeRuleData.ElemName = m_KeyValuePair2.Key
                            NewTypeRuleData.KeyWords = m_KeyValuePair2.Value
                            NewTypeRuleData.ID = CStr(n)
                            NewTypeRuleData.Specialty = m_KeyValuePair1.Key
                            TypeRuleDatas.Add(NewTypeRuleData)
                            Exit For
                        End If
                    Next


                Next
            Next

        ElseIf tvwComponentType.SelectedNode.Level = 2 Then


            For Each m_KeyValuePair1 As KeyValuePair(Of String, Dictionary(Of String, String)) In pm_dicXmlKeyRule

                For Each m_KeyValuePair2 As KeyValuePair(Of String, String) In m_KeyValuePair1.Value

                    ' Element restore: the name must equal the node text and the specialty must
                    ' contain the parent node's text as a substring, so several specialties can
                    ' match and each adds a row.
                    If Not m_KeyValuePair2.Key.Equals(tvwComponentType.SelectedNode.Text) OrElse Not m_KeyValuePair1.Key.Contains(tvwComponentType.SelectedNode.Parent.Text) Then
                        Continue For
                    End If


                    '恢复数据
                    For i As Integer = 0 To TypeRuleDatas.Count - 1
                        Dim m_TypeRuleData As TypeRuleData = TypeRuleDatas(i)

                        If m_TypeRuleData.ElemName.Equals(m_KeyValuePair2.Key) AndAlso m_TypeRuleData.Specialty.Equals(m_KeyValuePair1.Key) Then
                            TypeRuleDatas.RemoveAt(i)
                            Dim NewTypeRuleData As New TypeRuleData
                            NewTypeRuleData.Num = CStr(0)
                            NewTypeRuleData.ElemName = m_KeyValuePair2.Key
                            NewTypeRuleData.KeyWords = m_KeyValuePair2.Value
                            NewTypeRuleData.ID = CStr(0)
                            NewTypeRuleData.Specialty = m_KeyValuePair1.Key
                            TypeRuleDatas.Insert(i, NewTypeRuleData)
                            ' Each match is inserted at the top of the grid, which was cleared
                            ' above, so only restored rows are shown.
                            DGVMappingFrom.Rows.Insert(0)
                            DGVMappingFrom.Rows(0).Cells(0).Value = 0
                            DGVMappingFrom.Rows(0).Cells(1).Value = m_KeyValuePair2.Key
                            DGVMappingFrom.Rows(0).Cells(2).Value = m_KeyValuePair2.Value
                            DGVMappingFrom.Rows(0).Cells(3).Value = 0
                            DGVMappingFrom.Rows(0).Cells(4).Value = m_KeyValuePair1.Key
                            ' As in the specialty branch, the pending key is dropped instead of
                            ' queued.
                            If UpdateCol.Contains(m_KeyValuePair2.Key + m_KeyValuePair1.Key) Then
                                UpdateCol.Remove(m_KeyValuePair2.Key + m_KeyValuePair1.Key)
                            End If
                            Exit For
                        End If
                    Next

                Next
            Next


        End If
    End Sub
End Class
