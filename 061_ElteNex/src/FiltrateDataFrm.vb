' A modal filter dialog that narrows a model's attribute records through four cascading check-box
' trees: speciality/system/loop, level, component type and component name. A change in an upper
' tree rebuilds the data sources of the trees below it from attriModelList and re-checks all their
' nodes, so lower selections are reset whenever an upper selection changes. OK collects the
' records that match all four checked sets and appends their hash IDs to the list exposed by
' filtrateResultCptPropertyHashIDs, while Cancel empties that list. The search box hides
' component-name nodes whose cell text does not contain the typed text.
Imports RaldaZa.Az3D.Base.AzData
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes.Operations

Public Class FiltrateDataFrm

    Private documnet3D As ProjectDocument3D
    Private filtrateSpecData As FiltrateSpecialtyData
    Private attriModelList As List(Of AttributeIntegrationModel)

    ''' <summary>
    ''' Starts empty. sbtnOk_Click appends to it and sbtnCancel_Click clears it, so a caller reads
    ''' it after ShowDialog returns.
    ''' </summary>
    Private _filtrateResultCptPropertyHashIDs As New List(Of Integer)

    Public ReadOnly Property filtrateResultCptPropertyHashIDs As List(Of Integer)
        Get
            Return _filtrateResultCptPropertyHashIDs
        End Get
    End Property

    Public Sub New(ByVal doc As ProjectDocument3D)
        InitializeComponent()
        documnet3D = doc
    End Sub

    Private Sub FiltrateDataFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Init()
    End Sub

    Private Sub Init()
        ' The filter data object built from the document supplies both the speciality tree rows
        ' and AttrIntegModelList, so it must exist before either is read.
        filtrateSpecData = New FiltrateSpecialtyData(documnet3D)

        ' With KeyFieldName and ParentFieldName set, the tree builds its hierarchy from the flat
        ' row list by matching each row's ParentName to another row's Name.
        treeSpeciality.KeyFieldName = "Name"
        treeSpeciality.ParentFieldName = "ParentName"
        treeSpeciality.DataSource = filtrateSpecData.GetTreeNodeManage().GetAllData

        attriModelList = filtrateSpecData.AttrIntegModelList
        '默认全部选中
        SelectTreeListAll(True, treeSpeciality.Nodes)
        ' Selecting every node before collecting the level-2 nodes means the first binding
        ' includes every loop.
        treeSpeciality.ExpandAll()
        '2、重新绑定树节点
        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked).ToList

        Me.BingdLevelNumberList(checkNodeList)
    End Sub

    ''' <summary>
    ''' Level-2 nodes are treated as loops. Their parent's name is parsed as an AzSystemType and
    ''' their grandparent's name as an AzSpecialityType. Records matching any checked loop are
    ''' merged without repeats, then the level tree is rebound and the cascade continues downward.
    ''' </summary>
    Private Sub BingdLevelNumberList(ByVal nodeList As List(Of TreeListNode))
        Dim filtrateList = New List(Of AttributeIntegrationModel)
        For Each node In nodeList
            Dim nodeData = CType(treeSpeciality.GetDataRecordByNode(node), TreeNodeData)
            ' Enum.Parse runs inside the lambda for every record, and it throws if a parent name
            ' is not a member name of the enum.
            Dim modelList = attriModelList.Where(Function(x) (x.SpecialtyType = [Enum].Parse(GetType(AzSpecialityType), nodeData.Parent.Parent.Name) AndAlso x.SystemType = [Enum].Parse(GetType(AzSystemType), nodeData.Parent.Name) AndAlso x.SystemLoopName = nodeData.Name))
            
            For Each item In modelList
                If Not filtrateList.Contains(item) Then filtrateList.Add(item)
            Next
        Next

        Dim levelList = (From c In filtrateList Select c.LevelNumber).Distinct
        ' Level names are sorted by their numeric part. For "2层" and "10层", stripping "层" gives 2
        ' and 10, so "10层" comes first, which is not string order. A name that still has other
        ' non-digit text makes CInt throw.
        Dim modelNmberList = From str In levelList Select Name = str, Nmber = CInt(str.Replace("层", ""))
                             Order By Nmber Descending


        ' Only Name is bound, so each level node's display text is the raw LevelNumber string,
        ' which later GetDisplayText(0) calls compare against records.
        treeLevel.DataSource = (From str In modelNmberList Select New With {.Name = str.Name}).ToList
        SelectTreeListAll(True, treeLevel.Nodes)
        ' Every distinct level is passed on because all level nodes were just checked.
        Me.BingCptTypeList(filtrateList, levelList.ToList)

    End Sub

    ''' <summary>
    ''' Keeps records whose level is in levelList, binds their distinct component types, checks them
    ''' all, and passes every type on so the name tree is rebuilt too.
    ''' </summary>
    Private Sub BingCptTypeList(ByVal list As List(Of AttributeIntegrationModel), ByVal levelList As List(Of String))
        Dim filtrateList = From c In list Where levelList.Contains(c.LevelNumber)
        Dim cptTypeList = From c In filtrateList Select c.CptType Distinct
        treeCptType.DataSource = (From str In cptTypeList Select New With {.Name = str}).ToList
        SelectTreeListAll(True, treeCptType.Nodes)
        Me.BingCptNameList(filtrateList.ToList, cptTypeList.ToList)
    End Sub

    ''' <summary>
    ''' Binds the distinct names of the records whose type is in typeList and checks them all. This
    ''' is the last tree in the cascade.
    ''' </summary>
    Private Sub BingCptNameList(ByVal list As List(Of AttributeIntegrationModel), ByVal typeList As List(Of String))
        treeCptName.DataSource = (From c In list Where typeList.Contains(c.CptType) Select c.CptName Distinct
                                  Select New With {.Name = CptName}).ToList
        SelectTreeListAll(True, treeCptName.Nodes)
    End Sub

#Region "筛选"

    Private Sub treeSpeciality_AfterCheckNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeSpeciality.AfterCheckNode
        '1、先找到处于选中状态的树节点：3层级子节点I层中的所有子节点
        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked).ToList
        BingdLevelNumberList(checkNodeList)
    End Sub

    Private Sub treeLevel_AfterCheckNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeLevel.AfterCheckNode
        Me.BingdCptTypeList()
    End Sub

    Private Sub treeCptType_AfterCheckNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeCptType.AfterCheckNode
        Me.BingdCptNameList()
    End Sub

    ''' <summary>
    ''' Runs after the level tree's checks change. It rebuilds the candidate records from the
    ''' checked loops and only the checked levels, then leaves the level tree as it is and rebinds
    ''' the type and name trees.
    ''' </summary>
    Private Sub BingdCptTypeList()
        Dim filtrateList = New List(Of AttributeIntegrationModel)

        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked)

        ' Display text is compared with LevelNumber, so it must match the bound level name
        ' exactly.
        Dim levelList = (From item In treeLevel.GetAllCheckedNodes Where item.Checked Select item.GetDisplayText(0)).ToList
        For Each node In checkNodeList
            Dim nodeData = CType(treeSpeciality.GetDataRecordByNode(node), TreeNodeData)
            Dim modelList = attriModelList.Where(Function(x) (x.SpecialtyType = [Enum].Parse(GetType(AzSpecialityType), nodeData.Parent.Parent.Name) AndAlso x.SystemType = [Enum].Parse(GetType(AzSystemType), nodeData.Parent.Name) AndAlso x.SystemLoopName = nodeData.Name AndAlso levelList.Contains(x.LevelNumber)))

            For Each item In modelList
                If Not filtrateList.Contains(item) Then filtrateList.Add(item)
            Next
        Next
        BingCptTypeList(filtrateList, levelList)
    End Sub

    ''' <summary>
    ''' Runs after the component-type tree's checks change. The type tree is not rebound, so its
    ''' check states persist, and only the name tree is rebuilt from records matching the checked
    ''' loops, levels and types.
    ''' </summary>
    Private Sub BingdCptNameList()
        Dim filtrateList = New List(Of AttributeIntegrationModel)

        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked)


        Dim levelList = (From item In treeLevel.GetAllCheckedNodes Where item.Checked Select item.GetDisplayText(0)).ToList


        Dim cptTypeList = (From item In treeCptType.GetAllCheckedNodes Where item.Checked Select item.GetDisplayText(0)).ToList


        For Each node In checkNodeList
            Dim nodeData = CType(treeSpeciality.GetDataRecordByNode(node), TreeNodeData)
            Dim modelList = attriModelList.Where(Function(x) (x.SpecialtyType = [Enum].Parse(GetType(AzSpecialityType), nodeData.Parent.Parent.Name) AndAlso x.SystemType = [Enum].Parse(GetType(AzSystemType), nodeData.Parent.Name) AndAlso x.SystemLoopName = nodeData.Name AndAlso levelList.Contains(x.LevelNumber) AndAlso cptTypeList.Contains(x.CptType)))

            For Each item In modelList
                If Not filtrateList.Contains(item) Then filtrateList.Add(item)
            Next
        Next

        BingCptNameList(filtrateList, cptTypeList)
    End Sub

    Private Sub sbtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnSearch.Click
        ' The operation visits every node of treeCptName. An empty pattern matches every node
        ' because Contains("") is true, which makes an empty search show all names again.
        Dim filterOperation = New FilterNodeOperation(CStr(IIf(String.IsNullOrEmpty(txtSearch.Text), "", txtSearch.Text)))
        treeCptName.NodesIterator.DoOperation(filterOperation)
    End Sub

#End Region

#Region "全部选中、全部去除"

    Private Sub sbtnSpecialitySelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnSpecialitySelectAll.Click
        SelectTreeListAll(True, treeSpeciality.Nodes)
        '2、重新绑定树节点
        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked).ToList
        BingdLevelNumberList(checkNodeList)
    End Sub

    ''' <summary>
    ''' Sets the check state of each node at every depth by recursing into children.
    ''' </summary>
    Private Sub SelectTreeListAll(ByVal chek As Boolean, ByVal nodes As TreeListNodes)
        For Each node As TreeListNode In nodes
            node.Checked = chek
            If node.HasChildren Then
                Me.SelectTreeListAll(chek, node.Nodes)
            End If
        Next
    End Sub

    Private Sub sbtnSpecialityClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnSpecialityClear.Click
        SelectTreeListAll(False, treeSpeciality.Nodes)
        '2、重新绑定树节点
        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked).ToList
        Me.BingdLevelNumberList(checkNodeList)
    End Sub

    Private Sub sbtnLevelSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnLevelSelectAll.Click
        SelectTreeListAll(True, treeLevel.Nodes)
        '2、重新绑定树节点
        BingdCptTypeList()
    End Sub

    Private Sub sbtnLevelClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnLevelClear.Click
        SelectTreeListAll(False, treeLevel.Nodes)
        '2、重新绑定树节点
        BingdCptTypeList()
    End Sub

    Private Sub sbtnCptTypeSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnCptTypeSelectAll.Click
        SelectTreeListAll(True, treeCptType.Nodes)
        '2、重新绑定树节点
        BingdCptNameList()
    End Sub

    Private Sub sbtnCptTypeClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnCptTypeClear.Click
        SelectTreeListAll(False, treeCptType.Nodes)
        '2、重新绑定树节点
        BingdCptNameList()
    End Sub


    ''' <summary>
    ''' The name tree has nothing below it, so only check states change here and nothing is rebound.
    ''' </summary>
    Private Sub sbtnCptNameSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnCptNameSelectAll.Click
        SelectTreeListAll(True, treeCptName.Nodes)
    End Sub

    Private Sub sbtnCptNameClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtnCptNameClear.Click
        SelectTreeListAll(False, treeCptName.Nodes)
    End Sub

#End Region

#Region "搜索"

    Private Sub txtSearch_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        ' Chr(13) is the Enter key, so pressing Enter in the search box runs the same search as
        ' the button.
        If e.KeyChar = Chr(13) Then
            Me.sbtnSearch_Click(sender, e)
        End If
    End Sub

    Private Sub txtSearch_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.EditValueChanged
        Dim txtEdit = CType(sender, TextEdit)
        ' When the text is emptied, the search is rerun with an empty pattern so that previously
        ' hidden names reappear.
        If String.IsNullOrEmpty(txtEdit.EditValue.ToString()) Then
            Me.sbtnSearch_Click(sender, e)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Enter in TextEdit1 first checks the levels typed there, then rebuilds types and names from
    ''' the resulting level checks.
    ''' </summary>
    Private Sub txtLevel_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextEdit1.KeyPress
        '如果按下的是回车
        If e.KeyChar = Chr(13) Then
            Me.FiletLevelList()
            Me.BingdCptTypeList()
        End If
    End Sub

    ''' <summary>
    ''' Splits the typed text on "," or "、" and checks every level whose name without "层" equals an
    ''' entry. For "3,5", node "5层" becomes "5" and is checked. It only adds checks and never clears
    ''' them. Entries are not trimmed, so "3, 5" yields " 5", which matches nothing.
    ''' </summary>
    Private Sub FiletLevelList()
        Dim str = TextEdit1.Text
        If Not String.IsNullOrEmpty(str) Then
            Dim layerArray() As String = New String() {str}
            If str.IndexOf("、") >= 0 OrElse str.IndexOf(",") >= 0 Then
                layerArray = str.Split(New Char() {","c, "、"c})
            End If
            Dim strValue = String.Empty

            For Each node As TreeListNode In treeLevel.Nodes
                ' node(0) reads the first column's value, which is the bound level name.
                strValue = node(0).ToString().Replace("层", "")

                If layerArray.Contains(strValue) Then
                    node.Checked = True
                End If
            Next

        End If
    End Sub


    ''' <summary>
    ''' Filters on all four trees at once. Records are kept only if their loop, level, type and name
    ''' are all checked. Records are merged without repeats, but hash IDs shared by several records
    ''' are appended once per record.
    ''' </summary>
    Private Sub sbtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnOk.Click

        Dim filtrateList = New List(Of AttributeIntegrationModel)


        Dim checkNodeList = treeSpeciality.GetAllCheckedNodes.Where(Function(x) (x.Level = 2) AndAlso x.Checked)


        Dim levelList = (From node In treeLevel.GetAllCheckedNodes Where node.Checked Select node.GetDisplayText(0)).ToList

        Dim cptTypeList = (From node In treeCptType.GetAllCheckedNodes Where node.Checked Select node.GetDisplayText(0)).ToList

        Dim cptNameList = (From node In treeCptName.GetAllCheckedNodes Where node.Checked Select node.GetDisplayText(0)).ToList

        For Each node In checkNodeList
            Dim nodeData = CType(treeSpeciality.GetDataRecordByNode(node), TreeNodeData)
            Dim modelList = attriModelList.Where(Function(x) (x.SpecialtyType = [Enum].Parse(GetType(AzSpecialityType), nodeData.Parent.Parent.Name) AndAlso x.SystemType = [Enum].Parse(GetType(AzSystemType), nodeData.Parent.Name) AndAlso x.SystemLoopName = nodeData.Name AndAlso levelList.Contains(x.LevelNumber) AndAlso cptTypeList.Contains(x.CptType) AndAlso cptNameList.Contains(x.CptName)))

            For Each item In modelList
                If Not filtrateList.Contains(item) Then filtrateList.Add(item)
            Next
        Next

        For Each item In filtrateList
            _filtrateResultCptPropertyHashIDs.AddRange(item.HashIDList)
        Next

        ' Setting DialogResult is what tells ShowDialog's caller that the result list is filled.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    Private Sub sbtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtnCancel.Click
        _filtrateResultCptPropertyHashIDs.Clear()
        ' Cancel returns DialogResult.No rather than Cancel, so callers should test for OK.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    ''' <summary>
    ''' A TreeListOperation that NodesIterator.DoOperation invokes once per node to show or hide it
    ''' against a fixed search pattern.
    ''' </summary>
    Public Class FilterNodeOperation
        Inherits TreeListOperation
        Private pattern As String

        Public Sub New(ByVal _pattern As String)
            pattern = _pattern
        End Sub

        ''' <summary>
        ''' A matching node is shown and its direct parent is re-shown even if the parent itself did
        ''' not match. A node that does not match is hidden.
        ''' </summary>
        Public Overrides Sub Execute(ByVal node As TreeListNode)
            If Me.NodeContainsPattern(node, Me.pattern) Then
                node.Visible = True
                If node.ParentNode IsNot Nothing Then
                    node.ParentNode.Visible = True
                End If
            Else
                node.Visible = False
            End If
        End Sub

        Private Function NodeContainsPattern(ByVal node As TreeListNode, ByVal pattern As String) As Boolean
            For Each column As DevExpress.XtraTreeList.Columns.TreeListColumn In node.TreeList.Columns
                ' Upper-casing both sides makes the match case-insensitive, and a hit in any
                ' column is enough.
                If node.GetValue(column).ToString().ToUpper().Contains(pattern.ToUpper()) Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class
End Class
