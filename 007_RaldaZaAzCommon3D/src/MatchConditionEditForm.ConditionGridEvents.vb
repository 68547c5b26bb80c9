' Handles the grid and editor events of the condition-editing form, which shows bill conditions
' and quota conditions in two banded grids on separate tabs. Double-clicks in the bill and quota
' navigation lists add, replace or insert items in the condition rows held by
' billQuotaManagerView, then refresh the grid and open the right-operand editor of the affected
' row. Shared handlers merge the cells of rows that belong to the same BillQuotaMatch, fill the
' right-operand combo box from the type of the left operand's property, and colour the focused
' row's group. Several handlers pick the bill or quota view from the selected tab rather than from
' the sender, so they rely on the visible tab holding the grid that raised the event. Keyboard and
' menu helpers insert bracket pairs and property names into the active operand editor.
Imports DevExpress.Utils.Menu

Imports DevExpress.XtraBars

Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid

Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.AzRegex
Imports RaldaZa.NetExtension


Partial Public Class MatchConditionEditForm
    Inherits Form

#Region "事件处理函数"

    ''' <summary>
    ''' Acts only on a left double-click; what happens to the item focused in billNavigation depends
    ''' on the navigation's CallType.
    ''' </summary>
    Private Sub billNavigation_ItemClick(sender As Object, e As MouseEventArgs) Handles billNavigation.ItemClick
        If e.Button <> MouseButtons.Left OrElse e.Clicks <> 2 Then Return


        ' TryCast gives Nothing when no data row is focused, for example on a group row or an
        ' empty grid.
        Dim billQuotaMatchView As BillQuotaMatchView = TryCast(bvwBillCondition.GetFocusedRow, BillQuotaMatchView)


        If billNavigation.CallType = BillQuotaCallType.Add Then

            'billQuotaMatchView可能为空
            Dim newBillMatchView As BillQuotaMatchView = Me.billQuotaManagerView.InsertConditionData(billQuotaMatchView,
                                                                                                  billNavigation.FocusedItem,
                                                                                                  False)
            ' The grid must reread its data before FindRow can locate the new row; focus then
            ' moves to the right operand cell and its editor opens, so the user can type the
            ' condition value at once.
            bvwBillCondition.RefreshData()
            bvwBillCondition.FocusedRowHandle = bvwBillCondition.FindRow(newBillMatchView)
            bvwBillCondition.FocusedColumn = gdcBillRightOperand
            bvwBillCondition.ShowEditor()

        ElseIf billNavigation.CallType = BillQuotaCallType.Replace Then

            'billQuotaMatchView必定不为空
            If billQuotaMatchView IsNot Nothing Then
                ' Rows that share the same BillQuotaMatch all show the same bill, so besides the
                ' focused row the loop copies the new bill to every such row in BillConditionItem.
                billQuotaMatchView.BillQuota = billNavigation.FocusedItem

                For Each billItem As BillQuotaMatchView In Me.billQuotaManagerView.BillConditionItem
                    If billItem.BillQuotaMatch.Equals(billQuotaMatchView.BillQuotaMatch) Then
                        billItem.BillQuota = billQuotaMatchView.BillQuota
                    End If
                Next

                ' Only the focused row's code and name cells are refreshed here; no full
                ' RefreshData is made.
                bvwBillCondition.RefreshRowCell(bvwBillCondition.FocusedRowHandle, gdcBillCode)
                bvwBillCondition.RefreshRowCell(bvwBillCondition.FocusedRowHandle, gdcBillName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Merges adjacent cells only when both rows belong to the same BillQuotaMatch and the column
    ''' is in hashMergeColumn; setting e.Handled makes the grid use this decision instead of its own
    ''' comparison of cell values.
    ''' </summary>
    Private Sub bvwCondition_CellMerge(sender As Object, e As CellMergeEventArgs) Handles bvwBillCondition.CellMerge, bvwQuotaCondition.CellMerge

        Dim view = CType(sender, BandedGridView)
        Dim onerowview = CType(view.GetRow(e.RowHandle1), BillQuotaMatchView)
        Dim tworowview = CType(view.GetRow(e.RowHandle2), BillQuotaMatchView)

        If onerowview.BillQuotaMatch.Equals(tworowview.BillQuotaMatch) AndAlso hashMergeColumn.Contains(e.Column) Then

            If view.Equals(bvwBillCondition) Then
                e.Merge = True
            ElseIf e.Column.Equals(gdcQuotaCode) OrElse e.Column.Equals(gdcQuotaName) Then

                ' In the quota view, code and name merge only for a single-item match: with
                ' ItemIds.Count = 1 two rows of the match share one code cell, with a count of 2
                ' each row keeps its own code and name.
                If tworowview.BillQuotaMatch.ItemIds.Count = 1 Then
                    e.Merge = True
                Else
                    e.Merge = False
                End If
            Else
                e.Merge = True
            End If

        Else
            e.Merge = False
        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Chooses, cell by cell, the editor for the right operand column of the view on the selected
    ''' tab; cells in other columns, or rows whose left operand is not a property, keep the column's
    ''' default editor.
    ''' </summary>
    Private Sub bvwCondition_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles bvwBillCondition.CustomRowCellEdit, bvwQuotaCondition.CustomRowCellEdit

        Dim crntView As BandedGridView
        Dim crntColumn As BandedGridColumn
        Dim crntCboEdit As RepositoryItemComboBox

        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            crntView = bvwBillCondition
            crntColumn = gdcBillRightOperand
            crntCboEdit = riCboBillRightOperand
        Else
            crntView = bvwQuotaCondition
            crntColumn = gdcQuotaRightOperand
            crntCboEdit = riCboQuotaRightOperand
        End If


        If e.Column.Equals(crntColumn) Then

            Dim crntMatchView As BillQuotaMatchView = TryCast(crntView.GetRow(e.RowHandle), BillQuotaMatchView)

            If crntMatchView Is Nothing Then Return

            ' Only a left operand in the property form tested by RgxPropertyFormat gets a
            ' drop-down list.
            If Not RgxPropertyFormat.IsMatch(crntMatchView.LeftOperand) Then Return

            ' One combo repository item serves every row of the view, so its list is rebuilt on
            ' each request from that row's component type.
            crntCboEdit.Items.Clear()

            ' Trim strips all leading and trailing square brackets, so a left operand "[X]" gives
            ' the property name "X".
            Dim propertyName As String = crntMatchView.LeftOperand.Trim("["c, "]"c)

            ' The "系统类型" (system type) property takes its choices from
            ' ComponentMethod.GetSystemTypes, keyed through dicGenralSpecialityMapping; a
            ' component type missing from that mapping falls through to the general property-type
            ' lookup.
            If propertyName = "系统类型" AndAlso dicGenralSpecialityMapping.ContainsKey(crntMatchView.ComponentType) Then
                crntCboEdit.Items.AddRange(ComponentMethod.GetSystemTypes(dicGenralSpecialityMapping(crntMatchView.ComponentType)))
            Else
                Dim propertyType As Type = Nothing
                Dim propertyValueType As ComponentPropertyValueType = ComponentMethod.GetComponentPropertyType(crntMatchView.ComponentType,
                                                                                                               propertyName,
                                                                                                               propertyType)
                ' An unknown property type leaves the default editor in place; the combo list has
                ' already been cleared.
                If propertyValueType = ComponentPropertyValueType.Unknow Then Return

                If propertyValueType = ComponentPropertyValueType.Enum Then
                    crntCboEdit.Items.AddRange(System.Enum.GetNames(propertyType))
                ElseIf propertyValueType = ComponentPropertyValueType.Boolean Then
                    ' Only enum and Boolean properties fill the list; any other known type leaves
                    ' it empty, so the check below keeps the default editor.
                    crntCboEdit.Items.AddRange(New Object() {True, False})
                End If
            End If


            If crntCboEdit.Items.Count > 0 Then
                ' A first item reading "未定义" (undefined) is dropped so it cannot be picked as a
                ' value; only position 0 is checked.
                If crntCboEdit.Items(0).ToString = "未定义" Then
                    crntCboEdit.Items.RemoveAt(0)
                End If

                e.RepositoryItem = crntCboEdit
            End If

        End If

    End Sub

    ''' <summary>
    ''' The focused row is painted solid blue; other rows with the focused row's serial number are
    ''' blue only in merged columns, so the merged block reads as one selection; the rest get
    ''' lavender when SerialNum is even, for example 4 lavender and 5 default, banding alternate
    ''' condition groups.
    ''' </summary>
    Private Sub bvwCondition_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles bvwBillCondition.CustomDrawCell

        ' Negative handles belong to group and other non-data rows, which keep their default look.
        If e.RowHandle < 0 Then Return

        If e.RowHandle = bvwBillCondition.FocusedRowHandle Then
            e.Appearance.BackColor = Color.FromArgb(0, 120, 215)
        Else
            If bvwBillCondition.GetRowCellValue(e.RowHandle, gdcBillSerialNum).
                Equals(bvwBillCondition.GetFocusedRowCellValue(gdcBillSerialNum)) AndAlso
                hashMergeColumn.Contains(e.Column) Then
                e.Appearance.BackColor = Color.FromArgb(0, 120, 215)
            Else
                Dim matchView As BillQuotaMatchView = TryCast(bvwBillCondition.GetRow(e.RowHandle), BillQuotaMatchView)

                If matchView IsNot Nothing AndAlso matchView.SerialNum Mod 2 = 0 Then
                    e.Appearance.BackColor = Color.Lavender
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the bill view's painting rules to the quota view, comparing on the quota serial
    ''' number column.
    ''' </summary>
    Private Sub bvwQuotaCondition_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles bvwQuotaCondition.CustomDrawCell

        If e.RowHandle < 0 Then Return

        If e.RowHandle = bvwQuotaCondition.FocusedRowHandle Then
            e.Appearance.BackColor = Color.FromArgb(0, 120, 215)
        Else
            If bvwQuotaCondition.GetRowCellValue(e.RowHandle, gdcQuotaSerialNum).
                Equals(bvwQuotaCondition.GetFocusedRowCellValue(gdcQuotaSerialNum)) AndAlso
                hashMergeColumn.Contains(e.Column) Then
                e.Appearance.BackColor = Color.FromArgb(0, 120, 215)
            Else
                Dim matchView As BillQuotaMatchView = TryCast(bvwQuotaCondition.GetRow(e.RowHandle), BillQuotaMatchView)

                If matchView IsNot Nothing AndAlso matchView.SerialNum Mod 2 = 0 Then
                    e.Appearance.BackColor = Color.Lavender
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Groups component-type values in the order of the AzComponentType enum; both branches convert
    ''' the same way, so the result does not depend on the column, and each value must convert to
    ''' Short.
    ''' </summary>
    Private Sub bvwCondition_CustomColumnGroup(sender As Object, e As CustomColumnSortEventArgs) Handles bvwBillCondition.CustomColumnGroup, bvwQuotaCondition.CustomColumnGroup

        Dim first As AzComponentType
        Dim second As AzComponentType

        If e.Column.Equals(gdcBillComponentType) Then
            first = CType(CShort(e.Value1), AzComponentType)
            second = CType(CShort(e.Value2), AzComponentType)
        Else
            first = CType(CShort(e.Value1), AzComponentType)
            second = CType(CShort(e.Value2), AzComponentType)
        End If

        e.Result = first.CompareTo(second)
        e.Handled = True

    End Sub

    Private Sub bvwCondition_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles bvwBillCondition.PopupMenuShowing, bvwQuotaCondition.PopupMenuShowing
        ' The context menu appears only over data rows, at the pointer's screen position; headers
        ' and group rows get none.
        If e.HitInfo.InDataRow Then pmCondition.ShowPopup(MousePosition)
    End Sub

    ''' <summary>
    ''' Keyword cells open KeywordInputForm on a double-click, while clicks on code cells locate the
    ''' item in the matching navigation list and clicks on a delete cell remove that condition.
    ''' </summary>
    Private Sub bvwCondition_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles bvwBillCondition.RowCellClick, bvwQuotaCondition.RowCellClick

        ' The double-click test applies only to the keyword columns; the other branches run on any
        ' click count.
        If e.Clicks = 2 AndAlso _
           (e.Column.Equals(gdcBillKeyword) OrElse e.Column.Equals(gdcQuotaKeyword)) Then

            Dim view As BandedGridView = CType(sender, BandedGridView)
            Dim matchView As BillQuotaMatchView = CType(view.GetFocusedRow, BillQuotaMatchView)
            ' The dialog opens at the mouse pointer; the cell is repainted only after OK, and the
            ' form is disposed either way.
            Dim keywordForm As New KeywordInputForm(matchView) With {.Location = MousePosition}

            If keywordForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                view.RefreshRowCell(e.RowHandle, e.Column)
            End If
            keywordForm.Dispose()

        ElseIf e.Column.Equals(gdcBillCode) Then
            billNavigation.LocateItemByCode(e.CellValue.ToString)

        ElseIf e.Column.Equals(gdcQuotaCode) Then
            Dim matchView As BillQuotaMatchView = TryCast(bvwQuotaCondition.GetFocusedRow, BillQuotaMatchView)

            ' An empty quota code on a single-item match is resolved through RowCellClick_ItemCode
            ' instead of using the empty cell text.
            If e.CellValue.ToString = "" AndAlso matchView.BillQuotaMatch.ItemIds.Count = 1 Then
                quotaNavigation.LocateItemByCode(RowCellClick_ItemCode(matchView).ItemCode)
            Else
                quotaNavigation.LocateItemByCode(e.CellValue.ToString)
            End If

        ElseIf e.Column.Equals(gdcBillDelete) OrElse e.Column.Equals(gdcQuotaDelete) Then
            Dim view As BandedGridView = CType(sender, BandedGridView)
            Dim matchView As BillQuotaMatchView = CType(view.GetFocusedRow, BillQuotaMatchView)

            ' The second argument is True when the click came from the bill view, telling
            ' RemoveCondition which list holds the row; RefreshData then rereads the rows.
            billQuotaManagerView.RemoveCondition(matchView, view.Equals(bvwBillCondition))
            view.RefreshData()
        End If

    End Sub

    Private Sub btnEditSearch_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btnEditSearch.ButtonClick
        ' The button captions "清除" (clear) and "查找" (find) select the action.
        If e.Button.Caption = "清除" Then
            btnEditSearch.Text = Nothing
        ElseIf e.Button.Caption = "查找" Then
            btnEdit_IsSearchNode(btnEditSearch.Text.Trim)
        End If
    End Sub

    Private Sub btnEditSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles btnEditSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnEdit_IsSearchNode(btnEditSearch.Text.Trim)
        End If

    End Sub

    ''' <summary>
    ''' The node from FindNode is accepted only if it is, by reference, one of the nodes GetAllNodes
    ''' returns; a Nothing result matches none, so a miss ends in the message box.
    ''' </summary>
    Private Sub btnEdit_IsSearchNode(searchText As String)
        Dim result As TreeNode = tvwComponentList.FindNode(searchText)
        Dim allNodes() As TreeNode = tvwComponentList.GetAllNodes
        Dim isFind As Boolean = False
        For Each tnTemp As TreeNode In allNodes
            If tnTemp Is result Then
                tvwComponentList.SelectedNode = result
                isFind = True
                Exit For
            End If
        Next
        If Not isFind Then
            MessageBox.Show("查找不到该节点", "查找失败")
        End If
    End Sub

    ''' <summary>
    ''' Attached to the menu items built in riTxtOperand_BeforeShowMenu; it replaces the selection
    ''' in the active editor with the caption in square brackets, the form RgxPropertyFormat is
    ''' checked against, so "专业类型" becomes "[专业类型]".
    ''' </summary>
    Private Sub dxPropertyNameMenuItem_Click(sender As Object, e As EventArgs)

        Dim view As BandedGridView

        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            view = bvwBillCondition
        Else
            view = bvwQuotaCondition
        End If

        Dim menuItem As DXMenuItem = CType(sender, DXMenuItem)
        Dim editTxt As TextEdit = CType(view.ActiveEditor, TextEdit)
        editTxt.SelectedText = "[" & menuItem.Caption & "]"


    End Sub

    ''' <summary>
    ''' Quota counterpart of billNavigation_ItemClick, with an extra Insert call type that adds a
    ''' quota to the focused row's serial group.
    ''' </summary>
    Private Sub quotaNavigation_ItemClick(sender As Object, e As MouseEventArgs) Handles quotaNavigation.ItemClick

        If e.Button <> MouseButtons.Left OrElse e.Clicks <> 2 Then Return


        Dim quotaMatchView As BillQuotaMatchView = TryCast(bvwQuotaCondition.GetFocusedRow, BillQuotaMatchView)

        If quotaNavigation.CallType = BillQuotaCallType.Add Then

            'quotaMatchView可能为空，并且插入时不能将该条件和现有的条件合并
            Dim insertedMatchView As BillQuotaMatchView = Me.billQuotaManagerView.InsertConditionData(quotaMatchView, quotaNavigation.FocusedItem, False)
            bvwQuotaCondition.RefreshData()
            bvwQuotaCondition.FocusedRowHandle = bvwQuotaCondition.FindRow(insertedMatchView)
            bvwQuotaCondition.FocusedColumn = gdcQuotaRightOperand
            bvwQuotaCondition.ShowEditor()

        ElseIf quotaNavigation.CallType = BillQuotaCallType.Replace Then
            'quotaMatchView不为空，并被设置为默认概算
            If quotaMatchView IsNot Nothing Then
                Try
                    ' For a single-item match, the new quota goes to every row sharing the focused
                    ' row's serial number, except rows whose ItemName is Nothing.
                    If quotaMatchView.BillQuotaMatch.ItemIds.Count = 1 Then
                        ' The cell value is boxed, and each SerialNum is compared with it through
                        ' Equals, so a row matches only when the two hold values of the same type.
                        Dim serialNumValue = bvwQuotaCondition.GetRowCellValue(bvwQuotaCondition.FocusedRowHandle, gdcQuotaSerialNum)
                        ' The grid row handle of each matching item in QuotaConditionItem is found
                        ' from the item itself, so the grid's sorting and grouping do not matter.
                        Dim lstRowHandle = New List(Of Integer)
                        For Each br In Me.billQuotaManagerView.QuotaConditionItem
                            If br.SerialNum.Equals(serialNumValue) Then
                                lstRowHandle.Add(bvwQuotaCondition.FindRow(br))
                            End If
                        Next
                        For Each item In lstRowHandle
                            Dim quotaMatchView1 As BillQuotaMatchView
                            quotaMatchView1 = CType(bvwQuotaCondition.GetRow(item), BillQuotaMatchView)
                            ' Rows without an item name are left alone here; the Insert branch is
                            ' the one that fills them.
                            If quotaMatchView1.ItemName = Nothing Then
                            Else
                                quotaMatchView1.BillQuota = quotaNavigation.FocusedItem
                            End If
                        Next
                    Else
                        quotaMatchView.BillQuota = quotaNavigation.FocusedItem
                    End If

                    ' RefreshData after the cell refresh rereads every row, so the group rows
                    ' changed above also show the new quota.
                    bvwQuotaCondition.RefreshRowCell(bvwQuotaCondition.FocusedRowHandle, gdcQuotaCode)
                    bvwQuotaCondition.RefreshRowCell(bvwQuotaCondition.FocusedRowHandle, gdcQuotaName)
                    bvwQuotaCondition.RefreshData()
                Catch ex As Exception
                    ' Any exception raised by the update is shown as a warning box instead of
                    ' leaving the handler.
                    MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        ElseIf quotaNavigation.CallType = BillQuotaCallType.Insert Then
            Try
                ' Insert fills the focused row if it has no item name; otherwise it gives the
                ' quota to the first nameless row in the same serial group, and only when there is
                ' none adds a new row. For a group with rows A and an empty row, the empty row is
                ' filled; for a group with A and B, a new row is added.
                If quotaMatchView.ItemName = Nothing Then
                    quotaMatchView.BillQuota = quotaNavigation.FocusedItem
                    bvwQuotaCondition.RefreshRowCell(bvwQuotaCondition.FocusedRowHandle, gdcQuotaCode)
                    bvwQuotaCondition.RefreshRowCell(bvwQuotaCondition.FocusedRowHandle, gdcQuotaName)
                    bvwQuotaCondition.RefreshData()
                Else
                    Dim serialNumValue = bvwQuotaCondition.GetRowCellValue(bvwQuotaCondition.FocusedRowHandle, gdcQuotaSerialNum)
                    Dim lstRowHandle = New List(Of Integer)
                    For Each br In Me.billQuotaManagerView.QuotaConditionItem
                        If br.SerialNum.Equals(serialNumValue) Then
                            lstRowHandle.Add(bvwQuotaCondition.FindRow(br))
                        End If
                    Next
                    Dim isExist As Boolean = False
                    For Each item In lstRowHandle
                        Dim quotaMatchView2 = CType(bvwQuotaCondition.GetRow(item), BillQuotaMatchView)
                        If quotaMatchView2.ItemName = Nothing Then
                            quotaMatchView2.BillQuota = quotaNavigation.FocusedItem
                            isExist = True
                            bvwQuotaCondition.RefreshData()
                            Exit For
                        End If
                    Next
                    If Not isExist Then
                        ' The new row is focused and its right-operand editor opened, as in the
                        ' Add branch.
                        Dim newQuotaMatchView = Me.billQuotaManagerView.InsertConditionData(quotaMatchView, False)
                        newQuotaMatchView.BillQuota = quotaNavigation.FocusedItem
                        bvwQuotaCondition.RefreshData()
                        bvwQuotaCondition.FocusedRowHandle = bvwQuotaCondition.FindRow(newQuotaMatchView)
                        bvwQuotaCondition.FocusedColumn = gdcQuotaRightOperand
                        bvwQuotaCondition.ShowEditor()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Ctrl+C and Ctrl+V in either grid call the copy and paste bar-button handlers directly,
    ''' building their event arguments from the first link of barBtnCopy; the clipboard is cleared
    ''' on any V key press, with or without Control.
    ''' </summary>
    Private Sub gvwRealTimeQuantity_KeyDown(sender As Object, e As KeyEventArgs) Handles bvwBillCondition.KeyDown, bvwQuotaCondition.KeyDown
        Select Case e.KeyCode
            Case Keys.C
                If e.Control Then
                    barBtnCopy_ItemClick(barBtnCopy, New ItemClickEventArgs(barBtnCopy, barBtnCopy.Links(0)))
                End If
            Case Keys.V
                Clipboard.Clear()
                If e.Control Then
                    barBtnPaste_ItemClick(barBtnPaste, New ItemClickEventArgs(barBtnPaste, barBtnCopy.Links(0)))
                End If

        End Select
    End Sub

    Private Sub riCboLogicOperator_CustomItemDisplayText(sender As Object, e As CustomItemDisplayTextEventArgs) Handles riCboBillLogicOperator.CustomItemDisplayText, riCboQuotaLogicOperator.CustomItemDisplayText
        ' Each logic-operator item's value is cast to LogicOperatorType and shown with the text
        ' from MathEx.GetLogicOperatorDisplayText.
        e.DisplayText = MathEx.GetLogicOperatorDisplayText(CType(e.Value, LogicOperatorType))
    End Sub

    ''' <summary>
    ''' When the left operand column is focused, the editor's context menu is rebuilt from the
    ''' property names of the row's component type, leaving out "构件类型" and "构件分组" and putting "专业类型"
    ''' at position 1.
    ''' </summary>
    Private Sub riTxtOperand_BeforeShowMenu(sender As Object, e As BeforeShowMenuEventArgs) Handles riTxtBillOperand.BeforeShowMenu, riTxtQuotaOperand.BeforeShowMenu

        Dim view As BandedGridView
        Dim column As BandedGridColumn


        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            view = bvwBillCondition
            column = gdcBillLeftOperand
        Else
            view = bvwQuotaCondition
            column = gdcQuotaLeftOperand
        End If

        If view.FocusedColumn.Equals(column) Then

            Dim crntMatchView As BillQuotaMatchView = CType(view.GetFocusedRow, BillQuotaMatchView)

            Dim names() As String = ComponentMethod.GetComponentPropertyNames(crntMatchView.ComponentType)

            CType(e.Menu, DXSubMenuItem).Items.Clear()
            For Each propName As String In names
                If propName = "构件类型" OrElse propName = "构件分组" Then Continue For
                CType(e.Menu, DXSubMenuItem).Items.Add(New DXMenuItem(propName, AddressOf dxPropertyNameMenuItem_Click))
            Next
            CType(e.Menu, DXSubMenuItem).Items.Insert(1, New DXMenuItem("专业类型", AddressOf dxPropertyNameMenuItem_Click))
        End If
    End Sub

    ''' <summary>
    ''' F9, F10 and F11 replace the selection with (), [] or {} and step the caret back one place so
    ''' it sits inside the pair: with "ab" typed, F10 gives "ab[]" with the caret between the
    ''' brackets.
    ''' </summary>
    Private Sub riTxtOperand_KeyDown(sender As Object, e As KeyEventArgs) Handles riTxtBillOperand.KeyDown, riTxtQuotaOperand.KeyDown
        Dim operandTxt As TextEdit = CType(sender, TextEdit)
        Select Case e.KeyCode
            Case Keys.F9
                operandTxt.SelectedText = "()"
                operandTxt.SelectionStart -= 1
            Case Keys.F10
                operandTxt.SelectedText = "[]"
                operandTxt.SelectionStart -= 1
            Case Keys.F11
                operandTxt.SelectedText = "{}"
                operandTxt.SelectionStart -= 1
        End Select
    End Sub


#End Region

End Class
