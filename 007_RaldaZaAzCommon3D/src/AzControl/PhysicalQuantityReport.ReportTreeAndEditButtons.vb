' A partial user control that shows a physical-quantity dataset in a DevExpress tree list
' (tlPhysicalQuantity) with a grouped report list beside it (tlReportList), and runs the copy,
' cut, delete and insert toolbar commands. Assigning PhysicalQuantityItem is the main entry point:
' it unhooks the old item's change event, rebinds both lists, resets search and filter state,
' renumbers the visible columns and hooks the new item. RefreshData rereads the current item after
' edits, and the insert command and the custom-sum dialog both call it. The isOnRecoverExpandState
' and isOnSelectChild flags are set True only while a rebind or a programmatic selection runs.
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D.Events
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraEditors.Repository
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.Ext
Imports RaldaZa.AzCommon3D.AzData.Measure
Imports DevExpress.XtraTreeList.Columns

Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' 是否是按系统归类，默认采取高级
    ''' </summary>
    ''' <remarks></remarks>
    Private isSystemList As Boolean = False

    ''' <summary>
    ''' 表示当前的值是否允许被编辑
    ''' </summary>
    ''' <remarks></remarks>
    Private _allowEdit As Boolean = False

    ''' <summary>
    ''' 当需要通知定位图元时触发。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("当需要通知定位图元时触发。")>
    Public Event NeedLocateGraphics As NeedLocateGraphicsEventHandler
    ''' <summary>
    ''' 汇总当前实物量报表中选中的节点工程量后触发。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("汇总当前实物量报表中选中的节点工程量后触发。")>
    Public Event SummedSelectedNodeData As SummedSelectedNodeDataEventHandler

    ''' <summary>
    ''' 设置一个值指示当前控件中的数据是否允许编辑
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("设置一个值指示当前控件中的数据是否允许编辑")>
    Public Property AllowEdit As Boolean
        Get
            Return _allowEdit
        End Get
        Set(value As Boolean)
            ' Only a real change reaches SetEditButtonVisible, so assigning the same value again
            ' does nothing.
            If value <> _allowEdit Then
                _allowEdit = value
                SetEditButtonVisible(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 实物量数据集
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property PhysicalQuantityItem As AzData.PhysicalQuantityItem
        Get
            Return _physicalQuantityItem
        End Get
        Set(value As AzData.PhysicalQuantityItem)
            ' Becomes True when the specialty category changes: for example, a category other than
            ' 电气工程 replaced by 电气工程, or a first item whose category is not 未定义. It triggers the
            ' size-changed handler at the end of the setter.
            Dim invokeMenu As Boolean = False
            If (_physicalQuantityItem IsNot Nothing AndAlso value IsNot Nothing) Then
                If _physicalQuantityItem.Equals(value) Then

                    ' An equal item leaves the handler hooked and the bindings, search text and
                    ' expand state untouched.
                    Exit Property
                End If
                invokeMenu = _physicalQuantityItem.KindProject.SpecialityCategory <> value.KindProject.SpecialityCategory
            ElseIf _physicalQuantityItem Is Nothing AndAlso value IsNot Nothing Then
                invokeMenu = value.KindProject.SpecialityCategory <> AzBase3D.AzSpecialityCategory.未定义
            End If
            ' The handler is unhooked before the field is replaced, so the old item no longer
            ' raises changes into this control. It is re-added further down only for a non-null
            ' new item.
            If _physicalQuantityItem IsNot Nothing Then RemoveHandler _physicalQuantityItem.PhysicalQuantityPropertyChanged, AddressOf physicalQuantityItem_PhysicalQuantityPropertyChanged
            ' The property grid, check-list nodes and report list are cleared only for a null item
            ' or one with no quantity. Otherwise the binding below replaces their contents. The
            ' check list must already hold at least two root nodes.
            If value Is Nothing OrElse Not value.IsExistQuantity Then
                '清空属性数据源
                prgComponent.SelectedObject = Nothing
                '清空统计数据源
                tvwCheckList.Nodes.Item(0).Name = ""
                tvwCheckList.Nodes.Item(0).Nodes.Clear()
                tvwCheckList.Nodes.Item(1).Nodes.Clear()
                tlReportList.DataSource = Nothing
            End If
            ' Read before the field is overwritten, so the old and new project documents can be
            ' compared below.
            Dim oldDocument = If(_physicalQuantityItem Is Nothing, Nothing, _physicalQuantityItem.KindProject.SingleProject.ProjectDocument)
            _physicalQuantityItem = value
            tsrTxtReportCptListSearch.Text = ""
            ' The flag is True only while the tree list's data source is swapped.
            isOnRecoverExpandState = True
            tlPhysicalQuantity.DataSource = _physicalQuantityItem
            isOnRecoverExpandState = False
            If _physicalQuantityItem IsNot Nothing Then
                SetEditButtonVisible()

                If isSystemList Then
                    tlReportList.DataSource = _physicalQuantityItem.GetListByComponentSystem
                Else
                    tlReportList.DataSource = _physicalQuantityItem.GetListByComponentName
                End If

                Me.SetElecColumnVisible(_physicalQuantityItem.KindProject.SpecialityCategory = AzBase3D.AzSpecialityCategory.电气工程)

                ' The shared clipboard is cleared only when a previous document existed and the
                ' new item belongs to a different document. A first assignment, or one within the
                ' same document, keeps it.
                If oldDocument Is Nothing OrElse value.KindProject.SingleProject.ProjectDocument Is oldDocument Then
                Else
                    '实物量上下文内容清空
                    AzData.PhysicalQuantityItem.ClearClipboardData()
                End If
                Me.RefreshNodeExpandedState()

                ' The stored filter object, the tree list's find filter and the search box are all
                ' reset, so no search carries over to the new item.
                lisFilterDataObj = Nothing
                tlPhysicalQuantity.ApplyFindFilter("")
                ''清空查找栏
                Me.barTxtQuantitySearch.EditValue = ""
                ' vIdx starts at 0 and counts only visible columns in collection order, so hidden
                ' columns leave no gaps. For example, visible A, hidden B and visible C get
                ' indexes 0 and 1.
                Dim vIdx As Integer

                For Each tlc As TreeListColumn In tlPhysicalQuantity.Columns
                    If Not tlc.Visible Then Continue For
                    tlc.VisibleIndex = vIdx
                    vIdx += 1
                Next

                ' The handler is hooked only after rebinding finishes, so the rebind steps above
                ' do not run it for the new item.
                AddHandler _physicalQuantityItem.PhysicalQuantityPropertyChanged, AddressOf physicalQuantityItem_PhysicalQuantityPropertyChanged

            End If
            ' Runs on every path that reaches here, including a null value.
            Me.SetEditButtonEnable()
            ' Calls the size-changed handler directly, with the tree list as sender, only when the
            ' specialty category changed.
            If invokeMenu Then Me.tlPhysicalQuantity_SizeChanged(tlPhysicalQuantity, New EventArgs)


        End Set
    End Property

    ''' <summary>
    ''' 设置实物量报表字体样式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("设置实物量报表字体样式")>
    Public Overrides Property Font As Drawing.Font
        Get
            Return Me.tlPhysicalQuantity.Appearance.Row.Font
        End Get
        Set(value As Drawing.Font)
            tlPhysicalQuantity.Appearance.Row.Font = value
        End Set
    End Property
    ''' <summary>
    ''' 设置实物量报表控件背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("设置实物量报表控件背景色")>
    Public Overrides Property BackColor As Drawing.Color
        Get
            Return Me.tlPhysicalQuantity.Appearance.Row.BackColor
        End Get
        Set(value As Drawing.Color)
            tlPhysicalQuantity.Appearance.Row.BackColor = value
            tlPhysicalQuantity.Appearance.Empty.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 设置实物量报表网格线颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("设置实物量报表网格线颜色")>
    Public Property GridLineColor As Drawing.Color
        Get
            Return Me.tlPhysicalQuantity.Appearance.TreeLine.BackColor
        End Get
        Set(value As Drawing.Color)
            tlPhysicalQuantity.Appearance.TreeLine.BackColor = value
            tlPhysicalQuantity.Appearance.HorzLine.BackColor = value
            tlPhysicalQuantity.Appearance.VertLine.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 当前实物量报表是否开启递归选择
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("当前实物量报表是否开启递归选择")>
    Public Property RecursiveSelect As Boolean
        Get
            ' The button's state is inverted: Checked means recursive selection is off, so setting
            ' True unchecks it.
            Return Not Me.btsRecursiveSelect.Checked
        End Get
        Set(value As Boolean)
            Me.btsRecursiveSelect.Checked = Not value
        End Set
    End Property
    Private _SystemRowBackColor As Color = Drawing.Color.FromArgb(&HFFE4EEFA)
    ''' <summary>
    ''' 指示系统所在的数据行的背景色。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示系统所在的数据行的背景色。")>
    Public Property SystemRowBackColor As Color
        Get
            Return _SystemRowBackColor
        End Get
        Set(value As Color)
            _SystemRowBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field. It reads and writes the fore color of tlcReserveUser cells directly.
    ''' </summary>
    Public Property UserFormulaColor As Color
        Get
            Return tlcReserveUser.AppearanceCell.ForeColor
        End Get
        Set(value As Color)
            tlcReserveUser.AppearanceCell.ForeColor = value
        End Set

    End Property
    Private _UserRowBackColor As Color = Color.Orange
    ''' <summary>
    ''' 指示用户添加的数据行背景色。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Description("指示用户添加的数据行背景色。")>
    Public Property UserRowBackColor As Color
        Get
            Return _UserRowBackColor
        End Get
        Set(value As Color)
            _UserRowBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The column formats and the find setup are assigned after InitializeComponent, which creates
    ''' the columns.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        '实物量报表
        tlcWiringCount.Format.Format = New AzFormat.WiringCoutFormat
        tlcSubtotal.Format.Format = New AzFormat.QuantityFormat
        tlcTotal.Format.Format = New AzFormat.QuantityFormat
        ricboFactor.DisplayFormat.Format = New AzFormat.FactorFormat
        tlcWiringQuantity.Format.Format = New AzFormat.QuantityFormat

        ' Restricts the find panel to these nine columns, passed to DevExpress as field names
        ' joined by semicolons.
        tlPhysicalQuantity.OptionsFind.FindFilterColumns = String.Join(";", {tlcComponentName.FieldName, tlcWiringModel.FieldName, tlcWiringCount.FieldName, tlcFormula.FieldName,
                                                                 tlcMultiple.FieldName, tlcReserveGraphic.FieldName, tlcReserveUser.FieldName, tlcUnit.FieldName, tlcRemark.FieldName})
        UserRowBackColor = Color.Orange
        ' Each splitter is linked to its panel by the control's Name string, not by reference.
        SplitterEx1.AssociatedControl = pnlLeft.Name
        sptCheckList.AssociatedControl = tvwCheckList.Name
        sptProperty.AssociatedControl = prgComponent.Name
    End Sub

    ''' <summary>
    ''' Does nothing without an item. The expand-state flag covers both the data refresh and the
    ''' recovery of expanded nodes. The report list is rebuilt only when the caller asks, using the
    ''' same isSystemList choice as the setter.
    ''' </summary>
    Public Sub RefreshData(Optional refreshReportList As Boolean = False)
        If PhysicalQuantityItem Is Nothing Then Exit Sub
        isOnRecoverExpandState = True
        tlPhysicalQuantity.RefreshDataSource()
        Me.RefreshNodeExpandedState()
        isOnRecoverExpandState = False
        SetEditButtonVisible()
        If refreshReportList Then
            If isSystemList Then
                tlReportList.DataSource = PhysicalQuantityItem.GetListByComponentSystem
            Else
                tlReportList.DataSource = PhysicalQuantityItem.GetListByComponentName
            End If
        End If


    End Sub
    ''' <summary>
    ''' 为实物量报表请求获取焦点
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Focus() As Boolean

        ' Sends focus to the tree list rather than to the user control, and returns the tree
        ' list's result.
        Return Me.tlPhysicalQuantity.Focus
    End Function
    ''' <summary>
    ''' 在实物量报表上选择指定的实物量集中的构件
    ''' </summary>
    ''' <param name="physicalQuantities">要选择的实物量集</param>
    ''' <returns>如果指定的实物量集中至少一个存在于实物量表上，返回true,反之false</returns>
    ''' <remarks></remarks>
    Public Function SelectPhysicalNodes(physicalQuantities As IEnumerable(Of AzData.PhysicalQuantity)) As Boolean
        ' A node found by ID is kept only when its bound record Equals the requested quantity. A
        ' matching ID bound to a different record is therefore skipped.
        Dim nodes As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For Each phs In physicalQuantities
            Dim node = tlPhysicalQuantity.FindNodeByKeyID(phs.ID)
            If node Is Nothing Then Continue For
            If tlPhysicalQuantity.GetDataRecordByNode(node).Equals(phs) Then
                nodes.Add(node)
            End If
        Next
        ' When nothing matches, the method returns before changing focus or selection.
        If nodes.Count = 0 Then Return False
        ' isOnSelectChild is True while the first match takes focus, the old selection is cleared
        ' and every match is selected and redrawn.
        isOnSelectChild = True
        tlPhysicalQuantity.FocusedNode = nodes(0)
        tlPhysicalQuantity.ClearSelection()
        For Each node In nodes
            node.Selected = True
            tlPhysicalQuantity.RefreshNode(node)
        Next
        isOnSelectChild = False
        Return True
    End Function
    Public Sub ShowCustomSumEditor()
        If PhysicalQuantityItem Is Nothing Then Exit Sub
        ' The list is refreshed only when the dialog closes with OK.
        Using frm As New PhysicalCustomSumForm(Me.PhysicalQuantityItem)
            If frm.ShowDialog(Me) = DialogResult.OK Then Me.RefreshData
        End Using
    End Sub

    Private Sub barBtnCopy_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnCopy.ItemClick
        ' While a cell editor holds a value, its text goes to the system clipboard. Otherwise the
        ' selected component rows go to the item's own clipboard with flag True, where cut passes
        ' False.
        If tlPhysicalQuantity.EditingValue IsNot Nothing Then
            Clipboard.SetText(tlPhysicalQuantity.EditingValue.ToString)
        Else
            Dim phyis As New List(Of AzData.PhysicalQuantity)
            For Each node In tlPhysicalQuantity.Selection
                Dim phy = TryCast(tlPhysicalQuantity.GetDataRecordByNode(node), AzData.PhysicalQuantity)
                If phy.IsComponentData Then
                    phyis.Add(phy)
                End If
            Next
            ' Paste is enabled only when at least one component row was copied.
            If phyis.Count > 0 Then
                _physicalQuantityItem.SetClipboardData(phyis.ToArray, True)
                barBtnPaste.Enabled = True
            End If
        End If
    End Sub

    Private Sub barBtnCut_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnCut.ItemClick
        ' Does nothing while a cell is being edited.
        If tlPhysicalQuantity.EditingValue IsNot Nothing Then Exit Sub
        Dim phyis As New List(Of AzData.PhysicalQuantity)
        Dim childPhyis As New List(Of AzData.PhysicalQuantity)
        For Each node In tlPhysicalQuantity.Selection
            Dim phy = TryCast(tlPhysicalQuantity.GetDataRecordByNode(node), AzData.PhysicalQuantity)
            If phy.IsComponentData Then
                If phy.IsChildPhysical Then
                    childPhyis.Add(phy)
                Else
                    phyis.Add(phy)
                End If
            End If
        Next
        ' A child row counts as failed only when its parent is not also selected. For example,
        ' with parent P, its child c1, and child c2 of an unselected Q: three rows are reported,
        ' one of them failed, and only P goes to the clipboard.
        Dim childCount As Integer = 0
        For Each chdPhy In childPhyis
            If phyis.Contains(chdPhy.Parent) Then Continue For
            childCount += 1
        Next
        If childCount > 0 Then
            MessageBox.Show(Me, String.Format("共选择{0}行数据，其中{1}行剪切失败，不允许对子级构件执行剪切操作！",
                                              phyis.Count + childPhyis.Count,
                                              childCount),
                            "提示",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        End If
        If phyis.Count > 0 Then
            _physicalQuantityItem.SetClipboardData(phyis.ToArray, False)
            barBtnPaste.Enabled = True
        End If
    End Sub

    Private Sub barBtnDelete_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnDelete.ItemClick
        ' Collecting the selection into a HashSet drops duplicate nodes before counting.
        Dim selNodes As New HashSet(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        For Each node In tlPhysicalQuantity.Selection
            selNodes.Add(node)
        Next
        If selNodes.Count = 0 Then Exit Sub

        Dim removedNodes As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)

        ''''如果一个节点及其子级都包含于所选节点集中，则删除其子级
        For Each node In selNodes
            If node.ParentNode Is Nothing Then Continue For
            If Not selNodes.Contains(node.ParentNode) Then Continue For
            removedNodes.Add(node)
        Next
        For Each rmv In removedNodes
            selNodes.Remove(rmv)
        Next

        Dim hasChild As Boolean = False
        For Each node In selNodes
            If Not node.HasChildren Then Continue For
            hasChild = True
            Exit For
        Next

        ' A confirmation is asked when any remaining node has children or more than one node is
        ' selected. A single row without children is deleted without asking.
        Dim singleMsg As String = Nothing
        If hasChild Then
            singleMsg = "是否删除选中数据行，及其所辖的子级节点？"
        ElseIf selNodes.Count > 1 Then
            singleMsg = "是否删除选中数据行？"
        End If
        If Not String.IsNullOrEmpty(singleMsg) Then
            If MessageBox.Show(Me, singleMsg, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
        End If

        Dim childCount As Integer = 0

        Dim graphIds As New HashSet(Of Integer)
        For Each node In selNodes
            Dim phsi = TryCast(tlPhysicalQuantity.GetDataRecordByNode(node), AzData.PhysicalQuantity)
            ' Child physical rows are counted and skipped. They are neither removed from the tree
            ' nor from the item.
            If phsi.IsChildPhysical Then
                childCount += 1
                Continue For
            End If
            ' Graphic IDs are collected only from rows not added by the user: the row's own single
            ' quantities if it is component data, plus those of child rows that are component data
            ' and not user-added.
            If Not phsi.IsUserAdd Then
                If phsi.IsComponentData Then
                    For Each sq In phsi.SingleQuantityItem
                        graphIds.Add(sq.GraphicId)
                    Next
                End If
                For Each chd In phsi.GetChildDatas(Nothing)
                    Dim chdPhsi = TryCast(chd, AzData.PhysicalQuantity)
                    If Not chdPhsi.IsComponentData OrElse chdPhsi.IsUserAdd Then Continue For
                    For Each sq In chdPhsi.SingleQuantityItem
                        graphIds.Add(sq.GraphicId)
                    Next
                Next
            End If
            ' The tree node is removed first. The record is then removed from the item with both
            ' flags False.
            node.Remove()
            Me.PhysicalQuantityItem.RemovePhysicalQuantity(phsi, False, False)
        Next
        If childCount > 0 Then
            MessageBox.Show(Me,
                            childCount.ToString & "行数据无法删除，原因是无法删除的行数据附属于另一行数据！",
                            "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Graphic deletion is offered only when IDs were collected, with No as the default button.
        ' A Yes sends the IDs through the project document's NotifyDeleteGraphic.
        If graphIds.Count > 0 AndAlso MessageBox.Show(Me, "是否同步删除对应的图形？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim arg As New GraphicIdsEventArgs(graphIds.ToArray)
            PhysicalQuantityItem.KindProject.SingleProject.ProjectDocument.NotifyDeleteGraphic(arg)
        End If

    End Sub

    Private Sub barBtnInsert_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsert.ItemClick
        ' The command runs only when the tree list has focus and the insert button is visible and
        ' enabled.
        If Not tlPhysicalQuantity.Focused Then Exit Sub
        If barBtnInsert.Visibility = DevExpress.XtraBars.BarItemVisibility.Never OrElse Not barBtnInsert.Enabled Then Exit Sub
        Dim phy = DirectCast(tlPhysicalQuantity.GetFocusedRow, AzData.PhysicalQuantity)
        ' A new row is inserted only relative to a focused row that holds component data.
        If phy Is Nothing OrElse Not phy.IsComponentData Then Exit Sub
        Dim newPhy = _physicalQuantityItem.InsertPhysicalQuantity(phy, True, Nothing)
        If newPhy Is Nothing Then
            MessageBox.Show(Me, "插入实物量数据行失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' After the refresh, the new row is found by its ID and the name column's editor opens, so
        ' the new row can be named at once.
        RefreshData()
        Dim nodeNew = tlPhysicalQuantity.FindNodeByKeyID(newPhy.ID)
        tlPhysicalQuantity.FocusedNode = nodeNew
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

End Class
End Namespace
