' Provides a user control that pairs a tree (treeCpt_QD) with a tabbed grid control
' (tabContRulesParameters) for editing calculation parameters, calculation rules and project
' outputs. SelectTab rebuilds the tree from the current tab's list. Selecting a tree node fills
' the tab control with filtered copies of the three source lists held here. The add, delete, clear
' and replace handlers edit ProjectOutputDataSource directly and then re-run SelectTreeNode so the
' grids show the change. Restore, import and export clicks are passed on to the host through
' events.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraGrid.Views.Base
Imports System.ComponentModel
Public Class TreeTabControlRulesParametersvb


    ''' <summary>
    ''' Empty lists passed to the tab control whenever no usable leaf node is selected, so the grids
    ''' show nothing instead of stale rows.
    ''' </summary>
    Private TempNullParametersList As New List(Of CalculationParametersModel)
    Private TempNullRulesList As New List(Of CalcuRulesModel)
    Private TempNullProjectOutputList As New List(Of CalculationProjectOutputModel)
    ''' <summary>
    ''' Starts as an empty list, and the setter ignores Nothing, so ProjectOutputDataSource never
    ''' returns Nothing and callers can filter it without a null check.
    ''' </summary>
    Private _projectOutputDataSource As List(Of CalculationProjectOutputModel) = New List(Of CalculationProjectOutputModel)

    ''' <summary>
    ''' 恢复默认点击事件
    ''' </summary>
    <Description("恢复默认点击事件")>
    Public Event BtnRestoreDefault_ClickEvent(sender As Object, e As EventArgs)
    ''' <summary>
    ''' 恢复当前点击事件
    ''' </summary>
    <Description("恢复当前点击事件")>
    Public Event BtnRestoreNow_ClickEvent(sender As Object, e As EventArgs, treeNode As TreeNode)
    ''' <summary>
    ''' 导入计算设置点击事件
    ''' </summary>
    <Description("导入计算设置点击事件")>
    Public Event BtnImportRules_ClickEvent(sender As Object, e As EventArgs)
    ''' <summary>
    ''' 导出计算设置点击事件
    ''' </summary>
    <Description("导出计算设置点击事件")>
    Public Event BtnExportRules_ClickEvent(sender As Object, e As EventArgs)
    ''' <summary>
    ''' 是否展开树节点
    ''' </summary>
    ''' <returns></returns>
    <Description("是否展开树节点")>
    <DisplayName("是否展开树节点")>
    Public Property IsTreeExpandAll As Boolean
    ''' <summary>
    ''' 计算参数对象数据
    ''' </summary>
    ''' <returns></returns>
    <Description("计算参数对象数据")>
    <DisplayName("计算参数对象数据")>
    <Browsable(false)>
    Public Property CalculationParametersDataSource As List(Of CalculationParametersModel)
    ''' <summary>
    ''' 计算参数对象数据
    ''' </summary>
    ''' <returns></returns>
    <Browsable(false)>
    <DisplayName("计算参数对象数据")>
    <Description("计算参数对象数据")>
    Public Property RulesDataSource As List(Of CalcuRulesModel)
    ''' <summary>
    ''' 项目输出对象数据
    ''' </summary>
    ''' <returns></returns>
    <Browsable(false)>
    <DisplayName("项目输出对象数据")>
    <Description("项目输出对象数据")>
    Public Property ProjectOutputDataSource As List(Of CalculationProjectOutputModel)
        Get
            Return _projectOutputDataSource
        End Get
        Set(value As List(Of CalculationProjectOutputModel))
            If value IsNot Nothing Then _projectOutputDataSource = value
        End Set
    End Property

    Private Sub sbtnExpand_Click(sender As Object, e As EventArgs) Handles sbtnExpand_QD.Click
        treeCpt_QD.ExpandAll()
    End Sub

    ''' <summary>
    ''' Resets the current node's highlight before collapsing, then selects the first child of the
    ''' first root. That selection fires BeforeSelect and AfterSelect, which move the highlight and
    ''' refill the grids.
    ''' </summary>
    Private Sub sbtnShrinkage_Click(sender As Object, e As EventArgs) Handles sbtnShrinkage_QD.Click
        If treeCpt_QD.SelectedNode IsNot Nothing Then treeCpt_QD.SelectedNode.BackColor = Color.White
        treeCpt_QD.CollapseAll()
        If treeCpt_QD.Nodes.Count > 0 AndAlso treeCpt_QD.Nodes(0).Nodes.Count > 0 Then
            treeCpt_QD.SelectedNode = treeCpt_QD.Nodes(0).Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Also handles the tab control's restore-current event. RaiseEvent runs the handlers
    ''' synchronously, so any list changes they make, for example through GrdRestoreNowData, are
    ''' already in place when SelectTreeNode re-filters for the same node.
    ''' </summary>
    Private Sub sbtnRestoreNow_Click(sender As Object, e As EventArgs) Handles sbtnRestoreNow_QD.Click, tabContRulesParameters.ProjectOutputRestoreCurrentEvent
        Dim treeNode = treeCpt_QD.SelectedNode
        RaiseEvent BtnRestoreNow_ClickEvent(sender, e, treeNode)
        If treeNode IsNot Nothing Then
            SelectTreeNode(treeNode)
        End If
    End Sub
    '恢复当前刷新界面
    Public Sub GrdRestoreNowData(paramlist As List(Of CalculationParametersModel), rulesList As List(Of CalcuRulesModel), projetOutPutList As List(Of CalculationProjectOutputModel))
        ' Replaces the entries in the active tab's source list that fall under the selected node
        ' with the matching entries from the supplied list. Replaced entries end up at the end of
        ' the source list. A childless root exits at once, and a root that has children matches no
        ' branch.
        Dim selectNode = treeCpt_QD.SelectedNode
        If selectNode Is Nothing OrElse (selectNode.Level = 0 And selectNode.Nodes.Count = 0) Then Exit Sub
        Select Case Me.tabContRulesParameters.TabText
            Case "计算参数"
                If selectNode.Level = 2 Then
                    ' Level 2 is an alias node: the root is the specialty, the parent is the
                    ' component and the node is the alias. Example: Structure > Beam > A removes
                    ' every entry with those three values and appends paramlist's entries with the
                    ' same three values.
                    Dim templist = CalculationParametersDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Parent.Text AndAlso x.CptName = selectNode.Parent.Text AndAlso x.AliasAttributeValue = selectNode.Text).ToList
                    ' Removes the entries through the ToList snapshot rather than while
                    ' enumerating the source list itself.
                    For i = 0 To templist.Count - 1
                        Dim templistobje = templist(i)
                        CalculationParametersDataSource.Remove(templistobje)
                    Next
                    CalculationParametersDataSource.AddRange(paramlist.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Parent.Text AndAlso x.CptName = selectNode.Parent.Text AndAlso x.AliasAttributeValue = selectNode.Text).ToList)
                ElseIf selectNode.Level = 1 Then
                    Dim templist2 = CalculationParametersDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList
                    For i = 0 To templist2.Count - 1
                        Dim templistobje2 = templist2(i)
                        CalculationParametersDataSource.Remove(templistobje2)
                    Next
                    CalculationParametersDataSource.AddRange(paramlist.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList)
                End If
            Case "计算设置"
                ' A root has no Parent, so it is excluded here. Otherwise the parent's text is the
                ' specialty and the node's text is the component.
                If selectNode.Parent Is Nothing Then Exit Sub
                Dim templist = RulesDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList
                For i = 0 To templist.Count - 1
                    Dim templistobje = templist(i)
                    RulesDataSource.Remove(templistobje)
                Next
                RulesDataSource.AddRange(rulesList.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList)
            Case "项目输出"
                ' Only childless level-1 component nodes are restored on this tab.
                If selectNode.Level = 1 AndAlso selectNode.Nodes.Count = 0 Then
                    Dim templist = ProjectOutputDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList
                    For i = 0 To templist.Count - 1
                        Dim templistobje = templist(i)
                        ProjectOutputDataSource.Remove(templistobje)
                    Next
                    ProjectOutputDataSource.AddRange(projetOutPutList.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList)
                End If
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Builds a two-level tree: one root per distinct specialty name, with one child per distinct
    ''' CptName under it. Returns Nothing for an empty list, so callers check the count first.
    ''' </summary>
    Private Function RulesTree(list As List(Of CalcuRulesModel)) As List(Of TreeNode)
        If list Is Nothing OrElse list.Count = 0 Then Return Nothing
        Dim treeList As List(Of TreeNode) = New List(Of TreeNode)
        For Each item In list.Select(Function(x) x.SpecialtyData.Name).Distinct
            Dim itemNode As TreeNode = New TreeNode(item)
            treeList.Add(itemNode)
            For Each it In list.Where(Function(x) x.SpecialtyData.Name = item).Select(Function(x) x.CptName).Distinct
                itemNode.Nodes.Add(it)
            Next
        Next
        Return treeList
    End Function

    ''' <summary>
    ''' Builds up to three levels: specialty, component, then distinct AliasAttributeValue. Only
    ''' entries with a non-empty AttributeValue add third-level nodes, so a component whose entries
    ''' all have empty AttributeValue stays a leaf at level 1.
    ''' </summary>
    Private Function ParametersTree(list As List(Of CalculationParametersModel)) As List(Of TreeNode)
        If list Is Nothing OrElse list.Count = 0 Then Return Nothing
        Dim treeList As List(Of TreeNode) = New List(Of TreeNode)
        For Each item In list.Select(Function(x) x.SpecialtyData.Name).Distinct
            Dim itemNode As TreeNode = New TreeNode(item)
            treeList.Add(itemNode)
            For Each it In list.Where(Function(x) x.SpecialtyData.Name = item).Select(Function(x) x.CptName).Distinct
                Dim cptNode = itemNode.Nodes.Add(it)
                For Each nm In list.Where(Function(x) x.SpecialtyData.Name = item And x.CptName = it And Not String.IsNullOrEmpty(x.AttributeValue)).Select(Function(x) x.AliasAttributeValue).Distinct
                    cptNode.Nodes.Add(nm)
                Next
            Next
        Next
        Return treeList
    End Function

    ''' <summary>
    ''' Only a leaf below the roots loads data, and the tab control receives new filtered lists. Add
    ''' or remove on those lists therefore does not reach the source lists, which is why the project
    ''' output handlers edit the source and call this again.
    ''' </summary>
    Private Sub SelectTreeNode(n As TreeNode)
        If n.Level > 0 AndAlso n.Nodes.Count = 0 Then
            tabContRulesParameters.RulesDataSource = RulesDataSource.Where(Function(x) x.SpecialtyData.Name = n.Parent.Text AndAlso x.CptName = n.Text).ToList
            tabContRulesParameters.ProjectOutputDataSource = ProjectOutputDataSource.Where(Function(x) x.SpecialtyData.Name = n.Parent.Text AndAlso x.CptName = n.Text).ToList
            ' A level-2 node filters parameters by specialty, component and alias. Any other leaf
            ' filters by specialty and component only.
            If n.Level = 2 Then
                tabContRulesParameters.CalculationParametersDataSource = CalculationParametersDataSource.Where(Function(x) x.SpecialtyData.Name = n.Parent.Parent.Text AndAlso x.CptName = n.Parent.Text AndAlso x.AliasAttributeValue = n.Text).ToList
            Else
                tabContRulesParameters.CalculationParametersDataSource = CalculationParametersDataSource.Where(Function(x) x.SpecialtyData.Name = n.Parent.Text AndAlso x.CptName = n.Text).ToList
            End If
        Else
            tabContRulesParameters.RulesDataSource = TempNullRulesList
            tabContRulesParameters.CalculationParametersDataSource = TempNullParametersList
            tabContRulesParameters.ProjectOutputDataSource = TempNullProjectOutputList
        End If
    End Sub

    ''' <summary>
    ''' The "计算参数" tab builds the tree from parameters, and every other tab, "项目输出" included, builds
    ''' it from RulesDataSource. An empty source list exits right after the tree is cleared, so the
    ''' panel and selection code below does not run.
    ''' </summary>
    Private Sub SelectTab()
        treeCpt_QD.Nodes.Clear()
        If Me.tabContRulesParameters.TabText = "计算参数" Then
            If CalculationParametersDataSource Is Nothing OrElse CalculationParametersDataSource.Count = 0 Then
                Exit Sub
            End If
            Dim treeList = ParametersTree(CalculationParametersDataSource)
            For Each item In treeList
                treeCpt_QD.Nodes.Add(item)
            Next
        Else
            If RulesDataSource Is Nothing OrElse RulesDataSource.Count = 0 Then
                Exit Sub
            End If
            Dim treeList = RulesTree(RulesDataSource)
            For Each item In treeList
                treeCpt_QD.Nodes.Add(item)
            Next
        End If
        ' The "项目输出" tab hides Panel2 of SplitContainer1.
        If Me.tabContRulesParameters.TabText = "项目输出" Then
            SplitContainer1.Panel2Collapsed = True
        Else
            SplitContainer1.Panel2Collapsed = False
        End If
        If _isTreeExpandAll Then treeCpt_QD.ExpandAll()
        ' Chooses a default node. For the parameter tree Structure > Beam > A, Beam has children
        ' and A does not, so A is selected. For the rules tree Structure > Beam, Beam is selected.
        ' If A also had children, nothing is selected.
        If treeCpt_QD.Nodes.Count > 0 Then
            Dim rulesParamter = treeCpt_QD.Nodes(0)
            If rulesParamter.Nodes.Count > 0 Then
                Dim projectSpec = rulesParamter.Nodes(0)
                If projectSpec.Nodes.Count > 0 Then
                    Dim firstCpt = projectSpec.Nodes(0)
                    If firstCpt.Nodes.Count > 0 Then

                    Else
                        treeCpt_QD.SelectedNode = firstCpt
                    End If
                Else
                    treeCpt_QD.SelectedNode = projectSpec
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives the tab control empty lists before the tree is rebuilt, so the grids stay empty until
    ''' a node is selected.
    ''' </summary>
    Public Sub InitUIData()
        tabContRulesParameters.RulesDataSource = TempNullRulesList
        tabContRulesParameters.CalculationParametersDataSource = TempNullParametersList
        tabContRulesParameters.ProjectOutputDataSource = TempNullProjectOutputList
        SelectTab()
    End Sub
    ''' <summary>
    ''' Refreshes the tab control first, then rebuilds the tree, which reselects a default node.
    ''' </summary>
    Public Sub RefreshData()
        tabContRulesParameters.RefreshData()
        SelectTab()
    End Sub
    Private Sub treeCpt_QD_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeCpt_QD.AfterSelect
        ' Highlights the new selection. BeforeSelect returns the previous node to white, so only
        ' one node appears highlighted.
        treeCpt_QD.SelectedNode.BackColor = Color.LightSkyBlue
        Dim n = treeCpt_QD.SelectedNode
        If n IsNot Nothing Then
            SelectTreeNode(n)
        End If

    End Sub

    Private Sub TreeTabControlRulesParametersvb_Load(sender As Object, e As EventArgs) Handles Me.Load
        SelectTab()
    End Sub

    Private Sub TabControlRulesParameters_QD_TabChangeEvent(sender As Object, e As EventArgs) Handles tabContRulesParameters.TabChangeEvent
        SelectTab()
    End Sub
    Private Sub TabControlRulesParameters_QD_ProjectOutputAddEvent(sender As Object, e As EventArgs) Handles tabContRulesParameters.ProjectOutputAddEvent
        Dim selectNode = treeCpt_QD.SelectedNode
        If selectNode IsNot Nothing Then
            ' Project outputs can be added only under a childless level-1 component node.
            If selectNode.Level = 1 AndAlso selectNode.Nodes.Count = 0 Then
                ' Collects ProjectCode values across the whole specialty, not just this component,
                ' so new codes are numbered per specialty.
                Dim prolist = (From pro In ProjectOutputDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text)
                                Select pro.ProjectCode).ToList
                Dim proCodestrmin As String = "PC"
                Dim proCodestr = "PC"
                Dim intersList = New List(Of Integer)
                For Each pr In prolist
                    ' Strips "PC" and converts the remaining text to Integer on Add. Example: PC1
                    ' and PC3 give 1 and 3, so the new code is PC4. With no codes at all, the new
                    ' code is PC1.
                    Dim intval = pr.Replace(proCodestr, "")
                    intersList.Add(intval)
                Next
                If intersList.Count = 0 Then
                    proCodestrmin = proCodestr & 1
                Else
                    proCodestrmin = proCodestr & (intersList.Max + 1)
                End If
                Dim tempSpecode As AzSpecialityType = 0
                ' Parses the parent node's text as an AzSpecialityType name. On failure, TryParse
                ' leaves the default value 0.
                [Enum].TryParse(selectNode.Parent.Text, tempSpecode)
                ProjectOutputDataSource.Add(New CalculationProjectOutputModel(tempSpecode, selectNode.Text, proCodestrmin, ""))
            End If
            SelectTreeNode(selectNode)
        End If
    End Sub
    Private Sub tabContRulesParameters_ProjectOutputDeleteEvent(sender As Object, e As EventArgs, selectOjb As Object) Handles tabContRulesParameters.ProjectOutputDeleteEvent
        Dim selectNode = treeCpt_QD.SelectedNode
        If selectNode IsNot Nothing Then
            If selectNode.Level = 1 AndAlso selectNode.Nodes.Count = 0 Then
                Dim proobje = CType(selectOjb, CalculationProjectOutputModel)
                ' Finds the first entry under the selected specialty and component with the same
                ' ProjectCode as the grid row. If no entry matches, Remove finds nothing to
                ' remove.
                Dim deletePro = ProjectOutputDataSource.FirstOrDefault(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text AndAlso x.ProjectCode = proobje.ProjectCode)
                ProjectOutputDataSource.Remove(deletePro)
            End If
            SelectTreeNode(selectNode)
        End If
    End Sub
    ''' <summary>
    ''' Handles the clear event by removing every project output of the selected component.
    ''' </summary>
    Private Sub TabControlRulesParameters_QD_ProjectOutputDeleteEvent(sender As Object, e As EventArgs) Handles tabContRulesParameters.ProjectOutputClearEvent
        Dim selectNode = treeCpt_QD.SelectedNode
        If selectNode IsNot Nothing Then
            If selectNode.Level = 1 AndAlso selectNode.Nodes.Count = 0 Then
                Dim templist As List(Of CalculationProjectOutputModel) = ProjectOutputDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList
                For i = 0 To templist.Count - 1
                    Dim templistobje = templist(i)
                    ProjectOutputDataSource.Remove(templistobje)
                Next
            End If
            SelectTreeNode(selectNode)
        End If
    End Sub

    ''' <summary>
    ''' Restore-default and import only relay the click to the host. Each also handles the matching
    ''' event from the tab control.
    ''' </summary>
    Private Sub sbtnRestoreDefault_QD_Click(sender As Object, e As EventArgs) Handles sbtnRestoreDefault_QD.Click, tabContRulesParameters.ProjectOutputRestoreAllEvent
        RaiseEvent BtnRestoreDefault_ClickEvent(sender, e)
    End Sub

    Private Sub sbtnImportRules_QD_Click(sender As Object, e As EventArgs) Handles sbtnImportRules_QD.Click, tabContRulesParameters.ProjectOutputImputEvent
        RaiseEvent BtnImportRules_ClickEvent(sender, e)
    End Sub

    Private Sub sbtnExportRules_QD_Click(sender As Object, e As EventArgs) Handles sbtnExportRules_QD.Click
        RaiseEvent BtnExportRules_ClickEvent(sender, e)
    End Sub

    ''' <summary>
    ''' Returns the outgoing selection to white before the selection changes.
    ''' </summary>
    Private Sub treeCpt_QD_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles treeCpt_QD.BeforeSelect
        If treeCpt_QD.SelectedNode Is Nothing Then Exit Sub
        treeCpt_QD.SelectedNode.BackColor = Color.White
    End Sub

    Private Sub sbtnReplace_Click(sender As Object, e As EventArgs) Handles tabContRulesParameters.ProjectOutputReplaceEvent
        ' Offers the same-named component under the other specialties as a source. On OK, the
        ' selected component's outputs are replaced by copies of the rows chosen in the dialog.
        Dim treeNodeList = SameItemNode()
        Using frm = New frmReplaceItem(treeNodeList, ProjectOutputDataSource)
        If frm.ShowDialog() = DialogResult.OK Then
            Dim selectNode = treeCpt_QD.SelectedNode
            ' Using still disposes the dialog on this early exit.
            If selectNode Is Nothing OrElse selectNode.Parent Is Nothing Then Exit Sub
            If selectNode IsNot Nothing Then
                ' Existing outputs are removed only for a childless level-1 node, but the copying
                ' below runs for any node that has a parent.
                If selectNode.Level = 1 AndAlso selectNode.Nodes.Count = 0 Then
                    Dim templist As List(Of CalculationProjectOutputModel) = ProjectOutputDataSource.Where(Function(x) x.SpecialtyData.Name = selectNode.Parent.Text AndAlso x.CptName = selectNode.Text).ToList
                    For i = 0 To templist.Count - 1
                        Dim templistobje = templist(i)
                        ProjectOutputDataSource.Remove(templistobje)
                    Next
                End If
            End If
            Dim tempSpecode As AzSpecialityType = 0
            [Enum].TryParse(selectNode.Parent.Text, tempSpecode)
            ' GetSelectedRows returns row handles, and GetRow resolves each one to its data
            ' object. Each copy keeps the row's component, code, name and Dw, but takes the
            ' selected node's specialty. Example: choosing rows from Architecture > Beam while
            ' Structure > Beam is selected adds them as Structure entries.
            For Each i In frm.gvwProjectOutput.GetSelectedRows
                Dim rowdata = CType(frm.gvwProjectOutput.GetRow(i), CalculationProjectOutputModel)
                Dim newdata = New CalculationProjectOutputModel(tempSpecode, rowdata.CptName, rowdata.ProjectCode, rowdata.ProjectName, rowdata.Dw)
                ProjectOutputDataSource.Add(newdata)
            Next
            SelectTreeNode(selectNode)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Requires a selected node that has a parent. Scans each root other than the selected node's
    ''' parent for a direct child with the same text.
    ''' </summary>
    Private Function SameItemNode() As List(Of TreeNode)
        Dim node = treeCpt_QD.SelectedNode
        Dim newList As List(Of TreeNode) = New List(Of TreeNode)
        For Each itemnode As TreeNode In treeCpt_QD.Nodes
            For Each nameNode As TreeNode In itemnode.Nodes
                If nameNode.Text.Equals(node.Text) Then
                    If Not itemnode.Text.Equals(node.Parent.Text) Then
                        ' TreeNode.Clone also copies the child nodes, so the clone is cleared and
                        ' only the matching child is added back. Cloning keeps the nodes in the
                        ' live tree from being re-parented into the dialog's tree.
                        Dim cloneItem As TreeNode = itemnode.Clone
                        cloneItem.Nodes.Clear()
                        cloneItem.Nodes.Add(CType(nameNode.Clone, TreeNode))
                        newList.Add(cloneItem)
                        ' Only the first matching child per root is taken.
                        Exit For
                    End If
                End If
            Next
        Next
        Return newList
    End Function
End Class
