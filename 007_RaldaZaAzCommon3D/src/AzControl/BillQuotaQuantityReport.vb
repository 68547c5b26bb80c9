' A user control that shows one bill-and-quota quantity item as a tree of bill rows with quota
' rows beneath them, coloring each row by its kind and state. Setting BillQuotaQuantityItem binds
' the tree to the item's data and passes the project's BillQuotaManager to the bill and quota
' navigation controls. Double-clicking an entry in either navigator writes that entry into the
' records behind the selected or focused tree nodes, then refreshes those nodes or rebinds the
' whole tree. Toolbar and context-menu items share handlers for deleting, renumbering, expanding
' and collapsing, and a public method shows or hides the price columns.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzFormat
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension.DataEx

Namespace AzControl
''' <summary>
''' 工程量清单和定额显示报表
''' </summary>
Public Class BillQuotaQuantityReport
    ''' <summary>
    ''' Kept so the setter can tell when an item from a different project arrives, and only then
    ''' hand a new manager to both navigators.
    ''' </summary>
    Private WithEvents billQuotaManager As BillQuotaManager
    Private _billQuotaQuantityItem As BillQuotaQuantityItem


    ''' <summary>
    ''' 获取或设置当前关联的工程量清单和定额项目
    ''' </summary>
    <ComponentModel.Browsable(False)> Public Property BillQuotaQuantityItem() As BillQuotaQuantityItem
        Get
            Return _billQuotaQuantityItem
        End Get
        Set(value As BillQuotaQuantityItem)
            ' Assigning the same item again does nothing, while assigning Nothing always empties
            ' the tree, even when it was already empty.
            If _billQuotaQuantityItem IsNot Nothing AndAlso value IsNot Nothing AndAlso _billQuotaQuantityItem.Equals(value) Then Return
            _billQuotaQuantityItem = value

            ' The old binding and nodes are dropped first so no rows from the previous item
            ' remain; when value is Nothing the tree stays empty and the current manager and
            ' navigators are left unchanged.
            tlBillAndQuota.DataSource = Nothing
            tlBillAndQuota.Nodes.Clear()
            If _billQuotaQuantityItem Is Nothing Then Return

            tlBillAndQuota.DataSource = _billQuotaQuantityItem.Item
            tlBillAndQuota.ExpandAll()

            ' The manager comes from the item's project document, and the navigators are
            ' reassigned only on the first set or when that manager differs, so switching between
            ' items of one project keeps them as they are.
            If billQuotaManager Is Nothing OrElse Not value.KindProjData.SingleProject.ProjectDocument.BillQuotaManager.Equals(billQuotaManager) Then
                billQuotaManager = value.KindProjData.SingleProject.ProjectDocument.BillQuotaManager
                billNavigateControl.BillQuotaManager = billQuotaManager
                quotaNavigateControl.BillQuotaManager = billQuotaManager
            End If
        End Set
    End Property

    ''' <summary>
    ''' 设置或获取清单定额报表的显示字体
    ''' </summary>
    <System.ComponentModel.Description("设置清单定额报表字体样式")> _
    Public Overrides Property Font As System.Drawing.Font
        Get
            ' The font lives on the tree's row appearance, not on the control itself, so the
            ' getter reports what the rows actually use.
            Return tlBillAndQuota.Appearance.Row.Font
        End Get
        Set(value As System.Drawing.Font)
            tlBillAndQuota.Appearance.Row.Font = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置清单定额报表的背景
    ''' </summary>
    <System.ComponentModel.Description("设置清单定额报表控件背景色")> _
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return tlBillAndQuota.Appearance.Row.BackColor
        End Get
        Set(value As System.Drawing.Color)
            tlBillAndQuota.Appearance.Row.BackColor = value
            ' The empty area below the last row gets the same color so the whole list shows one
            ' background.
            tlBillAndQuota.Appearance.Empty.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置清单定额报表的网格线颜色
    ''' </summary>
    <System.ComponentModel.Description("设置清单定额报表网格线颜色")> _
    Public Property GridLineColor As System.Drawing.Color
        Get
            Return tlBillAndQuota.Appearance.TreeLine.BackColor
        End Get
        Set(value As System.Drawing.Color)
            ' One color drives the tree lines and the horizontal and vertical grid lines; the
            ' getter reads back only the tree line color.
            tlBillAndQuota.Appearance.TreeLine.BackColor = value
            tlBillAndQuota.Appearance.HorzLine.BackColor = value
            tlBillAndQuota.Appearance.VertLine.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 定额项目节点的行颜色
    ''' </summary>
    Private _quotaItemColor As Color = Color.White
    ''' <summary>
    ''' 设置或获取清单项目节点的行背景色
    ''' </summary>
    <System.ComponentModel.Description("设置清单项节点行背景色")> _
    Public Property BillItemColor() As System.Drawing.Color
        Get
            ' Read by NodeCellStyle when a row is painted; the setter only stores the value and
            ' does not repaint.
            Return _billItemColor
        End Get
        Set(value As System.Drawing.Color)
            _billItemColor = value
        End Set
    End Property
    ''' <summary>
    ''' Default background for bill rows whose item code is valid.
    ''' </summary>
    Private _billItemColor As Color = Color.FromArgb(254, 231, 253)
    ''' <summary>
    ''' 设置或获取定额行的背景
    ''' </summary>
    <System.ComponentModel.Description("设置定额项节点行背景色")> _
    Public Property QuotaItemColor() As System.Drawing.Color
        Get
            Return _quotaItemColor
        End Get
        Set(value As System.Drawing.Color)
            _quotaItemColor = value
        End Set
    End Property

    ''' <summary>
    ''' 设置或获取未套用的清单项目节点的行背景色
    ''' </summary>
    <System.ComponentModel.Description("设置未套用的清单项节点行背景色")> _
    Public Property UnMatchBillItemColor() As System.Drawing.Color
        Get
            Return _unMatchBillItemColor
        End Get
        Set(value As System.Drawing.Color)
            _unMatchBillItemColor = value
        End Set
    End Property
    ''' <summary>
    ''' Default background for bill rows whose item code is not valid.
    ''' </summary>
    Private _unMatchBillItemColor As Color = Color.FromArgb(255, 165, 0)

    ''' <summary>
    ''' 获取或设置当前焦点节点
    ''' </summary>
    <ComponentModel.Browsable(False)> Public Property FocusedNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Get
            Return tlBillAndQuota.FocusedNode
        End Get
        Set(value As DevExpress.XtraTreeList.Nodes.TreeListNode)
            tlBillAndQuota.FocusedNode = value
        End Set
    End Property


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        SplitterEx1.AssociatedControl = pnlBottom.Name

        ' Both price columns display their values through QuantityFormat.
        tlcItemPrice.Format.Format = New QuantityFormat()
        tlcSumPrice.Format.Format = New QuantityFormat()
    End Sub

    ''' <summary>
    ''' 刷新列表数据
    ''' </summary>
    Public Sub RefreshData()
        ' Re-reads the bound data and expands every node again, so all quota rows are visible
        ' after the reload.
        tlBillAndQuota.RefreshDataSource()
        tlBillAndQuota.ExpandAll()
    End Sub

    ''' <summary>
    ''' 更改选中的数据行的背景颜色
    ''' </summary>
    Public Function SetFocusedNodeBackColor(newColor As Color) As Boolean
        ' Returns False when nothing is selected so the caller knows no color was applied.
        If tlBillAndQuota.Selection.Count = 0 Then Return False
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In tlBillAndQuota.Selection
            ' The color is stored on the data record, and NodeCellStyle uses it ahead of the
            ' kind-based colors on the next paint.
            Dim bqq = CType(tlBillAndQuota.GetDataRecordByNode(node), BillQuotaQuantityData)
            bqq.TagColor = newColor
        Next
        Return True
    End Function

    ''' <summary>
    ''' 响应清单导航控件的数据项鼠标单击事件
    ''' </summary>
    Private Sub billNavigateControl_ItemClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles billNavigateControl.ItemClick
        ' Only a left double-click acts; single clicks in the navigator are ignored.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 2 Then
            If tlBillAndQuota.FocusedNode Is Nothing Then Return

            Dim successCnt As Integer = 0, errorCnt As Integer = 0
            For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In tlBillAndQuota.Selection
                Dim BillQuotaData As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(node), BillQuotaQuantityData)
                ' Only bill rows can take a bill entry. For example, with three bill rows and two
                ' quota rows selected, successCnt ends at 3 and errorCnt at 2.
                If BillQuotaData.IsBillItem Then
                    BillQuotaData.BillOrQuotaData = billNavigateControl.FocusedItem
                    tlBillAndQuota.RefreshNode(node)
                    tlBillAndQuota.Focus()
                    successCnt += 1
                Else
                    errorCnt += 1
                End If
            Next node

            ' The summary appears only when at least one row failed; errorCnt fills both the
            ' failure count and the count of rows that are not bill items.
            If errorCnt > 0 Then
                Windows.Forms.MessageBox.Show(Me, String.Format("当前选中行挂接清单成功的有{0}项，挂接清单失败的有{1}项;{2}其中，有{3}项不是清单项，故无法挂接清单！", _
                                                            successCnt, errorCnt, vbLf, errorCnt), "提示", _
                                 Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 响应定额导航控件的数据项鼠标单击事件
    ''' </summary>
    Private Sub quotaNavigateControl_ItemClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles quotaNavigateControl.ItemClick
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 2 Then
            If tlBillAndQuota.FocusedNode Is Nothing Then Return

            Dim managerItem As QuotaItemData = quotaNavigateControl.FocusedItem
            Dim newQuota As BillQuotaQuantityData
            ' bqqData is the focused row itself, while tmpData is the bill that owns it: the row
            ' when it is a bill, otherwise its parent.
            Dim bqqData As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(tlBillAndQuota.FocusedNode), BillQuotaQuantityData)
            Dim tmpData As BillQuotaQuantityData = bqqData
            If tmpData.IsBillItem = False Then tmpData = tmpData.Parent

            ' A bill may hold each quota code only once, so a duplicate is refused before any add,
            ' insert or replace.
            If tmpData.GetQuotaQuantity(managerItem.ItemCode) IsNot Nothing Then
                Windows.Forms.MessageBox.Show(Me, String.Format("当前清单工程量数据已存在定额""{0}""！", managerItem.ToString()), "提示", _
                                             Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Return
            End If

            ' Add always appends to the bill, and Insert on a bill row appends as well. Any other
            ' mode on a bill row asks for a quota row, Insert on a quota row places the new quota
            ' relative to it, and the remaining case replaces the focused quota.
            If quotaNavigateControl.CallType = BillQuotaCallType.Add OrElse _
               (quotaNavigateControl.CallType = BillQuotaCallType.Insert AndAlso bqqData.IsBillItem = True) Then
                '新增代码
                newQuota = tmpData.AddQuotaItem(managerItem)
            ElseIf bqqData.IsBillItem = True Then
                Windows.Forms.MessageBox.Show(Me, "选择要进行替换的定额行！", "提示", _
                                             Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Return
            ElseIf quotaNavigateControl.CallType = BillQuotaCallType.Insert Then
                '插入代码
                newQuota = tmpData.InsertQuotaItem(bqqData, managerItem)
            Else
                '替换代码
                bqqData.BillOrQuotaData = managerItem
                ' The price is zeroed, then the owning bill's RefreshQuotaItemPrice is run for the
                ' replaced row.
                bqqData.ItemPrice = 0
                tmpData.RefreshQuotaItemPrice(bqqData)
                newQuota = bqqData

                ' Replacement keeps the same record and node, so refreshing that one node is
                ' enough and the full rebind below is skipped.
                tlBillAndQuota.RefreshNode(tlBillAndQuota.FocusedNode)
                Return
            End If

            ' A new record needs the tree rebound; the new node is then found by the record's ID
            ' and focused.
            tlBillAndQuota.RefreshDataSource()
            tlBillAndQuota.ExpandAll()
            tlBillAndQuota.FocusedNode = tlBillAndQuota.FindNodeByKeyID(newQuota.ID)
            tlBillAndQuota.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 节点单元格的显示样式样式
    ''' </summary>
    Private Sub tlBillAndQuota_NodeCellStyle(sender As Object, e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles tlBillAndQuota.NodeCellStyle
        ' Selected rows keep the tree's own selection look.
        If e.Node.Selected Then Return
        Dim data As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(e.Node), BillQuotaQuantityData)
        If data Is Nothing Then Return

        ' An unset TagColor equals the default Color, so any color set through
        ' SetFocusedNodeBackColor overrides the kind-based colors.
        If data.TagColor = Nothing Then
            If data.IsBillItem Then
                ' A bill row with a valid code gets the bill color; one without a valid code gets
                ' the unmatched color.
                If data.IsItemCodeValid Then
                    e.Appearance.BackColor = _billItemColor
                Else
                    e.Appearance.BackColor = _unMatchBillItemColor
                End If
            Else
                e.Appearance.BackColor = _quotaItemColor
            End If
        Else
            e.Appearance.BackColor = data.TagColor
        End If
    End Sub

    ''' <summary>
    ''' 焦点行更改事件
    ''' </summary>
    Private Sub tlBillAndQuota_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles tlBillAndQuota.FocusedNodeChanged
        ' The node is Nothing when the tree has been emptied, for example after
        ' BillQuotaQuantityItem is set to Nothing.
        If e.Node Is Nothing Then Return
        Dim qqData As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(e.Node), BillQuotaQuantityData)

        ' Tab page 0 is shown for bill rows and page 1 for quota rows.
        If qqData.IsBillItem Then
            tacBillAndQuota.SelectedIndex = 0
        Else
            tacBillAndQuota.SelectedIndex = 1
        End If

        If qqData.IsBillItem Then
            rtxComponentCharacter.Text = qqData.ItemWorkCharacter
        Else
            ' A quota row shows the work character text of its parent bill.
            rtxComponentCharacter.Text = CType(qqData.Parent, BillQuotaQuantityData).ItemWorkCharacter
        End If

        ' Focus goes back to the tree after the tab page and text box have changed.
        tlBillAndQuota.Focus()
    End Sub

    ''' <summary>
    ''' 自定义绘制节点行序号
    ''' </summary>
    Private Sub tlBillAndQuota_CustomDrawNodeIndicator(sender As Object, e As DevExpress.XtraTreeList.CustomDrawNodeIndicatorEventArgs) Handles tlBillAndQuota.CustomDrawNodeIndicator
        ' TryCast leaves nodes without a record to the default indicator.
        Dim data As BillQuotaQuantityData = TryCast(tlBillAndQuota.GetDataRecordByNode(e.Node), BillQuotaQuantityData)

        If data IsNot Nothing AndAlso data.IsBillItem Then
            e.DefaultDraw()

            ' The number is the row's 1-based position among its parent's children, so the third
            ' bill under a parent shows 3. The text starts 13 pixels right of the cell's left
            ' edge, and quota rows keep the default indicator.
            Dim index As Integer = data.Parent.ChildDatas.IndexOf(data) + 1
            e.Graphics.DrawString(index.ToString(), tlBillAndQuota.Font, Brushes.Black, _
                                  New Rectangle(e.Bounds.Location.X + 13, e.Bounds.Location.Y, e.Bounds.Width - 13, e.Bounds.Height))
            ' Marking the event handled stops the default drawing from painting over the number.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' 自定义绘制列头
    ''' </summary>
    Private Sub tlBillAndQuota_CustomDrawColumnHeader(sender As Object, e As DevExpress.XtraTreeList.CustomDrawColumnHeaderEventArgs) Handles tlBillAndQuota.CustomDrawColumnHeader
        ' The indicator column header is captioned as the row-number column.
        If e.ColumnType = DevExpress.XtraTreeList.HitInfoType.Indicator Then
            e.Caption = "序号"
        End If
    End Sub

    ''' <summary>
    ''' 处理树型列表的鼠标单击事件
    ''' </summary>
    Private Sub tlBillAndQuota_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tlBillAndQuota.MouseDown
        Dim HitInfo As DevExpress.XtraTreeList.TreeListHitInfo = tlBillAndQuota.CalcHitInfo(e.Location)

        ' A left click on the item name header toggles editing of that column; a blue header marks
        ' it as locked, and Nothing restores the default header color.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso HitInfo.InColumnPanel _
          AndAlso HitInfo.Column IsNot Nothing AndAlso HitInfo.Column.Equals(tlcItemName) Then
            If tlcItemName.OptionsColumn.AllowEdit Then
                tlcItemName.OptionsColumn.AllowEdit = False
                tlcItemName.AppearanceHeader.ForeColor = Color.Blue
            Else
                tlcItemName.OptionsColumn.AllowEdit = True
                tlcItemName.AppearanceHeader.ForeColor = Nothing
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right AndAlso HitInfo.InRow AndAlso HitInfo.InRowIndicator = False Then
            cmsBillAndQuota.Show(tlBillAndQuota.PointToScreen(e.Location))
        End If
    End Sub

    ''' <summary>
    ''' 按键事件
    ''' </summary>
    Private Sub tlBillAndQuota_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tlBillAndQuota.KeyDown
        ' The Delete key runs the same handler as the delete menu items, but only while the tree
        ' itself has focus.
        If tlBillAndQuota.Focused AndAlso e.KeyCode = Windows.Forms.Keys.Delete Then tsrBillQuotaDelete_Click(tsrBillQuotaDelete, New EventArgs)
    End Sub

    ''' <summary>
    ''' 处理代码列的单击代码
    ''' </summary>
    Private Sub tlBillAndQuota_RowCellClick(sender As Object, e As DevExpress.XtraTreeList.RowCellClickEventArgs) Handles tlBillAndQuota.RowCellClick
        ' Clicking a code cell locates the row's entry in the matching navigator; a bill row with
        ' no linked entry does nothing.
        If e.Column.Equals(tlcItemCode) Then
            Dim item As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(e.Node), BillQuotaQuantityData)
            If item.IsBillItem AndAlso item.BillOrQuotaData IsNot Nothing Then
                billNavigateControl.LocateItemByCode(item.BillOrQuotaData.ItemCode)
            ElseIf item.IsBillItem = False AndAlso item IsNot Nothing Then
                quotaNavigateControl.LocateItemByCode(item.BillOrQuotaData.ItemCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 删除节点代码
    ''' </summary>
    Private Sub tsrBillQuotaDelete_Click(sender As Object, e As EventArgs) Handles tsrBillQuotaDelete.Click, tsrMnuBillQuotaDelete.Click
        ' Confirmation is asked only when more than one row is selected, and No is the default
        ' button.
        Dim node = tlBillAndQuota.Selection.ToArray
        If node.Length > 1 AndAlso Windows.Forms.MessageBox.Show(Me, "是否删除当前选中的多个清单定额数据行！", "提示", _
                                           Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Exclamation, _
                                           Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return

        ' The loop runs over an array copy because DeleteNode changes the selection while the loop
        ' is running.
        For Each row As DevExpress.XtraTreeList.Nodes.TreeListNode In tlBillAndQuota.Selection.ToArray
            Dim item As BillQuotaQuantityData = CType(tlBillAndQuota.GetDataRecordByNode(row), BillQuotaQuantityData)
            ' Bill rows are kept but lose their linked bill entry; quota rows are removed from
            ' their parent bill's data and from the tree.
            If item.IsBillItem = True Then
                item.BillOrQuotaData = Nothing
                tlBillAndQuota.RefreshNode(row)
            Else
                CType(item.Parent, BillQuotaQuantityData).RemoveQuotaItem(item)
                tlBillAndQuota.DeleteNode(row)
            End If
        Next row
    End Sub

    ''' <summary>
    ''' 重新编码
    ''' </summary>
    Private Sub tsrResetBillCode_Click(sender As Object, e As EventArgs) Handles tsrResetBillCode.Click, _
                                                                                 tsrMnuResetBillCode.Click
        ' Renumbers the bills of the current item; Refresh then repaints the tree without
        ' rebinding it.
        Me.BillQuotaQuantityItem.ResetBillItemCode()
        tlBillAndQuota.Refresh()
    End Sub

    ''' <summary>
    ''' 展开所有的节点
    ''' </summary>
    Private Sub tsrExpandAll_Click(sender As Object, e As EventArgs) Handles tsrExpandAll.Click, tsrMnuExpandAll.Click
        tlBillAndQuota.ExpandAll()
    End Sub

    ''' <summary>
    ''' 收缩所有节点
    ''' </summary>
    Private Sub tsrCollapseAll_Click(sender As Object, e As EventArgs) Handles tsrCollapseAll.Click, tsrMnuCollapseAll.Click
        tlBillAndQuota.CollapseAll()
    End Sub

    ''' <summary>
    ''' 设置是否显示列表的价格信息
    ''' </summary>
    Public Sub isDisplayPriceClumn(show As Boolean)
        ' The unit price and total price columns are always shown or hidden together.
        If show Then
            tlcSumPrice.Visible = True
            tlcItemPrice.Visible = True
        Else
            tlcItemPrice.Visible = False
            tlcSumPrice.Visible = False
        End If
    End Sub

End Class
End Namespace
