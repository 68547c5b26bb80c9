' Shows a summed-quantity report in a DevExpress grid bound to a SumQuantityItem, with grouping,
' custom sorting, row colouring, totals and tooltips. Assigning SumQuantityItem binds the grid.
' RefreshData sorts the item and then refreshes the view. SetSelectedRowBackColor stores a
' TagColor on the selected rows, and the RowStyle handler paints it. The _isShowTip flag is shared
' by the toolbar label and the menu item, and it controls whether the focused-row tooltip is
' shown. The locate menu gathers PhysicalItem entries from the selected rows and raises
' NeedLocatePhysical.
Imports System.ComponentModel
Imports RaldaZa.AzCommon3D.AzData
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace AzControl
Public Class SumQuantityReport


    ''' <summary>
    ''' Backing field for SumQuantityItem; the same object is set as the grid's DataSource.
    ''' </summary>
    Private _sumQuantityItem As SumQuantityItem
    ''' <summary>
    ''' Controls whether the focused-row tooltip is shown. It starts True and is switched by both
    ''' the tip label and the dynamic-tip menu item.
    ''' </summary>
    Private _isShowTip As Boolean = True

    ''' <summary>
    ''' Raised from the locate menu with the PhysicalQuantity items of all selected data rows, so
    ''' that a host can find them in its physical-quantity report.
    ''' </summary>
    <Description("当需要定位实物量报表中给定的数据行时触发。")>
    Public Event NeedLocatePhysical(ByVal sender As Object, ByVal e As NeedLocatePhysicalEventArgs)


#Region "公有属性"

    <Browsable(False)>
    Public Property SumQuantityItem As SumQuantityItem
        Get
            Return _sumQuantityItem
        End Get
        Set(ByVal value As SumQuantityItem)
            ' Rebinding is skipped only when both the new and the current item are non-Nothing and
            ' Equals each other. Assigning Nothing still goes through and clears the DataSource.
            If (value IsNot Nothing) AndAlso (_sumQuantityItem IsNot Nothing) AndAlso
                value.Equals(_sumQuantityItem) Then
                Return
            End If
            _sumQuantityItem = value
            gcSumQuantity.DataSource = _sumQuantityItem
            ' Opens every group so that rows under the grouping are visible right after binding.
            gvwSumQuantity.ExpandAllGroups()
        End Set
    End Property

    <Description("指示是否在报表上显示构件类型列。")>
    Public Property ShowComponentTypeColumn As Boolean
        Get
            Return gdcComponentType.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Grouping is cleared first, and this also drops any groups the user dragged in. When
            ' shown, the component type becomes group level 0. When hidden, the grid is left
            ' ungrouped.
            gvwSumQuantity.ClearGrouping()
            gdcComponentType.Visible = value
            If value Then
                gdcComponentType.GroupIndex = 0
            End If
        End Set
    End Property

    <Description("指示是否在报表上显示分组面板。")>
    Public Property ShowGroupPanel As Boolean
        Get
            Return gvwSumQuantity.OptionsView.ShowGroupPanel
        End Get
        Set(ByVal value As Boolean)
            gvwSumQuantity.OptionsView.ShowGroupPanel = value
        End Set
    End Property

    <Description("设置汇总量报表字体样式")>
    Public Overrides Property Font As System.Drawing.Font
        Get
            Return gvwSumQuantity.Appearance.Row.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            gvwSumQuantity.Appearance.Row.Font = value
        End Set
    End Property

    <Description("设置汇总量报表控件背景色")>
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return gvwSumQuantity.Appearance.Row.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            gvwSumQuantity.Appearance.Row.BackColor = value
            ' The Empty appearance is set as well, so the area below the last row matches the row
            ' colour.
            gvwSumQuantity.Appearance.Empty.BackColor = value
        End Set
    End Property

    <Description("设置汇总量报表网格线颜色")>
    Public Property GridLineColor As System.Drawing.Color
        Get
            ' The getter reads only the vertical line colour. The setter writes both lines, so
            ' after a set they agree.
            Return gvwSumQuantity.Appearance.VertLine.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            gvwSumQuantity.Appearance.HorzLine.BackColor = value
            gvwSumQuantity.Appearance.VertLine.BackColor = value
        End Set
    End Property

#End Region


#Region "公有方法"

    Public Sub RefreshData()
        ' The item is sorted in place before the view re-reads it. Refreshing first would show the
        ' old order.
        If SumQuantityItem Is Nothing Then Return
        SumQuantityItem.Sort()
        gvwSumQuantity.RefreshData()
        gvwSumQuantity.ExpandAllGroups()
    End Sub

    Public Function SetSelectedRowBackColor(ByVal tagColor As Color) As Boolean
        ' Returns False when no row is focused, for example on an empty grid. Otherwise it returns
        ' True, even if every selected handle is a group row. Negative handles are group rows and
        ' carry no data. The colour appears when RowStyle next styles those rows.
        If gvwSumQuantity.FocusedRowHandle < 0 Then Return False
        Dim selectedRowHandles As Integer() = gvwSumQuantity.GetSelectedRows()
        For Each rowHandle As Integer In selectedRowHandles
            If rowHandle < 0 Then
                Continue For
            End If
            Dim sumData As SumQuantityData = gvwSumQuantity.GetRow(rowHandle)
            sumData.TagColor = tagColor
        Next
        Return True
    End Function

    Public Sub ShowConvertParamSetForm()
        If SumQuantityItem Is Nothing Then Return
        Dim sumParamForm As Form = Nothing
        ' The dialog is chosen by speciality category, and any other category returns without
        ' showing a dialog. KindProjData is cast to the concrete type matching the category, and
        ' the cast throws if the two disagree.
        Select Case SumQuantityItem.KindProjData.SpecialityCategory
            Case AzBase3D.AzSpecialityCategory.电气工程
                sumParamForm = New ElectricSumParamForm(
                DirectCast(SumQuantityItem.KindProjData, ElectricKindProject))
            Case AzBase3D.AzSpecialityCategory.水暖工程
                sumParamForm = New PlumSumParamForm(
                    DirectCast(SumQuantityItem.KindProjData, PlumbingKindProject))
            Case AzBase3D.AzSpecialityCategory.通风空调
                sumParamForm = New HvacSumParamForm(
                DirectCast(SumQuantityItem.KindProjData, HvacKindProject))
            Case Else
                Return
        End Select
        ' Using disposes the dialog after it closes. On OK the quantities are recomputed and the
        ' view is refreshed without re-sorting.
        Using sumParamForm
            If sumParamForm.ShowDialog(Me) = DialogResult.OK AndAlso (SumQuantityItem IsNot Nothing) Then
                SumQuantityItem.KindProjData.SumQuantityItem.RefreshQuantity()
                gvwSumQuantity.RefreshData()
            End If
        End Using
    End Sub

#End Region


#Region "控件事件"
    ''' <summary>
    ''' 重写排序事件
    ''' </summary>
    Private Sub gvwSumQuantity_CustomColumnSort(sender As Object, e As CustomColumnSortEventArgs) Handles gvwSumQuantity.CustomColumnSort
        ' Empty categories sort after non-empty ones. For example, "" against "A" gives Result 1,
        ' so the empty one goes below. When both are empty or both are non-empty, Result stays 0.
        If e.Column.Equals(gdcCategory) Then
            Dim classify1 As String = e.Value1.ToString()
            Dim classify2 As String = e.Value2.ToString()
            If classify1.Length = 0 Then
                If classify2.Length > 0 Then
                    e.Result = 1
                End If
            ElseIf classify2.Length = 0 Then
                If classify1.Length > 0 Then
                    e.Result = -1
                End If
            End If
        ElseIf e.Column.Equals(gdcSystemType) Then
            ' The cell values are read as bytes and converted to AzSystemType. The 未定义 (undefined)
            ' value is placed last, and other values follow the enum order.
            Dim systemType1 As AzBase3D.AzSystemType = CType(CByte(e.Value1), AzBase3D.AzSystemType)
            Dim systemType2 As AzBase3D.AzSystemType = CType(CByte(e.Value2), AzBase3D.AzSystemType)
            If systemType1 = AzBase3D.AzSystemType.未定义 AndAlso systemType2 <> AzBase3D.AzSystemType.未定义 Then
                e.Result = 1
            ElseIf systemType1 <> AzBase3D.AzSystemType.未定义 AndAlso systemType2 = AzBase3D.AzSystemType.未定义 Then
                e.Result = -1
            Else
                e.Result = systemType1.CompareTo(systemType2)
            End If
        End If
        ' Handled is set only for a non-zero result. Ties, and all other columns, fall back to the
        ' grid's default comparison.
        If e.Result <> 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' 自定义行号 
    ''' </summary>
    Private Sub gvSumQuantity_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwSumQuantity.CustomDrawRowIndicator
        ' Data rows show their handle plus one, so handle 0 shows "1". Group rows have negative
        ' handles and get no number.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString()
        End If
    End Sub

    ''' <summary>
    ''' 设置行背景色
    ''' </summary>
    Private Sub gvwSumQuantity_RowStyle(sender As Object, e As RowStyleEventArgs) Handles gvwSumQuantity.RowStyle
        If e.RowHandle < 0 Then Return
        Dim row As Object = gvwSumQuantity.GetRow(e.RowHandle)
        If row Is Nothing Then Return
        Dim sumRow As SumQuantityData = DirectCast(row, SumQuantityData)
        ' Comparing with Nothing compares against the default Color. Rows that were never tagged
        ' keep the view's normal appearance.
        If sumRow.TagColor <> Nothing Then
            e.Appearance.BackColor = sumRow.TagColor
        End If
    End Sub

    ''' <summary>
    ''' 调整底部行数和合计值提示信息
    ''' </summary>
    Private Sub gvwSumQuantity_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles gvwSumQuantity.SelectionChanged
        Dim selectRowHandles As Integer() = gvwSumQuantity.GetSelectedRows()
        ' Only data rows add to the total, and it is rounded to three decimals. For example,
        ' 1.2345 + 2 gives 3.235 (3.2345 rounded).
        Dim sumValue As Double = 0
        For Each rowHandle In selectRowHandles
            If rowHandle < 0 Then
                Continue For
            End If
            Dim sumRowData As SumQuantityData = gvwSumQuantity.GetRow(rowHandle)
            sumValue += sumRowData.Quantity
        Next
        lblSumRowCount.Text = "行数：" & selectRowHandles.Length.ToString() & "        " &
            "合计：" & Math.Round(sumValue, 3).ToString()
    End Sub

    ''' <summary>
    ''' 行显示焦点时动态提示构件属性
    ''' </summary>
    Private Sub gvwSumQuantity_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles gvwSumQuantity.FocusedRowChanged
        ' No tip is shown unless the grid control itself has input focus.
        If e.FocusedRowHandle < 0 Then Return
        If Not gcSumQuantity.IsFocused Then Return
        Dim tipInfo As String = Nothing
        Dim currSumData As SumQuantityData = gvwSumQuantity.GetFocusedRow()
        '获取构件属性
        Dim propertyInfo As Dictionary(Of String, String) =
            currSumData.SumQuantityItem.KindProjData.SingleProject.ProjectDocument.GetComponentProperty(currSumData.ID)
        ' When the document returns no property dictionary for the row's ID, the text of the
        ' matching SumConditionMatch is used instead. Each property line starts with CrLf and a
        ' bold key, and TrimStart later removes the leading break. Concatenating onto Nothing acts
        ' as concatenating onto an empty string.
        If propertyInfo Is Nothing Then
            Dim sumMatch As AzBase3D.Document.SumConditionMatch =
                    SumQuantityItem.GetSumMatchById(currSumData.ID)
            If sumMatch IsNot Nothing Then tipInfo = sumMatch.ToString()
        Else
            For Each kvp As KeyValuePair(Of String, String) In propertyInfo
                tipInfo += vbCrLf + "<b>" + kvp.Key + "</b>" + "：" + kvp.Value
            Next
        End If
        If String.IsNullOrEmpty(tipInfo) Then Return
        ' Every "True" or "False" in the text is replaced, including inside keys and values, not
        ' only in boolean values.
        tipInfo = tipInfo.Replace("True", "是")
        tipInfo = tipInfo.Replace("False", "否")
        Dim tipEvent As ToolTipControllerShowEventArgs = tipRow.CreateShowArgs()
        ' HTML text is enabled so that the <b> tags around property names render as bold.
        tipEvent.AllowHtmlText = DefaultBoolean.True
        tipEvent.ToolTip = tipInfo.TrimStart()
        '是否显示动态提示
        If _isShowTip Then tipRow.ShowHint(tipEvent)
    End Sub

    ''' <summary>
    ''' 使用Esc取消已选行的高亮颜色
    ''' </summary>
    Private Sub gvwSumQuantity_KeyDown(sender As Object, e As KeyEventArgs) Handles gvwSumQuantity.KeyDown
        ' Escape clears the selection only when more than one row is selected. A single focused
        ' row stays selected.
        If e.KeyCode = Keys.Escape AndAlso gvwSumQuantity.SelectedRowsCount > 1 Then
            gvwSumQuantity.ClearSelection()
        End If
    End Sub

    ''' <summary>
    ''' 反查选中行对应的实物量
    ''' </summary>
    Private Sub tsrMnuLocatePhysical_Click(sender As Object, e As EventArgs) Handles tsrMnuLocatePhysical.Click
        ' The PhysicalItem lists of the selected rows are appended without removing duplicates.
        ' The event is raised even if only group rows are selected and the list is empty.
        If gvwSumQuantity.FocusedRowHandle < 0 Then Return
        Dim locateData As New List(Of PhysicalQuantity)
        Dim selectRowHandles As Integer() = gvwSumQuantity.GetSelectedRows()
        For Each rowHandle As Integer In selectRowHandles
            If rowHandle < 0 Then
                Continue For
            End If
            Dim sumData As SumQuantityData = gvwSumQuantity.GetRow(rowHandle)
            locateData.AddRange(sumData.PhysicalItem)
        Next
        RaiseEvent NeedLocatePhysical(Me, New NeedLocatePhysicalEventArgs(locateData))
    End Sub

    Private Sub tsrMnuRefreshSort_Click(sender As Object, e As EventArgs) Handles tsrMnuRefreshSort.Click
        ' Re-sorts the bound item and expands all groups again, through RefreshData.
        RefreshData()
    End Sub

    Private Sub tsrMnuExpandGroup_Click(sender As Object, e As EventArgs) Handles tsrMnuExpandGroup.Click
        gvwSumQuantity.ExpandAllGroups()
    End Sub

    Private Sub tsrMnuCopy_Click(sender As Object, e As EventArgs) Handles tsrMnuCopy.Click
        gvwSumQuantity.CopyToClipboard()
    End Sub

    Private Sub tsrMnuCollapseGroup_Click(sender As Object, e As EventArgs) Handles tsrMnuCollapseGroup.Click
        gvwSumQuantity.CollapseAllGroups()
    End Sub

    Private Sub txtSumSearchText_TextChanged(sender As Object, e As EventArgs) Handles txtSumSearch.TextChanged
        ' After the find filter is applied to the trimmed text, the label shows the summary texts
        ' of the name and quantity columns. Here it reflects the filtered grid, not the selection
        ' totals that SelectionChanged writes.
        gvwSumQuantity.ApplyFindFilter(txtSumSearch.Text.Trim)
        lblSumRowCount.Text = "行数：" & gdcComponentName.SummaryText & "        " &
            "合计：" & gdcQuantity.SummaryText
    End Sub

    Private Sub tsrLblTips_Click(sender As Object, e As EventArgs) Handles tsrLblTip.Click
        ' A sunken border means tips are on. Both toggle handlers update the border, the menu
        ' check and _isShowTip together, so the three stay in step.
        If tsrLblTip.BorderStyle = Border3DStyle.Sunken Then
            tsrLblTip.BorderStyle = Border3DStyle.Raised
            tsrMnuDynamicTip.Checked = False
            _isShowTip = False
        Else
            tsrMnuDynamicTip.Checked = True
            tsrLblTip.BorderStyle = Border3DStyle.Sunken
            _isShowTip = True
        End If
    End Sub

    Private Sub tsrMnuDynamicTip_Click(sender As Object, e As EventArgs) Handles tsrMnuDynamicTip.Click
        ' Mirrors the label toggle: a checked item turns tips off and raises the label, and an
        ' unchecked item turns tips on and sinks the label.
        If tsrMnuDynamicTip.Checked Then
            tsrMnuDynamicTip.Checked = False
            tsrLblTip.BorderStyle = Border3DStyle.Raised
            _isShowTip = False
        Else
            tsrMnuDynamicTip.Checked = True
            tsrLblTip.BorderStyle = Border3DStyle.Sunken
            _isShowTip = True
        End If
    End Sub
#End Region


End Class
End Namespace
