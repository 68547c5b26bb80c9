' Builds a form that runs a batch calculation over user-selected linked Revit documents, floors
' and specialty/component-type pairs. On load it fills the specialty/type tree from the XML
' configuration and the linked-model tree from ListRevitLinkDoc. Pressing calculate walks each
' checked document, rebuilds the floor tree from that document's levels, and hands the checked
' floors and grouped specialty/type selections to CommonCalculate. Counters and error lists in
' PubModule are reset before the run and read afterwards to write a log file and show the result
' window.
Imports DevExpress.XtraTreeList.Nodes
Imports RaldaZa.Az3D.Base
Imports AZPropertyOperation

''' <summary>
''' 全体批量说明文本
''' </summary>
Public Class AZAllElemCalcFrm_GALROLIN
    '单个专业处理
    Public IsSingleDog As Boolean = False

    ''' <summary>
    ''' Must be assigned before the form loads, because the Load handler passes it straight to
    ''' TreeRevitModelLoad, which sorts it.
    ''' </summary>
    Public Property ListRevitLinkDoc As List(Of RevitLinkDocument)
#Region "计算方法"
    ''' <summary>
    ''' 计算  组织参数信息 处理计算事件
    ''' </summary>
    Private Sub btnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalc.Click

        CalcFun()

    End Sub
    Private Sub CalcFun()
        ' The single-specialty flag is read once, so every document in this run uses the same
        ' value.
        Dim isSingle = IsSingleDog
        Dim calcProgress = New FormProgress
        Try

            ' PubModule state is shared across runs, so counters and the error list are cleared
            ' here before CalcAllCPT_4_6 adds to them and CalcResultShow reads them.
            PubModule.sucCount = 0
            PubModule.errCount = 0
            PubModule.errElemList.Clear()
            ' Documents are processed in tree order, which follows each document's Order value.
            For Each curRevitDoc In GetCheckedTreeRevitLineDoc()

                Dim CalcTarget = New CommonCalculate(curRevitDoc.Doc)
                Dim BPropert As New AZPropertyOperation.BaseProperty(curRevitDoc.Doc, AZCommInit.CommInit.AzXmlConfig3D(), AZCommInit.CommInit.ProjectDocment3DManager)
                '更新楼层信息用于选择
                TreeFloorLoad(BPropert, True)

                ' The calculator receives the BaseProperty whose levels were just loaded, so floor
                ' numbers and property lookups refer to the same document.
                CalcTarget.ChangeBaseProperty(BPropert)
                ' The floor tree was rebuilt with every node checked just above, so the floor list
                ' passed here holds all levels of the current document.
                If (CalcTarget.CalcAllCPT_4_6(GetCheckedTreeFloorNumber(), GetCheckedTreeCPTSpecTypeListNode(), isSingle, chkAccessories.Checked)) Then
                End If
            Next
        Catch ex As Exception
            ' An exception in any document ends the loop, so later documents are not calculated,
            ' but the Finally block still reports what was counted.
            MessageBox.Show("运行出错" + ex.ToString(), "错误")
        Finally
            ' Results are logged and shown only when the calculation has set PubModule.times.
            If Not String.IsNullOrEmpty(PubModule.times) Then
                PubModule.errInfoLog = PubModule.m_doc.PathName.ToString() + ":" + PubModule.errInfoLog
                Dim currentPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                ' The log folder sits beside the running assembly: an assembly at C:\App\x.dll
                ' gives C:\App\日志.
                Dim targetPath As String = currentPath.Substring(0, currentPath.LastIndexOf("\")) + "\日志"
                PeltaTia.FileHelpClass.FileWrite(targetPath, PubModule.errInfoLog)
                Dim ResultShow = New CalcResultShow()
                ResultShow.Init(PubModule.times, PubModule.errElemList, PubModule.sucCount)
                ResultShow.Show()
            End If
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' 关闭事件实现
    ''' </summary>
    Private Sub btnColse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "获取节点"
    ''' <summary>
    ''' Reads only direct children of the root node, converting each stored level Number back to an
    ''' integer; the root's own check state is ignored.
    ''' </summary>
    Private Function GetCheckedTreeFloorNumber() As List(Of Integer)
        Dim listLevel As New List(Of Integer)
        For Each f As TreeListNode In trvFloor.Nodes(0).Nodes
            If (f.Checked) Then
                listLevel.Add(CInt(f.GetValue(0)))
            End If
        Next
        Return listLevel
    End Function

    ''' <summary>
    ''' Each child node's Tag holds the RevitLinkDocument set in TreeRevitModelLoad.
    ''' </summary>
    Private Function GetCheckedTreeRevitLineDoc() As List(Of RevitLinkDocument)
        Dim listDoc As New List(Of RevitLinkDocument)
        For Each f As TreeListNode In treeRevitModelName.Nodes(0).Nodes
            If (f.Checked) Then
                listDoc.Add(f.Tag)
            End If
        Next
        Return listDoc
    End Function
    ''' <summary>
    ''' Groups checked leaves by type name: the same type checked under specialties A and B yields
    ''' one entry whose SpecialityList is [A, B].
    ''' </summary>
    Private Function GetCheckedTreeCPTTypeNode() As List(Of CPTTypeSpecialityList)
        Dim listCPTTypeNode As New List(Of CPTTypeSpecialityList)
        Dim List1 As CPTTypeSpecialityList = Nothing

        For Each f As TreeListNode In trvCPTType.Nodes(0).Nodes
            For Each f1 As TreeListNode In f.Nodes
                If (f1.Checked) Then

                    List1 = listCPTTypeNode.Where(Function(x) x.TypeName = f1.GetValue(0)).FirstOrDefault

                    If List1 Is Nothing Then
                        List1 = New CPTTypeSpecialityList()
                        List1.TypeName = CStr(f1.GetValue(0))
                        List1.SpecialityList.Add(CStr(f1.ParentNode.GetValue(0)))
                        listCPTTypeNode.Add(List1)
                    Else
                        List1.SpecialityList.Add(CStr(f1.ParentNode.GetValue(0)))
                    End If

                End If
            Next
        Next
        Return listCPTTypeNode
    End Function


    ''' <summary>
    ''' Groups checked leaves by their parent specialty, so each specialty with at least one checked
    ''' type gives one entry listing those type names in tree order.
    ''' </summary>
    Private Function GetCheckedTreeCPTSpecTypeListNode() As List(Of CPTSpecialityTypeList)
        Dim listCPTSpecTypeListNode As New List(Of CPTSpecialityTypeList)
        Dim List1 As CPTSpecialityTypeList = Nothing

        For Each f As TreeListNode In trvCPTType.Nodes(0).Nodes
            For Each f1 As TreeListNode In f.Nodes
                If (f1.Checked) Then
                    List1 = listCPTSpecTypeListNode.FirstOrDefault(Function(x) x.Speciality = f1.ParentNode.GetValue(0))
                    If List1 Is Nothing Then
                        List1 = New CPTSpecialityTypeList()
                        List1.Speciality = CStr(f1.ParentNode.GetValue(0))
                        List1.TypeNameList.Add(CStr(f1.GetValue(0)))
                        listCPTSpecTypeListNode.Add(List1)
                    Else
                        List1.TypeNameList.Add(CStr(f1.GetValue(0)))
                    End If

                End If
            Next
        Next
        Return listCPTSpecTypeListNode
    End Function
#End Region

    ''' <summary>
    ''' 加载楼层选择信息树
    ''' </summary>
    Private Sub TreeFloorLoad(ByVal bPropert As AZPropertyOperation.BaseProperty, Optional ByVal isChecked As Boolean = False)
        ' Clearing first keeps levels from a previously processed document out of the tree.
        Me.trvFloor.Nodes.Clear()
        ' Level data is re-initialised on each call so GetLevelListInfo reflects the document
        ' bound to bPropert.
        bPropert.AnewInitAllLevelSortDic()
        Dim oRootNode = trvFloor.AppendNode(New Object() {"楼层"}, 0)
        oRootNode.Checked = isChecked
        Dim listLevel As List(Of LevelDBModel) = bPropert.GetLevelListInfo()
        ' Levels are listed highest Number first; each node's value is that Number, which
        ' GetCheckedTreeFloorNumber reads back.
        For Each lev In listLevel.OrderByDescending(Function(x) x.Number)
            Dim oNode = trvFloor.AppendNode(New Object() {lev.Number}, oRootNode)
            oNode.Checked = isChecked
        Next
        trvFloor.ExpandAll()
    End Sub

    Private Sub TreeCPTTypeLoad()
        Dim oRootNode = trvCPTType.AppendNode(New Object() {"专业"}, 0)
        Dim oNode As TreeListNode

        For Each Spec As SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D().SpecialtysByCptTypeList
            ' The "全部" specialty is skipped, so only concrete specialties appear as selectable
            ' parents.
            If Spec.Name = "全部" Then Continue For

            oNode = trvCPTType.AppendNode(New Object() {Spec.Name}, oRootNode)
            For Each typeItem As ClassificationItem In Spec.ClassificationItemList
                trvCPTType.AppendNode(New Object() {typeItem.Name}, oNode)
            Next
        Next

        oRootNode.Expand()
    End Sub

    ''' <summary>
    ''' Only the root receives isChecked; document nodes keep their default state, so the user
    ''' checks them individually.
    ''' </summary>
    Private Sub TreeRevitModelLoad(ByVal listDoc As List(Of RevitLinkDocument), Optional ByVal isChecked As Boolean = False)
        Dim oRootNode As TreeListNode = treeRevitModelName.AppendNode(New Object() {"链接模型"}, 0)
        oRootNode.Checked = isChecked
        For Each doc In listDoc.OrderBy(Function(x) x.Order)
            Dim oNode As TreeListNode = treeRevitModelName.AppendNode(New Object() {doc.IndividualName}, oRootNode)
            oNode.Tag = doc
        Next

        treeRevitModelName.ExpandAll()
    End Sub

    Private Sub AZAllElemCalcFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TreeCPTTypeLoad()
        TreeRevitModelLoad(ListRevitLinkDoc)

    End Sub


    ''' <summary>
    ''' Sets every ancestor, including the root, to the given state: for root R, child A and node n,
    ''' it sets A and then R. The caller must ensure currNode has a parent.
    ''' </summary>
    Private Sub setParentNodeCheckedState(ByVal currNode As TreeNode, ByVal state As System.Boolean)
        Dim parentNode As TreeNode = currNode.Parent
        parentNode.Checked = state
        ' If the current parent node has a parent...

        ' recursively set the parent's parent (etc..) nodes to the same state
        If currNode.Parent.Parent IsNot Nothing Then
            setParentNodeCheckedState(currNode.Parent, state)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first recursion applies the state to every descendant, not just direct children.
    ''' </summary>
    Private Sub setChildNodeCheckedState(ByVal currNode As TreeNode, ByVal state As System.Boolean)
        Dim nodes As TreeNodeCollection = currNode.Nodes
        If nodes.Count > 0 Then
            For Each cn As TreeNode In nodes
                cn.Checked = state
                setChildNodeCheckedState(cn, state)
            Next cn
        End If
    End Sub

    Private Sub trvFloor_AfterCheck(sender As Object, e As TreeViewEventArgs)

        ' Only mouse-driven changes are handled, so the Checked assignments made by the helper
        ' methods do not re-enter this logic.
        If e.Action = TreeViewAction.ByMouse Then
            ' Checking a node checks its subtree only, while unchecking also clears all ancestors,
            ' since a parent cannot remain checked once one of its children is unchecked.
            If e.Node.Checked Then
                setChildNodeCheckedState(e.Node, True)
            ElseIf Not e.Node.Checked Then
                setChildNodeCheckedState(e.Node, False)
                If Not e.Node.Parent Is Nothing Then
                    setParentNodeCheckedState(e.Node, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same propagation rules as the floor tree: mouse checks go down, and mouse unchecks
    ''' go both down and up.
    ''' </summary>
    Private Sub trvCPTType_AfterCheck(sender As Object, e As TreeViewEventArgs)

        If e.Action = TreeViewAction.ByMouse Then
            If e.Node.Checked Then
                setChildNodeCheckedState(e.Node, True)
            ElseIf Not e.Node.Checked Then
                setChildNodeCheckedState(e.Node, False)
                If Not e.Node.Parent Is Nothing Then
                    setParentNodeCheckedState(e.Node, False)
                End If
            End If
        End If
    End Sub

End Class
