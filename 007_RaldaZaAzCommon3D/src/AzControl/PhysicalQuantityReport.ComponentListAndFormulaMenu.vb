' Handles the events of the physical-quantity tree, its side report list and its formula editor.
' Key presses become calls to the toolbar click handlers. Selection changes add child nodes and
' then decide which commands are enabled. Focusing an entry in the report list selects the
' matching rows in the quantity tree. The isOnSelectChild flag stops SelectionChanged from
' reacting while code changes the selection itself. Search results and the search position are
' kept in the Tag properties of the search box and the next-match button.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzCommon3D.Utility
Imports RaldaZa.NetExtension.Common
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports System.Xml.Linq

Namespace AzControl
    Partial Public Class PhysicalQuantityReport
        Inherits UserControl

        ''' <summary>
        ''' Each shortcut calls the click handler directly, passing the button's first link, so the
        ''' handler gets the same arguments as a menu click. Each button therefore needs at least
        ''' one link. The call skips the button's Enabled and Visibility state.
        ''' </summary>
        Private Sub tlPhysicalQuantity_KeyDown(sender As Object, e As KeyEventArgs) Handles tlPhysicalQuantity.KeyDown
            Select Case e.KeyCode
                Case Keys.C
                    If e.Control Then
                        barBtnCopy_ItemClick(barBtnCopy, New ItemClickEventArgs(barBtnCopy, barBtnCopy.Links.Item(0)))
                    End If
                Case Keys.D
                    If e.Control Then
                        barBtnInsertTerminal_ItemClick(barBtnInsertTerminal, New ItemClickEventArgs(barBtnInsertTerminal, barBtnInsertTerminal.Links.Item(0)))
                    End If
                ' Alt+1 and Alt+3 both run expand-all; Alt+2 collapses children and Alt+4
                ' collapses all.
                Case Keys.D1, Keys.NumPad1
                    If e.Alt Then
                        barBtnExpandAll_ItemClick(barBtnExpandAll, New ItemClickEventArgs(barBtnExpandAll, barBtnExpandAll.Links.Item(0)))
                    End If
                Case Keys.D2, Keys.NumPad2
                    If e.Alt Then
                        barBtnCollapseChild_ItemClick(barBtnCollapseChild, New ItemClickEventArgs(barBtnCollapseChild, barBtnCollapseChild.Links.Item(0)))
                    End If
                Case Keys.D3, Keys.NumPad3
                    If e.Alt Then
                        barBtnExpandAll_ItemClick(barBtnExpandAll, New ItemClickEventArgs(barBtnExpandAll, barBtnExpandAll.Links.Item(0)))
                    End If
                Case Keys.D4, Keys.NumPad4
                    If e.Alt Then
                        barBtnCollapseAll_ItemClick(barBtnCollapseAll, New ItemClickEventArgs(barBtnCollapseAll, barBtnCollapseAll.Links.Item(0)))
                    End If
                ' Delete, F6 and F7 fire with or without modifier keys.
                Case Keys.Delete
                    barBtnDelete_ItemClick(barBtnDelete, New ItemClickEventArgs(barBtnDelete, barBtnDelete.Links.Item(0)))
                Case Keys.F6
                    barBtnLocateSelectedGraphic_ItemClick(barBtnLocateSelectedGraphic, New ItemClickEventArgs(barBtnLocateSelectedGraphic, barBtnLocateSelectedGraphic.Links.Item(0)))
                Case Keys.F7
                    barBtnSumSelected_ItemClick(barBtnSumSelected, New ItemClickEventArgs(barBtnSumSelected, barBtnSumSelected.Links.Item(0)))
                Case Keys.G
                    If e.Control Then
                        barBtnInsertWiringPipe_ItemClick(barBtnInsertWiringPipe, New ItemClickEventArgs(barBtnInsertWiringPipe, barBtnInsertWiringPipe.Links.Item(0)))
                    End If
                Case Keys.I
                    If e.Control Then
                        barBtnInsert_ItemClick(barBtnInsert, New ItemClickEventArgs(barBtnInsert, barBtnInsert.Links.Item(0)))
                    End If
                Case Keys.Q
                    If e.Control Then
                        barBtnInsertGeneralWiring_ItemClick(barBtnInsertGeneralWiring, New ItemClickEventArgs(barBtnInsertGeneralWiring, barBtnInsertGeneralWiring.Links.Item(0)))
                    End If
                Case Keys.R
                    If e.Control Then
                        barBtnReserveFill_ItemClick(barBtnReserveFill, New ItemClickEventArgs(barBtnReserveFill, barBtnReserveFill.Links.Item(0)))
                    End If
                Case Keys.T
                    If e.Control Then
                        barBtnInsertCableHeader_ItemClick(barBtnInsertCableHeader, New ItemClickEventArgs(barBtnInsertCableHeader, barBtnInsertCableHeader.Links.Item(0)))
                    End If
                Case Keys.X
                    If e.Control Then
                        barBtnCut_ItemClick(barBtnCut, New ItemClickEventArgs(barBtnCut, barBtnCut.Links.Item(0)))
                    End If
                Case Keys.V
                    If e.Control AndAlso Not e.Shift Then
                        barBtnPaste_ItemClick(barBtnPaste, New ItemClickEventArgs(barBtnPaste, barBtnPaste.Links.Item(0)))
                    End If
                    ' Ctrl+V runs Paste. Ctrl+Shift+V and Shift+V alone run only PasteTo.
                    If e.Shift Then
                        barBtnPasteTo_ItemClick(barBtnPasteTo, New ItemClickEventArgs(barBtnPasteTo, barBtnPasteTo.Links.Item(0)))
                    End If
                ' Escape clears the selection only when more than one row is selected.
                Case Keys.Escape
                    If tlPhysicalQuantity.Selection.Count > 1 Then
                        barBtnClearSelected_ItemClick(barBtnClearSelected, New ItemClickEventArgs(barBtnClearSelected, barBtnClearSelected.Links.Item(0)))
                    End If
            End Select
        End Sub

        Private Sub tlPhysicalQuantity_MouseClick(sender As Object, e As MouseEventArgs) Handles tlPhysicalQuantity.MouseClick
            ' Control.MousePosition is in screen coordinates, which is what ShowPopup expects.
            If e.Button <> MouseButtons.Right Then Exit Sub
            pmPhysical.ShowPopup(Control.MousePosition)
        End Sub

        ''' <summary>
        ''' Decides whether the focused cell may be edited. Summing by custom group locks every
        ''' cell, and so does a row with no System. The component-name column is locked only for the
        ''' 普通配线 and 配线 types. On component rows, the wiring model, wiring count, reserve user and
        ''' factor columns open only when IsNeedFactorComponent approves the type. The other columns
        ''' of component rows stay editable. Rows that are not component data never edit.
        ''' </summary>
        Private Sub tlPhysicalQuantity_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles tlPhysicalQuantity.ShowingEditor
            If PhysicalQuantityItem.SumByCustomGroup Then
                e.Cancel = True
                Exit Sub
            End If
            Dim fq As PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow
            If fq.System Is Nothing Then
                e.Cancel = True
                Exit Sub
            End If
            If tlPhysicalQuantity.FocusedColumn.Equals(tlcComponentName) Then
                e.Cancel = fq.ComponentType = AzComponentType.普通配线 OrElse fq.ComponentType = AzComponentType.配线
            Else
                If fq.IsComponentData Then
                    If tlPhysicalQuantity.FocusedColumn.Equals(tlcWiringModel) OrElse tlPhysicalQuantity.FocusedColumn.Equals(tlcWiringCount) OrElse tlPhysicalQuantity.FocusedColumn.Equals(tlcReserveUser) OrElse tlPhysicalQuantity.FocusedColumn.Equals(tlcFactor) Then
                        e.Cancel = Not ComponentMethod.IsNeedFactorComponent(fq.ComponentType)
                    End If
                Else
                    e.Cancel = True
                End If
            End If
        End Sub

        Private Sub tlPhysicalQuantity_SizeChanged(sender As Object, e As EventArgs) Handles tlPhysicalQuantity.SizeChanged
            ' Stretches or shrinks the visible columns to fill the width, keeping their
            ' proportions. It does nothing when hidden or when AutoWidth already sizes the
            ' columns.
            If Not Visible OrElse tlPhysicalQuantity.OptionsView.AutoWidth Then Exit Sub
            Dim totalColumnWidth As Integer = 0
            For Each col As TreeListColumn In tlPhysicalQuantity.Columns
                If Not col.Visible Then Continue For
                totalColumnWidth += col.Width
            Next
            ' The 5 pixels are left as a margin. Example: width 1000 with visible columns 300 and
            ' 500 gives residual 1000-800-5=195. The columns grow by CInt(195*0.375)=73 and
            ' CInt(195*0.625)=122.
            Dim residualWidth As Integer = tlPhysicalQuantity.Width - totalColumnWidth - 5

            ' A positive residual always widens the columns. A zero or negative residual shrinks
            ' them only when the tree is wider than 900.
            If residualWidth <= 0 AndAlso tlPhysicalQuantity.Width <= 900 Then Exit Sub
            ' BeginUpdate/EndUpdate batch the width changes into one redraw.
            tlPhysicalQuantity.BeginUpdate()
            For Each col As TreeListColumn In tlPhysicalQuantity.Columns
                If Not col.Visible Then Continue For
                col.Width += CInt(residualWidth * (col.Width / totalColumnWidth))
            Next
            tlPhysicalQuantity.EndUpdate()
        End Sub

        ''' <summary>
        ''' Rebuilds the selection and the command state after the selection changes. The handler
        ''' returns at once while isOnSelectChild is set, because setting Selected below raises this
        ''' event again.
        ''' </summary>
        Private Sub tlPhyiscalQuantity_SelectionChanged(sender As Object, e As EventArgs) Handles tlPhysicalQuantity.SelectionChanged
            If isOnSelectChild OrElse tlPhysicalQuantity.FocusedNode Is Nothing Then Exit Sub
            Dim hasComponent As Boolean
            Dim isExitConfigReserve As Boolean
            Dim isExitUserAdd As Boolean
            ' The child-selection pass runs when the toggle is unchecked.
            If Not btsRecursiveSelect.Checked Then  '递归选中子节点
                isOnSelectChild = True
                Dim lisChildNode As New List(Of TreeListNode)
                ' The dictionary is keyed by node Id, so a child reached from two selected
                ' ancestors is selected only once.
                Dim selectChild As New Dictionary(Of Integer, TreeListNode)
                For Each node As TreeListNode In tlPhysicalQuantity.Selection
                    If Not node.HasChildren Then Continue For
                    lisChildNode.Clear()
                    GetChildNodes(node, lisChildNode)
                    For Each tn As TreeListNode In lisChildNode
                        If selectChild.ContainsKey(tn.Id) Then Continue For
                        selectChild.Add(tn.Id, tn)
                    Next
                Next
                For Each tn As KeyValuePair(Of Integer, TreeListNode) In selectChild
                    tn.Value.Selected = True
                Next
                tlPhysicalQuantity.TopVisibleNodeIndex += 1
                tlPhysicalQuantity.TopVisibleNodeIndex -= 1 '选中时强制刷新界面
                isOnSelectChild = False
            End If

            ' Only component rows count. A row that is not user-added enables locating graphics,
            ' and a type name containing "配线" enables reserve and factor fill.
            For Each node As TreeListNode In tlPhysicalQuantity.Selection
                Dim pyq As PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(node)
                If pyq Is Nothing OrElse Not pyq.IsComponentData Then Continue For
                hasComponent = True
                If Not pyq.IsUserAdd Then
                    isExitUserAdd = True
                End If
                If pyq.ComponentType.ToString.Contains("配线") Then
                    isExitConfigReserve = True
                End If
                ' Once both flags are set, hasComponent is already True, so the remaining rows
                ' cannot change any button.
                If isExitUserAdd AndAlso isExitConfigReserve Then Exit For
            Next
            ' The property grid is cleared before GetComponentTypes runs for a non-empty
            ' selection.
            prgComponent.SelectedObject = Nothing
            If tlPhysicalQuantity.Selection.Count >= 1 Then
                GetComponentTypes()
            End If
            barBtnCopy.Enabled = hasComponent
            barBtnCut.Enabled = hasComponent
            barBtnMultipleFill.Enabled = hasComponent
            barBtnCalcFill.Enabled = hasComponent
            barBtnSumSelected.Enabled = hasComponent
            barBtnReserveFill.Enabled = isExitConfigReserve
            barBtnFactorFill.Enabled = isExitConfigReserve
            barBtnLocateSelectedGraphic.Enabled = isExitUserAdd
        End Sub

        ''' <summary>
        ''' Mirrors the report-list focus into the quantity tree. isOnSelectChild suppresses the
        ''' SelectionChanged handler while the selection is rebuilt here.
        ''' </summary>
        Private Sub tlReportList_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles tlReportList.FocusedNodeChanged
            If tlReportList.FocusedNode Is Nothing Then Exit Sub
            isOnSelectChild = True
            tlPhysicalQuantity.ClearSelection()
            Dim tdFocus As TreeData = tlReportList.GetDataRecordByNode(tlReportList.FocusedNode)
            Dim pqFocus As PhysicalQuantity = TryCast(tdFocus, PhysicalQuantity)
            ' A PhysicalQuantity entry maps straight to its own node by ID.
            If pqFocus IsNot Nothing Then
                Dim pqNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(pqFocus.ID)
                tlPhysicalQuantity.FocusedNode = pqNode
            ElseIf tdFocus.Tag IsNot Nothing Then
                Dim lstPyq() As PhysicalQuantity = TryCast(tdFocus.Tag, PhysicalQuantity())
                Dim tdParent As TreeData = lstPyq(0).Parent
                Dim pqParentNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(tdParent.ID)
                tlPhysicalQuantity.FocusedNode = pqParentNode
                Dim node As TreeListNode = pqParentNode
                While node IsNot Nothing
                    node.Expand()
                    node = node.ParentNode
                End While
                pqParentNode.Selected = False '解决Selection.Clear不生效的问题（原因未知）
                For Each pq As PhysicalQuantity In lstPyq
                    Dim pqNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(pq.ID)
                    pqNode.Selected = True
                Next
            End If
            isOnSelectChild = False
        End Sub

        Private Sub tsrBtnLoadCptListBySystem_Click(sender As Object, e As EventArgs) Handles tsrBtnLoadCptListBySystem.Click
            ' isSystemList records which grouping the report list shows and is set before the data
            ' source is replaced.
            isSystemList = True
            tlReportList.DataSource = PhysicalQuantityItem.GetListByComponentSystem()
        End Sub

        Private Sub tsrBtnLoadCptListByName_Click(sender As Object, e As EventArgs) Handles tsrBtnLoadCptListByName.Click
            isSystemList = False
            tlReportList.DataSource = PhysicalQuantityItem.GetListByComponentName()
        End Sub

        Private Sub tsrMnuCopyFormula_Click(sender As Object, e As EventArgs) Handles tsrMnuCopyFormula.Click
            ' The formula menu commands act on the RichEditControl hosted as the first child of
            ' the tree's active in-place RichTextEdit editor. An editor of that type must be open
            ' when the menu is used.
            Dim rtb As RichTextEdit = tlPhysicalQuantity.ActiveEditor, rte As RichEditControl = rtb.Controls(0)
            rte.Copy()
        End Sub

        Private Sub tsrMnuFormulaCut_Click(sender As Object, e As EventArgs) Handles tsrMnuFormulaCut.Click
            Dim rtb As RichTextEdit = tlPhysicalQuantity.ActiveEditor, rte As RichEditControl = rtb.Controls(0)
            rte.Cut()
        End Sub

        Private Sub tsrMnuPasteFormula_Click(sender As Object, e As EventArgs) Handles tsrMnuPasteFormula.Click
            Dim rtb As RichTextEdit = tlPhysicalQuantity.ActiveEditor, rte As RichEditControl = rtb.Controls(0)
            rte.Paste()
        End Sub

        Private Sub tsrMnuFormulaUndo_Click(sender As Object, e As EventArgs) Handles tsrMnuFormulaUndo.Click
            Dim rtb As RichTextEdit = tlPhysicalQuantity.ActiveEditor, rte As RichEditControl = rtb.Controls(0)
            rte.Undo()
        End Sub

        Private Sub tsrMnuFormulaSelectAll_Click(sender As Object, e As EventArgs) Handles tsrMnuFormulaSelectAll.Click
            Dim rtb As RichTextEdit = tlPhysicalQuantity.ActiveEditor, rte As RichEditControl = rtb.Controls(0)
            rte.SelectAll()
        End Sub

        ''' <summary>
        ''' Rebuilds the search matches whenever the text changes. Blank text clears the stored
        ''' matches, so the next-match button then asks for input.
        ''' </summary>
        Private Sub tsrTxtReportCptListSearch_TextChanged(sender As Object, e As EventArgs) Handles tsrTxtReportCptListSearch.TextChanged
            If String.IsNullOrWhiteSpace(tsrTxtReportCptListSearch.Text) Then
                tsrTxtReportCptListSearch.Tag = Nothing
                Exit Sub
            End If
            Dim lstReportListFilter As New List(Of TreeData)
            ' Only the top-level TreeData array bound as DataSource is searched. Any other data
            ' source gives an empty match list, which the next-match button reports as nothing
            ' found.
            Dim lstReportList() As TreeData = TryCast(tlReportList.DataSource, TreeData())
            If lstReportList IsNot Nothing Then
                ' The keyword and each name are upper-cased before the comparison, so matching
                ' ignores case.
                Dim strKeywords As String = UCase(tsrTxtReportCptListSearch.Text.Trim)
                If strKeywords = "" Then Exit Sub
                For Each td As TreeData In lstReportList
                    If UCase(td.Name).Contains(strKeywords) Then
                        lstReportListFilter.Add(td)
                    End If
                Next
            End If
            ' The position resets to -1, so the first search step lands on index 0. The tree is
            ' collapsed so that only the path to each match gets expanded.
            tsrBtnSearchNextNode.Tag = -1
            tlReportList.CollapseAll()
            tsrTxtReportCptListSearch.Tag = lstReportListFilter
            If lstReportListFilter.Count > 0 Then
                tsrBtnSearchNextNode_Click(tsrBtnSearchNextNode, e)
            End If
        End Sub

        ''' <summary>
        ''' Steps through the stored matches and wraps around. Example: with 3 matches and Tag at 2,
        ''' the index becomes 3, wraps to 0, and the first match is focused again.
        ''' </summary>
        Private Sub tsrBtnSearchNextNode_Click(sender As Object, e As EventArgs) Handles tsrBtnSearchNextNode.Click
            Dim lstReportListFilter As List(Of TreeData) = TryCast(tsrTxtReportCptListSearch.Tag, List(Of TreeData))
            If lstReportListFilter Is Nothing Then
                MessageBox.Show("请输入要进行查找的字符！", "节点搜索", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If lstReportListFilter.Count = 0 Then
                MessageBox.Show("未找到任何数据！", "节点搜索", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim iFocusItemIndex As Integer = tsrBtnSearchNextNode.Tag
            iFocusItemIndex += 1
            If iFocusItemIndex >= lstReportListFilter.Count Then iFocusItemIndex = 0
            tsrBtnSearchNextNode.Tag = iFocusItemIndex
            Dim ndTarget As TreeListNode = tlReportList.FindNodeByKeyID(lstReportListFilter.Item(iFocusItemIndex).ID)
            ' A match with no node in the report tree is skipped silently, but the position still
            ' advances.
            If ndTarget Is Nothing Then Exit Sub
            Dim pNdTarget As TreeListNode = ndTarget.ParentNode
            ' Ancestors are expanded before focusing so the target node is visible.
            While pNdTarget IsNot Nothing
                pNdTarget.Expand()
                pNdTarget = pNdTarget.ParentNode
            End While
            tlReportList.FocusedNode = ndTarget
        End Sub

        Private Sub tvwCheckList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwCheckList.NodeMouseDoubleClick
            ' The node's Name holds comma-separated graphic IDs. A blank name means there is
            ' nothing to locate.
            If String.IsNullOrWhiteSpace(e.Node.Name) Then Exit Sub
            ' The wait cursor stays on while the event handlers run synchronously.
            Cursor = Cursors.WaitCursor
            RaiseEvent NeedLocateGraphics(Me, New EventArg.GraphicIdsEventArgs(e.Node.Name.Split(CChar(","))))
            Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Appends every descendant of nodeCurrent in depth-first pre-order, each parent before its
        ''' children. It never clears the list, so callers clear it or start it empty.
        ''' </summary>
        Private Sub GetChildNodes(nodeCurrent As TreeListNode, ByRef lisChildNode As List(Of TreeListNode))
            For Each tn As TreeListNode In nodeCurrent.Nodes
                lisChildNode.Add(tn)
                If tn.HasChildren Then
                    GetChildNodes(tn, lisChildNode)
                End If
            Next
        End Sub

        '导入剪贴板上的数据到报表工程
        Private Function GetComponentFromClipboard(Optional ByRef clipboardDataCount As Integer = 0) As KeyValuePair(Of Component.AzComponent, XElement)()
            ' Clipboard data in this custom format is an XML string. A missing or empty entry
            ' returns Nothing without a message; only a parse failure is reported.
            Dim str As String = CStr(Clipboard.GetData("RaldaZa.Azsl.PhysicalData"))
            If String.IsNullOrEmpty(str) Then Return Nothing
            Dim xeData As XElement = Nothing
            Try
                xeData = XElement.Parse(str)
            Catch ex As Exception
                MessageBox.Show(Me, "跨工程粘贴失败，系统剪切板上不存在对应数据或者数据格式不正确！" & vbNewLine & "详细信息：" & ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End Try
            ' The count covers every child node before filtering, so a caller can compare it with
            ' the returned length to tell how many items were dropped.
            clipboardDataCount = xeData.Nodes.Count
            Dim dicNodeXmlAttr As New Dictionary(Of String, String)
            Dim lstNodeComponent As New List(Of KeyValuePair(Of Component.AzComponent, XElement))
            ' The root's SpecialityCategory attribute names an AzSpecialityCategory member. A
            ' missing attribute or an unknown name throws here.
            Dim iSpeciality As AzSpecialityCategory = CByte([Enum].Parse(GetType(AzSpecialityCategory), xeData.Attribute("SpecialityCategory").Value))
            For Each el As XElement In xeData.Nodes
                dicNodeXmlAttr.Clear()
                ' Each property element supplies one Name/Value pair. A repeated Name within one
                ' component makes Dictionary.Add throw. The dictionary is reused, so it is cleared
                ' for each component.
                For Each node As XElement In el.Nodes
                    dicNodeXmlAttr.Add(node.Attribute("Name").Value, node.Attribute("Value").Value)
                Next
                Dim ac As Component.AzComponent = ComponentMethod.CreateComponent(dicNodeXmlAttr)
                ' A component is kept when it belongs to 通用构件 or when the clipboard's speciality
                ' matches the current project's. Each result pairs the new component with its
                ' source XML element.
                If ac.ComponentGroup = AzComponentGroup.通用构件 OrElse iSpeciality = PhysicalQuantityItem.KindProject.SpecialityCategory Then  '目前暂时只考虑配线
                    lstNodeComponent.Add(New KeyValuePair(Of Component.AzComponent, XElement)(ac, el))
                End If
            Next
            Return lstNodeComponent.ToArray
        End Function

        ''' <summary>
        ''' Restores each parent node's expanded state from the Expanded value stored on its record.
        ''' The whole tree is flattened first, top-level nodes included. isOnRecoverExpandState
        ''' stays True for the whole pass.
        ''' </summary>
        Private Sub RefreshNodeExpandedState()
            isOnRecoverExpandState = True
            tlPhysicalQuantity.BeginUpdate()
            Dim listNode As New List(Of TreeListNode)(300)
            For Each nd As TreeListNode In tlPhysicalQuantity.Nodes
                listNode.Add(nd)
                GetChildNodes(nd, listNode)
            Next
            For Each nd As TreeListNode In listNode
                ' Leaf nodes are skipped; only nodes with children are expanded or collapsed.
                If Not nd.HasChildren Then Continue For
                Dim pyqFocus As PhysicalQuantity = tlPhysicalQuantity.GetDataRecordByNode(nd)
                nd.Expanded = pyqFocus.Expanded
            Next
            tlPhysicalQuantity.EndUpdate()
            isOnRecoverExpandState = False
        End Sub

        ''' <summary>
        ''' Shows or hides the four insert buttons together. Their keyboard shortcuts call the
        ''' handlers directly, so hiding a button leaves its shortcut working.
        ''' </summary>
        Private Sub SetEditButtonVisible(isVisible As Boolean)
            If isVisible Then
                barBtnInsert.Visibility = (DevExpress.XtraBars.BarItemVisibility.Always)
                barBtnInsertTerminal.Visibility = (DevExpress.XtraBars.BarItemVisibility.Always)
                barBtnInsertCableHeader.Visibility = (DevExpress.XtraBars.BarItemVisibility.Always)
                barBtnInsertWiringPipe.Visibility = (DevExpress.XtraBars.BarItemVisibility.Always)
            Else
                barBtnInsert.Visibility = (DevExpress.XtraBars.BarItemVisibility.Never)
                barBtnInsertTerminal.Visibility = (DevExpress.XtraBars.BarItemVisibility.Never)
                barBtnInsertCableHeader.Visibility = (DevExpress.XtraBars.BarItemVisibility.Never)
                barBtnInsertWiringPipe.Visibility = (DevExpress.XtraBars.BarItemVisibility.Never)
            End If
        End Sub
    End Class
End Namespace
