' Handles the toolbar buttons of the physical-quantity tree: pasting copied components into chosen
' systems, bulk-filling the formula, multiple, reserve and factor columns on selected rows,
' expanding or collapsing group nodes, locating graphics, summing the selection, and a find-next
' search. Most fill handlers follow the same order: check that PhysicalQuantityItem is set and the
' button is usable, collect the selected nodes whose rows are component data, open an input
' dialog, then write the value into a tree column with SetValue. The two search handlers share
' lisFilterDataObj and barTxtQuantitySearch.Tag: the first rebuilds the match list and resets Tag,
' the second uses Tag as the index of the last shown match. GetComponentTypes reads the same
' selection to decide which components the property grid shows.
Imports DevExpress.XtraBars
Imports System.Text.RegularExpressions
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.SpecialForm
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Component

Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits UserControl


#Region "数据设置"
    ''' <summary>
    ''' 粘贴其它工程中的物理量
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnPasteOtherProjectDataTo_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnPasteOtherProjectDataTo.ItemClick
        If PhysicalQuantityItem Is Nothing Then Return
        If barBtnPasteOtherProjectDataTo.Visibility = BarItemVisibility.Never OrElse Not barBtnPasteOtherProjectDataTo.Enabled Then Return
        Dim cpnCount As Integer = 0
        ' Returns component and XML pairs from the clipboard and sets cpnCount by reference, which
        ' is used at the end to report ignored rows; Nothing means there is nothing that can be
        ' pasted.
        Dim cpnSelArr As KeyValuePair(Of AzComponent, XElement)() = GetComponentFromClipboard(cpnCount)
        If cpnSelArr Is Nothing Then
            MessageBox.Show(Me, "无法粘贴构件，不存在已复制的构件或当前分项工程不支持所复制的构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim selSysForm As New SystemSelectForm(PhysicalQuantityItem.KindProject.SystemManager)
        ' Cancelling the system choice exits before any row is inserted.
        If selSysForm.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim resultQuantitySet As New List(Of RaldaZa.AzCommon3D.AzData.PhysicalQuantity)
        For Each obj In selSysForm.SelectedSystems
            For Each pq In cpnSelArr
                ' Each clipboard component is inserted once per selected system, so 2 components
                ' pasted into 3 systems give up to 6 rows.
                Dim quantityData = PhysicalQuantityItem.InsertPhysicalQuantity(obj, pq.Key)
                ' A returned row that already has a formula or multiple is treated as an existing
                ' identical component and skipped. Only fresh rows are filled from the clipboard
                ' XML and counted, so pasting never overwrites what the user entered.
                If Not String.IsNullOrEmpty(quantityData.Formula) OrElse Not String.IsNullOrEmpty(quantityData.Multiple) Then
                    Continue For
                End If
                quantityData.DeserializeFromXmlNode(pq.Value)
                resultQuantitySet.Add(quantityData)
            Next
        Next
        ' When every pair was skipped, the tree is not refreshed and only the message is shown.
        If resultQuantitySet.Count = 0 Then
            MessageBox.Show(Me, "无法粘贴构件，因为当前系统已存在属性一样的相同构件，可直接修改对应构件的计算式；或者当前分项工程不支持所复制的构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The data item is refreshed before the control so the new rows exist as tree nodes before
        ' FindNodeByKeyID searches for them.
        PhysicalQuantityItem.RefreshData(False, -1)
        RefreshData(False)
        ' Focus goes to the first pasted row, and the loop then adds every pasted row to the
        ' selection.
        tlPhysicalQuantity.FocusedNode = tlPhysicalQuantity.FindNodeByKeyID(resultQuantitySet(0).ID)
        For Each rowData In resultQuantitySet
            Dim curNode = tlPhysicalQuantity.FindNodeByKeyID(rowData.ID)
            If curNode IsNot Nothing Then
                curNode.Selected = True
            End If
        Next
        ' The expected total is clipboard count times system count. For example, cpnCount 2 with 3
        ' systems gives 6, and if 4 rows were pasted the message reports 2 ignored.
        Dim maxRowCount As Integer = cpnCount * selSysForm.SelectedSystems.Count
        If maxRowCount > resultQuantitySet.Count Then
            MessageBox.Show(Me, Space(7) & "剪切板上数据共" & cpnCount.ToString & "*" & selSysForm.SelectedSystems.Count.ToString & "(系统数)项，成功粘贴" & resultQuantitySet.Count.ToString & "项，忽略" & (maxRowCount - resultQuantitySet.Count).ToString & "项，忽略原因为对应系统已存在属性一样的相同构件，可直接修改对应构件的计算式；或当前分项不支持该类型的构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
#End Region

#Region "界面按钮事件"
    ''' <summary>
    ''' 清空选择
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnClearSelected_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnClearSelected.ItemClick
        If tlPhysicalQuantity.Selection.Count = 0 Then Return
        ' isOnSelectChild is true only while the selection is being cleared.
        isOnSelectChild = True
        Dim lastNode As New DevExpress.XtraTreeList.Nodes.TreeListNode
        ' The last selected node is captured before Clear empties the collection, and it is
        ' reselected afterwards so one row stays selected.
        lastNode = tlPhysicalQuantity.Selection.Last
        tlPhysicalQuantity.Selection.Clear()
        isOnSelectChild = False
        tlPhysicalQuantity.SelectNode(lastNode)
    End Sub

    ''' <summary>
    ''' 公式填充事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnCalcFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnCalcFill.ItemClick
        ' Returns at once when the button is hidden or disabled, so the handler does nothing if it
        ' is raised while the button is unavailable.
        If barBtnCalcFill.Visibility = DevExpress.XtraBars.BarItemVisibility.Never OrElse Not barBtnCalcFill.Enabled Then Return
        If Not barBtnCalcFill.Enabled OrElse PhysicalQuantityItem Is Nothing Then Return
        Dim resultNodeSet As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Only component-data rows can be filled; group rows in the selection are ignored.
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsComponentData Then Continue For
            resultNodeSet.Add(node)
        Next
        If resultNodeSet.Count = 0 Then
            MessageBox.Show(Me, "当前选中项中未包含可进行计算式填充的数据行！", "计算式填充", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim formulaIn As New FormulaCalcForm
        Dim resultFormula As String = Nothing
        ' Cancelling the dialog writes nothing.
        If formulaIn.ShowDialog(Me) = DialogResult.OK Then
            resultFormula = formulaIn.Formula
            Dim isGraphicFormula As Boolean = formulaIn.IsGraphicFormula
            For Each node In resultNodeSet
                Dim fomulaStr As String = Nothing
                ' For a graphic formula, each row builds its own text with GetFillFormula.
                ' Otherwise every ? in the typed formula is replaced with the row's current
                ' formula, so "?*2" on a row holding "3+4" becomes "3+4*2".
                If isGraphicFormula Then
                    fomulaStr = CType(tlPhysicalQuantity.GetDataRecordByNode(node), AzData.PhysicalQuantity).GetFillFormula(resultFormula)
                Else
                    fomulaStr = Regex.Replace(resultFormula, "\?", CType(tlPhysicalQuantity.GetDataRecordByNode(node), AzData.PhysicalQuantity).Formula)
                End If
                Dim errInfo As String = Nothing
                ' Each built formula must pass CalcSimpleStrValue7 before it is written. On the
                ' first failure the error is shown and the loop stops, so earlier rows keep their
                ' new formula and later rows stay unchanged.
                If Not StringOperate.CalcSimpleStrValue7(fomulaStr, Nothing, errInfo) Then
                    MessageBox.Show(Me, errInfo, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                node.SetValue(tlcFormula, fomulaStr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 套数填充
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnMultipleFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnMultipleFill.ItemClick
        If barBtnMultipleFill.Visibility = DevExpress.XtraBars.BarItemVisibility.Never OrElse Not barBtnMultipleFill.Enabled Then Return

        If Not barBtnMultipleFill.Enabled OrElse PhysicalQuantityItem Is Nothing Then Return
        Dim resultNodeSet As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsComponentData Then Continue For
            resultNodeSet.Add(node)
        Next
        If resultNodeSet.Count = 0 Then
            MessageBox.Show(Me, "当前选中项中未包含可进行套数填充的数据行！", "套数填充", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim result As String = Nothing
        result = FormulaInputForm.ShowDialog(Me, "套数填充")
        ' Nothing from FormulaInputForm means the dialog was cancelled, while an empty string is a
        ' valid answer.
        If result Is Nothing Then Return
        Dim phraseOK As Boolean
        ' An empty value is accepted without evaluation, which clears the multiple on every
        ' collected row. Any other text must pass CalcSimpleStrValue3, otherwise nothing is
        ' written and no message is shown.
        If String.IsNullOrEmpty(result) Then
            phraseOK = True
        Else
            phraseOK = StringOperate.CalcSimpleStrValue3(result, 0)
        End If
        If phraseOK Then
            For Each node In resultNodeSet
                node.SetValue(tlcMultiple, result)
            Next
        End If
    End Sub


    ''' <summary>
    ''' 预留填充
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnReserveFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnReserveFill.ItemClick
        If barBtnReserveFill.Visibility = DevExpress.XtraBars.BarItemVisibility.Never OrElse Not barBtnReserveFill.Enabled Then Return
        ' Reserve fill applies only to the electrical speciality. Rows are read as
        ' ElectricPhysicalQuantity, and only the wiring types 配线配管, 普通配线 and 配线 are collected.
        If PhysicalQuantityItem Is Nothing OrElse PhysicalQuantityItem.KindProject.SpecialityCategory <> AzSpecialityCategory.电气工程 Then Return
        Dim resultNodeSet As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsComponentData Then Continue For
            If rowData.ComponentType = AzComponentType.配线配管 OrElse rowData.ComponentType = AzComponentType.普通配线 OrElse rowData.ComponentType = AzComponentType.配线 Then
                resultNodeSet.Add(node)
            End If
        Next
        If resultNodeSet.Count = 0 Then
            MessageBox.Show(Me, "当前选中项中未包含可进行预留填充的构件类型，只有构件类型包含""配线""时才需要需要设置预留值！", "预留填充", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The entered text is written as-is, with no evaluation; Nothing means cancel.
        Dim result As String = FormulaInputForm.ShowDialog(Me, "预留填充")
        If result Is Nothing Then Return
        For Each node In resultNodeSet
            node.SetValue(tlcReserveUser, result)
        Next
    End Sub

    ''' <summary>
    ''' 系数填充
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnFactorFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnFactorFill.ItemClick
        If PhysicalQuantityItem Is Nothing Then Return
        If barBtnFactorFill.Visibility = DevExpress.XtraBars.BarItemVisibility.Never OrElse Not barBtnFactorFill.Enabled Then Return
        Dim resultNodeSet As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsComponentData Then Continue For
            If rowData.ComponentType = AzComponentType.配线配管 OrElse rowData.ComponentType = AzComponentType.普通配线 OrElse rowData.ComponentType = AzComponentType.配线 Then
                resultNodeSet.Add(node)
            End If
        Next
        If resultNodeSet.Count = 0 Then
            MessageBox.Show(Me, "当前选中项中未包含可进行系数填充的构件类型，只有构件类型包含""配线""时才需要需要设置系数值！", "系数填充", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The entered factor is rounded to 4 decimals, so 1.23456 becomes 1.2346. NaN signals
        ' cancel, and Math.Round keeps NaN as NaN, so the check after rounding still catches it.
        Dim resultFactor As Double = Math.Round(NumericInputForm.ShowDialog(Me, True, False, "系数填充"), 4)
        If Double.IsNaN(resultFactor) Then Return
        For Each node In resultNodeSet
            node.SetValue(tlcFactor, resultFactor)
        Next
    End Sub

    ''' <summary>
    ''' 展开子节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnExpandChild_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnExpandChild.ItemClick
        If PhysicalQuantityItem Is Nothing Then Return
        ' Collects group rows whose first child is component data. Only the first child is
        ' checked, and the HashSet keeps each row once.
        Dim resultDataSet As New HashSet(Of RaldaZa.NetExtension.DataEx.TreeData)
        For Each pd As AzData.PhysicalQuantity In PhysicalQuantityItem.Item
            If pd.IsComponentData OrElse pd.ChildDatas.Count = 0 Then Continue For
            If CType(pd.ChildDatas(0), AzData.PhysicalQuantity).IsComponentData Then
                resultDataSet.Add(pd)
            End If
        Next
        ' BeginUpdate and EndUpdate batch all the expansions into one redraw of the tree.
        tlPhysicalQuantity.BeginUpdate()
        For Each td In resultDataSet
            Dim curNode = tlPhysicalQuantity.FindNodeByKeyID(td.ID)
            If curNode IsNot Nothing Then
                curNode.Expand()
            End If
        Next
        tlPhysicalQuantity.EndUpdate()
    End Sub

    Private Sub barBtnCollapseChild_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnCollapseChild.ItemClick
        If PhysicalQuantityItem Is Nothing Then Return
        ' Uses the same selection of lowest-level groups as the expand handler, but collapses them
        ' instead.
        Dim resultDataSet As New HashSet(Of RaldaZa.NetExtension.DataEx.TreeData)
        For Each pd As AzData.PhysicalQuantity In PhysicalQuantityItem.Item
            If pd.IsComponentData OrElse pd.ChildDatas.Count = 0 Then Continue For
            If CType(pd.ChildDatas(0), AzData.PhysicalQuantity).IsComponentData Then
                resultDataSet.Add(pd)
            End If
        Next
        tlPhysicalQuantity.BeginUpdate()
        For Each td In resultDataSet
            Dim curNode = tlPhysicalQuantity.FindNodeByKeyID(td.ID)
            If curNode IsNot Nothing Then
                curNode.Collapse()
            End If
        Next
        tlPhysicalQuantity.EndUpdate()
    End Sub

    Private Sub barBtnExpandAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnExpandAll.ItemClick
        ' Expands every node, without checking PhysicalQuantityItem.
        tlPhysicalQuantity.ExpandAll()
    End Sub

    Private Sub barBtnCollapseAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnCollapseAll.ItemClick
        tlPhysicalQuantity.CollapseAll()
    End Sub
#End Region

#Region "事件"
    ''' <summary>
    ''' 反查图形
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub barBtnLocateSelectedGraphic_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnLocateSelectedGraphic.ItemClick
        If Not barBtnLocateSelectedGraphic.Enabled Then Return

        ' The HashSet removes graphic ids that several selected rows share. User-added rows and
        ' group rows contribute no ids.
        Dim resultIdSet As New HashSet(Of String)
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsUserAdd AndAlso rowData.IsComponentData Then
                For Each pd As ComponentsPartsModel In rowData.SingleQuantityItem
                    resultIdSet.Add(CType(pd.GraphicId, String))
                Next
            End If
        Next

        If resultIdSet.Count = 0 Then
            MessageBox.Show(Me, "无法反查图形，因为选中行未包含可反查的图形数据！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' RaiseEvent runs its handlers synchronously, so the wait cursor stays on exactly while
        ' the listeners locate the graphics.
        tlPhysicalQuantity.Cursor = Cursors.WaitCursor
        RaiseEvent NeedLocateGraphics(Me, New RaldaZa.AzBase3D.EventArg.GraphicIdsEventArgs(resultIdSet.ToArray))
        tlPhysicalQuantity.Cursor = Cursors.Default
    End Sub

    Private Sub barBtnSumSelected_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnSumSelected.ItemClick
        If Not barBtnSumSelected.Enabled Then Return
        ' An empty selection gets a hint about multi-selecting with Ctrl and Shift.
        If tlPhysicalQuantity.Selection.Count = 0 Then
            MessageBox.Show(Me, "请选择要进行汇总的行，组合使用""Ctrl键""、""Shift键""可进行多选。", "选中汇总", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Only component row IDs are summed. A selection made up only of group rows returns
        ' without any message.
        Dim resultIdSet As New HashSet(Of Integer)
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If rowData.IsComponentData Then
                resultIdSet.Add(rowData.ID)
            End If
        Next

        If resultIdSet.Count = 0 Then
            Return
        End If

        ' KindProject does the summation, and SummedSelectedNodeData then notifies listeners that
        ' the result is ready.
        PhysicalQuantityItem.KindProject.SumPhysicalById(resultIdSet)
        RaiseEvent SummedSelectedNodeData(Me, New EventArgs())
    End Sub

#End Region

#Region "查找"

    Private Sub barTxtSearch_HiddenEditor(sender As Object, e As ItemClickEventArgs) Handles barTxtQuantitySearch.HiddenEditor
        '过滤构件标签
        Dim searchStr As String = UCase(Convert.ToString(barTxtQuantitySearch.EditValue).Trim)
        ' The formula column is made visible only while ApplyFindFilter runs, so the find filter
        ' also covers that column, and is hidden again afterwards.
        tlcFormula.Visible = True
        tlPhysicalQuantity.ApplyFindFilter(searchStr)
        tlcFormula.Visible = False
        '此处用来作为分隔符张处理
        Dim pointerStrList As New List(Of String)
        Dim dataFilterObjs As New SortedDictionary(Of Integer, AzData.ElectricPhysicalQuantity)()
        ' Splits on spaces and drops empty entries, so "DN20  2*3" gives two terms. A term
        ' containing * also gets a variant with × added to pointerStrList.
        Dim fiteredStrArr = searchStr.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        For index = 0 To fiteredStrArr.Length - 1
            pointerStrList.Add(fiteredStrArr(index))
            If fiteredStrArr(index).Contains("*") Then
                pointerStrList.Add(fiteredStrArr(index).Replace("*", "×"))
            End If
        Next
        ' Matches from the previous search are cleared before the new result list replaces them.
        If lisFilterDataObj IsNot Nothing Then
            lisFilterDataObj.Clear()
        End If
        Dim dataFilterOperate As New PhysicalDataFilter(fiteredStrArr)
        ' The node iterator passes every tree node to PhysicalDataFilter. Its Result becomes the
        ' ordered list that search-next steps through.
        tlPhysicalQuantity.NodesIterator.DoOperation(dataFilterOperate)
        lisFilterDataObj = dataFilterOperate.Result
        ' Tag is reset to -1 so the first search-next shows the match at index 0.
        barTxtQuantitySearch.Tag = -1
    End Sub

    Private Sub barBtnSearchNext_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnSearchNext.ItemClick
        ' The tree gets focus so the selected match is visibly highlighted.
        tlPhysicalQuantity.Focus()
        '记录上一次查找的点
        If lisFilterDataObj Is Nothing OrElse lisFilterDataObj.Count = 0 Then
            MessageBox.Show("无法查找到你所要查找的内容。", "查找", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Tag holds the index of the last shown match. With 3 matches and Tag at 2, the next index
        ' 3 is past the end, so it wraps to 0 and a message says the search has reached its start
        ' point.
        Dim nextTagNum = CInt(barTxtQuantitySearch.Tag) + 1
        If nextTagNum > lisFilterDataObj.Count - 1 Then
            nextTagNum = 0
            MessageBox.Show("查找达到了搜索起点。", "查找", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Dim curNode = lisFilterDataObj(nextTagNum)
        ' The selection is cleared first so only the current match ends up selected.
        tlPhysicalQuantity.Selection.Clear()
        curNode.Selected = True
        tlPhysicalQuantity.FocusedNode = curNode
        barTxtQuantitySearch.Tag = nextTagNum
    End Sub
#End Region

#Region "选择节点"

    ''' <summary>
    ''' 选中的节点包含的数据对象构件，若有则获取此构件，以在属性表格中显示
    ''' </summary>
    Private Sub GetComponentTypes()
        ' Builds the components and distinct component types from the selected component rows; the
        ' property grid uses them below.
        Dim resultComponentType As New List(Of AzComponentType)
        Dim resultComponent As New List(Of AzComponent)
        Dim hasNoFilledStrChild As Boolean = False
        Dim hasFilledStrChild As Boolean = False
        For Each node In tlPhysicalQuantity.Selection
            Dim rowData As AzData.PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
            If Not rowData.IsComponentData Then
                Continue For
            Else
                ' A row counts as having filled children when its parent is component data or it
                ' has children of its own; otherwise it is a plain row. The two flags record
                ' whether the selection mixes both kinds.
                If (rowData.Parent IsNot Nothing AndAlso CType(rowData.Parent, AzData.PhysicalQuantity).IsComponentData) OrElse rowData.ChildDatas.Count > 0 Then
                    hasFilledStrChild = True
                Else
                    hasNoFilledStrChild = True
                End If
            End If
            ' A child row is skipped when its component-data parent node is also selected, so that
            ' parent's component is not added a second time.
            If rowData.Parent IsNot Nothing AndAlso CType(rowData.Parent, AzData.PhysicalQuantity).IsComponentData AndAlso tlPhysicalQuantity.Selection.Contains(node.ParentNode) Then
                Continue For
            End If
            ' Rows without a component-data parent contribute their own component through
            ' PropertyId. Child rows contribute only when they are 配线 under a 配线配管 or 金属软管配线
            ' parent, and then the parent's component is shown instead.
            If rowData.Parent Is Nothing OrElse Not CType(rowData.Parent, AzData.PhysicalQuantity).IsComponentData Then
                resultComponent.Add(rowData.QuantityItem.KindProject.GetComponent(rowData.PropertyId))
                If Not resultComponentType.Contains(rowData.ComponentType) Then resultComponentType.Add(rowData.ComponentType)
            Else
                If rowData.ComponentType = AzComponentType.配线 AndAlso rowData.Parent IsNot Nothing Then
                    Dim tmpParentData As AzData.PhysicalQuantity = rowData.Parent
                    If tmpParentData.ComponentType = AzComponentType.配线配管 OrElse tmpParentData.ComponentType = AzComponentType.金属软管配线 Then
                        resultComponent.Add(rowData.QuantityItem.KindProject.GetComponent(tmpParentData.PropertyId))
                        If Not resultComponentType.Contains(tmpParentData.ComponentType) Then resultComponentType.Add(tmpParentData.ComponentType)
                    End If
                End If
            End If
        Next
        ' The grid is updated only when exactly one component type was collected and all selected
        ' rows are of one kind; otherwise prgComponent keeps its previous objects.
        If resultComponentType.Count = 1 AndAlso ((hasFilledStrChild AndAlso Not hasNoFilledStrChild) OrElse (Not hasFilledStrChild AndAlso hasNoFilledStrChild)) Then
            prgComponent.SelectedObjects = resultComponent.ToArray
        End If
    End Sub
#End Region

End Class
End Namespace
