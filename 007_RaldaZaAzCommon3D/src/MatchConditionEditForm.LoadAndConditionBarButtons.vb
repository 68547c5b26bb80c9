' Edits the bill and quota match conditions of the BillQuotaManager given to the constructor,
' through a BillQuotaManagerView that wraps it. The constructor checks the manager, sets up the
' operator combo editors and collects the merge columns. Load builds the component tree and binds
' the navigation controls and both grids to the view's collections. Each toolbar handler picks the
' bill or the quota grid from the selected tab, calls a view method, then refreshes that grid and
' restores focus or selection. A shared counter, existItem, is raised in Load and lowered in
' FormClosed, and FormClosing reads it to decide whether to ask about saving; changes reach the
' manager only through Commit.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Base
Imports RaldaZa.NetExtension.ControlEx
Imports DevExpress.XtraEditors.Repository
Imports RaldaZa.NetExtension.FormatEx

Partial Public Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps each listed component type to one of three speciality category values, given as casts
    ''' of plain integers. Types that are not listed have no entry, so indexing the dictionary with
    ''' them throws KeyNotFoundException, while TryGetValue returns False.
    ''' </summary>
    Private ReadOnly dicGenralSpecialityMapping As New Dictionary(Of AzComponentType, AzSpecialityCategory) From {
        {CType(1, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(2, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(3, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(6, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(7, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(8, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(9, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(10, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(11, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(16, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(17, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(18, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(19, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(20, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(108, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(22, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(23, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(126, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(71, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(29, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(32, AzComponentType), CType(1, AzSpecialityCategory)},
        {CType(15, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(33, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(34, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(35, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(36, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(37, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(115, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(39, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(40, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(41, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(42, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(43, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(44, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(45, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(46, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(47, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(48, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(73, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(49, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(50, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(51, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(52, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(54, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(72, AzComponentType), CType(2, AzSpecialityCategory)},
        {CType(12, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(14, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(55, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(56, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(63, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(64, AzComponentType), CType(3, AzSpecialityCategory)},
        {CType(138, AzComponentType), CType(3, AzSpecialityCategory)}
    }
    ''' <summary>
    ''' Shared by every instance of the form and counts windows that have passed Load but not yet
    ''' closed. Trace: the first window goes 0→1 and the second goes 1→2. The third sees 2&gt;1,
    ''' counts itself (3) and closes at once, and its FormClosed brings the count back to 2. So at
    ''' most two windows stay open.
    ''' </summary>
    Private Shared existItem As Integer

#Region "WinForm事件"
    ''' <summary>
    ''' The manager is checked before InitializeComponent, so a missing or empty manager fails
    ''' before any control is built.
    ''' </summary>
    Public Sub New(ByVal sysBillQuotaManager As BillQuotaManager)
        If sysBillQuotaManager Is Nothing Then
            Throw New Exception("构造函数参数""sysBillQuotaManager""不能为Nothing！")
        ElseIf sysBillQuotaManager.IsEmpty Then
            Throw New Exception("构造函数参数""sysBillQuotaManager""未连接外部数据库！")
        End If
        InitializeComponent()

        ' Every edit in this form goes through billQuotaManagerView. Nothing is written to the
        ' manager until Commit runs in FormClosing.
        _billQuotaManager = sysBillQuotaManager
        billQuotaManagerView = New BillQuotaManagerView(_billQuotaManager)

        '定列头单元格显示&编辑字符串格式
        Me.riCboBillLogicOperator.DisplayFormat.Format = New LogicOperatorFormat
        ' The edit format reuses the same formatter instance as the display format, so an operator
        ' reads the same while shown and while edited.
        Me.riCboBillLogicOperator.EditFormat.Format = Me.riCboBillLogicOperator.DisplayFormat.Format
        ' The items are the values GetEnums returns for LogicOperatorType.
        Me.riCboBillLogicOperator.Items.AddRange(EnumExtension.GetEnums(Of LogicOperatorType)())
        ' The quota operator editor takes the bill editor's formatter and items, so both grids
        ' offer the same operator list in the same text.
        Me.riCboQuotaLogicOperator.DisplayFormat.Format = Me.riCboBillLogicOperator.DisplayFormat.Format
        Me.riCboQuotaLogicOperator.EditFormat.Format = Me.riCboBillLogicOperator.DisplayFormat.Format
        Me.riCboQuotaLogicOperator.Items.AddRange(Me.riCboBillLogicOperator.Items)

        '需要5列*2：序号、编号、名称、关键字、构件类型
        Dim hashColumn = New HashSet(Of GridColumn)
        ' Five columns from each grid, both the bill grid and the quota grid, are stored in
        ' hashMergeColumn. Because it is a HashSet, a column added twice is kept only once.
        hashColumn.Add(Me.gdcBillSerialNum)
        hashColumn.Add(Me.gdcBillCode)
        hashColumn.Add(Me.gdcBillName)
        hashColumn.Add(Me.gdcBillKeyword)
        hashColumn.Add(Me.gdcBillComponentType)

        hashColumn.Add(Me.gdcQuotaSerialNum)
        hashColumn.Add(Me.gdcQuotaCode)
        hashColumn.Add(Me.gdcQuotaName)
        hashColumn.Add(Me.gdcQuotaKeyword)
        hashColumn.Add(Me.gdcQuotaComponentType)
        hashMergeColumn = hashColumn
    End Sub

    Private Sub MatchConditionEditForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The window is counted before Close so that the decrement in FormClosed, which also runs
        ' for this window, keeps the counter balanced.
        If existItem > 1 Then
            existItem += 1
            Me.Close()
            Return
        End If
        existItem += 1

        ' Builds a two-level tree with groups as parents and component types as children. The 未定义
        ' group and combined component types are left out.
        Dim components = ComponentMethod.GetComponentGroups()
        ' BeginUpdate and EndUpdate wrap the node adds so the tree repaints once after it is
        ' built.
        Me.tvwComponentList.BeginUpdate()
        For Each componentGroup In components
            If componentGroup = AzComponentGroup.未定义 Then
            Else
                Dim subNode = Me.tvwComponentList.Nodes.Add(componentGroup.ToString)
                Dim componentTypes = ComponentMethod.GetComponentTypes(componentGroup)
                For Each type In componentTypes
                    If ComponentMethod.IsCombineComponent(type) Then
                        '组合型构件不允许生成
                    Else
                        subNode.Nodes.Add(type.ToString)
                    End If
                Next
            End If
        Next
        Me.tvwComponentList.ExpandAll()
        Me.tvwComponentList.EndUpdate()
        ' Selects the first type under the first group. This requires the first group kept to have
        ' at least one non-combined type, or Item(0) throws ArgumentOutOfRangeException.
        Me.tvwComponentList.SelectedNode = Me.tvwComponentList.Nodes.Item(0).Nodes.Item(0)

        ' Both navigation controls share the form's manager. The grids bind to the view's bill and
        ' quota collections, which the toolbar handlers change in place and then show with
        ' RefreshData.
        Me.billNavigation.BillQuotaManager = Me._billQuotaManager
        Me.quotaNavigation.BillQuotaManager = Me._billQuotaManager
        Me.gcBillCondition.DataSource = billQuotaManagerView.BillConditionItem
        Me.gcQuotaCondition.DataSource = Me.billQuotaManagerView.QuotaConditionItem
    End Sub

    Private Sub MatchConditionEditForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' The save prompt is shown while the shared counter is at most 2; a third window, which
            ' closes itself on load, closes without asking and without committing.
            If existItem <= 2 Then
                ' Yes commits and lets the form close, No closes and drops the edits, and Cancel
                ' keeps the form open.
                Select Case MessageBox.Show(Me, "是否保存当前更改！", "提示", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    Case DialogResult.Yes
                        billQuotaManagerView.Commit()
                    Case DialogResult.Cancel
                        e.Cancel = True
                End Select
            End If
        Catch ex As Exception
            ' If Commit throws, the close is cancelled so the unsaved edits stay in the open
            ' window, and the error text is shown.
            e.Cancel = True
            MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub MatchConditionEditForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs for every window that closes, including one that closed itself in Load.
        existItem -= 1
    End Sub
#End Region

#Region "工具栏"
    Private Sub barBtnAddViewData_ItemClick(sender As Object, e As ItemClickEventArgs) _
            Handles barBtnAddViewData.ItemClick
        ' Any tab other than tapBillCondition is treated as the quota tab. The same rule picks the
        ' grid in every toolbar handler.
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            Dim billQuotaView = CType(bvwBillCondition.GetFocusedRow(), BillQuotaMatchView)
            ' The focused row, which may be Nothing when the grid is empty, is passed as the
            ' anchor for the insert. The grid is refreshed before FindRow so that the new row
            ' already has a handle to focus.
            Dim newBillQuotaView = billQuotaManagerView.InsertConditionData(billQuotaView, False)
            bvwBillCondition.RefreshData()
            bvwBillCondition.FocusedRowHandle = bvwBillCondition.FindRow(newBillQuotaView)
        Else
            Dim billQuotaView = CType(bvwQuotaCondition.GetFocusedRow(), BillQuotaMatchView)
            Dim newBillQuotaView = billQuotaManagerView.InsertConditionData(billQuotaView, False)
            bvwQuotaCondition.RefreshData()
            bvwQuotaCondition.FocusedRowHandle = bvwQuotaCondition.FindRow(newBillQuotaView)
        End If
    End Sub

    Private Sub barBtnCopy_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnCopy.ItemClick
        Dim gridView As BandedGridView
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            gridView = Me.bvwBillCondition
        Else
            gridView = Me.bvwQuotaCondition
        End If
        ' With nothing selected, the clipboard is left as it was.
        If gridView.SelectedRowsCount = 0 Then Return

        Dim billQuotaViews = New List(Of BillQuotaMatchView)
        For Each rowIndex In gridView.GetSelectedRows()
            ' GetRow returns Object, which is narrowed to BillQuotaMatchView as the row is added.
            ' Rows follow the order that GetSelectedRows returns.
            billQuotaViews.Add(gridView.GetRow(rowIndex))
        Next
        ' A False result from SetConditionClipboardData only shows a warning, and the grid is not
        ' touched.
        If billQuotaManagerView.SetConditionClipboardData(billQuotaViews) = False Then
            MessageBox.Show(Me, "复制失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
    End Sub

    Private Sub barBtnPaste_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnPaste.ItemClick
        Dim gridView As BandedGridView
        Dim pasteValues() As BillQuotaMatchView
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            gridView = Me.bvwBillCondition
            ' The Boolean tells PasteConditionData which side is active: True for the bill tab,
            ' False for the quota tab.
            pasteValues = billQuotaManagerView.PasteConditionData(True)
        Else
            gridView = Me.bvwQuotaCondition
            pasteValues = billQuotaManagerView.PasteConditionData(False)
        End If

        If pasteValues.Length = 0 Then
            MessageBox.Show(Me, "粘贴项为空，粘贴失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        Else
            ' After a refresh, the selection is replaced by the pasted rows. Any pasted item that
            ' FindRow cannot locate (negative handle) is skipped, and focus goes to the first
            ' pasted item.
            gridView.RefreshData()
            gridView.ClearSelection()
            Dim targetRowHandle As Integer
            For Each item In pasteValues
                targetRowHandle = gridView.FindRow(item)
                If targetRowHandle < 0 Then Continue For
                gridView.SelectRow(targetRowHandle)
            Next
            gridView.FocusedRowHandle = gridView.FindRow(pasteValues(0))
        End If
    End Sub

    Private Sub barBtnPasteSub_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnPasteSub.ItemClick
        Dim gridView As BandedGridView
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            gridView = Me.bvwBillCondition
        Else
            gridView = Me.bvwQuotaCondition
        End If
        ' Pasting sub-items needs a focused host row, and with none the click does nothing. This
        ' PasteConditionData overload takes the host row instead of a side flag.
        Dim hostData = TryCast(gridView.GetFocusedRow(), BillQuotaMatchView)
        If hostData Is Nothing Then Return

        Try
            Dim pasteValues = billQuotaManagerView.PasteConditionData(hostData)
            ' An empty result is reported as a failure. Exceptions from the paste are caught below
            ' and shown as a warning instead of being raised further.
            If pasteValues.Count = 0 Then
                MessageBox.Show(Me, "执行粘贴子项失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            Else
                gridView.RefreshData()
                gridView.ClearSelection()
                Dim targetRowHandle As Integer
                For Each item In pasteValues
                    targetRowHandle = gridView.FindRow(item)
                    If targetRowHandle < 0 Then Continue For
                    gridView.SelectRow(targetRowHandle)
                Next
                gridView.FocusedRowHandle = gridView.FindRow(pasteValues(0))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub barBtnRefreshCondition_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnRefreshCondition.ItemClick
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            ' Both branches call RefreshActiveView in the same way; they differ only in which grid
            ' is refreshed afterwards.
            Me.billQuotaManagerView.RefreshActiveView()
            Me.bvwBillCondition.RefreshData()
        Else
            Me.billQuotaManagerView.RefreshActiveView()
            Me.bvwQuotaCondition.RefreshData()
        End If
    End Sub

    Private Sub barBtnDelect_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnDelect.ItemClick
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            ' The first argument picks the side (True for bill, False for quota), and the second
            ' is True in both branches.
            billQuotaManagerView.RemoveInvalidData(True, True)
            bvwBillCondition.RefreshData()
        Else
            Me.billQuotaManagerView.RemoveInvalidData(False, True)
            Me.bvwQuotaCondition.RefreshData()
        End If
    End Sub

    Private Sub barBtnMoveUp_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnMoveUp.ItemClick
        Dim gridView As BandedGridView
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            gridView = Me.bvwBillCondition
        Else
            gridView = Me.bvwQuotaCondition
        End If

        Dim focusedRowNum = gridView.FocusedRowHandle
        ' A negative handle means no data row is focused, so there is nothing to move.
        If focusedRowNum < 0 Then Return

        Dim focusedView = CType(gridView.GetFocusedRow(), BillQuotaMatchView)
        Dim predecessorView As BillQuotaMatchView
        ' Walks upward past rows that share the focused row's BillQuotaMatch instance and swaps
        ' with the first row whose match differs. Example: rows 0=A, 1=B, 2=B with row 2 focused;
        ' row 1 is skipped and row 0 is swapped. If the walk reaches −1, a warning is shown
        ' instead.
        Do
            focusedRowNum -= 1
            If focusedRowNum < 0 Then Exit Do
            predecessorView = CType(gridView.GetRow(focusedRowNum), BillQuotaMatchView)
            If Object.ReferenceEquals(focusedView.BillQuotaMatch, predecessorView.BillQuotaMatch) Then
                Continue Do
            Else
                billQuotaManagerView.SwapViewData(focusedView, predecessorView)
                gridView.RefreshData()
                ' After the swap and refresh, focus follows the moved view object rather than
                ' staying on the old row number.
                gridView.FocusedRowHandle = gridView.FindRow(focusedView)
                Exit Sub
            End If
        Loop
        MessageBox.Show(Me, "当前位置无法上移！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub barBtnMoveDown_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnMoveDown.ItemClick
        Dim gridView As BandedGridView
        If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
            gridView = Me.bvwBillCondition
        Else
            gridView = Me.bvwQuotaCondition
        End If
        Dim focusedRowNum = gridView.FocusedRowHandle
        ' Same block-skipping rule as moving up, but the walk goes forward and stops at RowCount.
        If focusedRowNum < 0 OrElse focusedRowNum >= gridView.RowCount Then Return

        Dim focusedView = CType(gridView.GetFocusedRow(), BillQuotaMatchView)
        Dim successorView As BillQuotaMatchView
        Do
            focusedRowNum += 1
            If focusedRowNum >= gridView.RowCount Then Exit Do
            successorView = CType(gridView.GetRow(focusedRowNum), BillQuotaMatchView)
            If Object.ReferenceEquals(focusedView.BillQuotaMatch, successorView.BillQuotaMatch) Then
                Continue Do
            Else
                billQuotaManagerView.SwapViewData(focusedView, successorView)
                gridView.RefreshData()
                gridView.FocusedRowHandle = gridView.FindRow(focusedView)
                Exit Sub
            End If
        Loop
        MessageBox.Show(Me, "当前位置无法下移！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub barBtnQuickMove_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnQuickMove.ItemClick
        ' The callback receives the serial numbers to move and a target serial number. It runs
        ' later, when the move form invokes it.
        Dim pasteSubForm = New MoveMatchConditionForm(Sub(moveSerialNums, targetSerialNum)
                                                          ' The set removes duplicate serial numbers, so
                                                          ' {3,5,3} becomes {3,5}.
                                                          Dim moveSerialNumsSet = New HashSet(Of Integer)
                                                          For Each moveSerialNum In moveSerialNums
                                                              moveSerialNumsSet.Add(moveSerialNum)
                                                          Next

                                                          '准备参数：训查询的GridView对象、数据、目标行
                                                          Dim gridView As BandedGridView
                                                          Dim dataSource As IEnumerable(Of BillQuotaMatchView)
                                                          ' The tab is read when the callback runs, not when
                                                          ' the button was clicked. Because the move form is
                                                          ' modeless, switching tabs in between changes which
                                                          ' grid the move applies to.
                                                          If tacBillQuotaCondition.SelectedTab.Equals(tapBillCondition) Then
                                                              gridView = Me.bvwBillCondition
                                                              dataSource = Me.billQuotaManagerView.BillConditionItem
                                                          Else
                                                              gridView = Me.bvwQuotaCondition
                                                              dataSource = Me.billQuotaManagerView.QuotaConditionItem
                                                          End If
                                                          Dim targetRowData As BillQuotaMatchView = Nothing
                                                          Dim moveRowData = New Dictionary(Of Integer, BillQuotaMatchView)
                                                          ' One pass over the data does two jobs. It keeps the
                                                          ' last row whose serial equals the target, and it
                                                          ' keeps the first row found for each serial to be
                                                          ' moved. Example: moving {3,5} to 8 collects one row
                                                          ' for serial 3 and one for serial 5, and fails if no
                                                          ' row has serial 8.
                                                          For Each rowData In dataSource
                                                              '获取目标行数据
                                                              If rowData.SerialNum = targetSerialNum Then
                                                                  targetRowData = rowData
                                                              End If
                                                              If moveSerialNumsSet.Contains(rowData.SerialNum) = False Then Continue For
                                                              If moveRowData.ContainsKey(rowData.SerialNum) = True Then Continue For

                                                              moveRowData.Add(rowData.SerialNum, rowData)
                                                          Next

                                                          ' Both a row to move and a target row are required;
                                                          ' without either, a warning is shown and nothing is
                                                          ' swapped.
                                                          If moveRowData.Count = 0 OrElse targetRowData Is Nothing Then
                                                              MessageBox.Show(Me, "未找到要移动的行或目标行！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                              Return
                                                          End If

                                                          '执行交换
                                                          billQuotaManagerView.SwapViewData(moveRowData.Values, targetRowData)

                                                          ' Focus goes to whichever moved row the dictionary
                                                          ' enumerates first.
                                                          gridView.RefreshData()
                                                          gridView.FocusedRowHandle = gridView.FindRow(moveRowData.Values.First)
                                                      End Sub)
        ' Show(Me) opens the move form without blocking and makes this window its owner, so both
        ' stay usable while the move form is open.
        pasteSubForm.Show(Me)
    End Sub
#End Region
End Class
