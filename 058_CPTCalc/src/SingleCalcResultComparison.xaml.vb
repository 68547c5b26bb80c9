' Hosts two parallel calculation panels, one per tab, each pairing a Windows Forms grid with a
' SingleCalcControl expression editor inside a Revit dockable page. Clicking a grid row loads that
' row's stored expression and result from table jsgscsb into the editor, and every edit is
' re-evaluated through FormalCount and shown red when illegal. Update replaces the jsgscsb record
' and rewrites the row's formula and result cells, adding the edited value to a base result looked
' up in arrResult or ZDYArrResult. Reset deletes the record and cuts the edit back out of the
' cells. Edits to the standard-result column are cached in m_colStanderResult and written to the
' same table, and a shared ExternalEvent is raised only while the pane is shown.
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Controls
Imports Autodesk.Revit.UI.Selection
Imports Func.FormalCount
Imports System.Windows.Forms
Imports SqlDbOperating.SqlPublicModule


Partial Public Class SingleCalcResultComparison
    Inherits Page
    Implements IDockablePaneProvider

#Region "公共变量"
    Public Result As Collection
    Public panelFlag As Boolean = False
    Public otherWidth As Integer = 0
    Public dgvWidth As Integer = 0
    Public allColumnWidth As Integer = 0
    ''' <summary>
    ''' Items are read as SingleGJCount by UpdateQDDE and ResetQDDE, where the entry whose id equals
    ''' the row's countItem supplies the base result. It must be assigned before either runs,
    ''' because For Each over Nothing throws.
    ''' </summary>
    Public arrResult As ArrayList

    Public ZDYResult As Collection
    Public ZDYPanelFlag As Boolean = False
    Public ZDYOtherWidth As Integer = 0
    Public ZDYDgvWidth As Integer = 0
    Public ZDYAllColumnWidth As Integer = 0
    ''' <summary>
    ''' Counterpart of arrResult for grdJG1, read as SingleGJZDYCount items by UpdateZDY and
    ''' ResetZDY. The same precondition holds: it must be assigned before either runs.
    ''' </summary>
    Public ZDYArrResult As ArrayList

    ''' <summary>
    ''' Editor for grdJG. Its operator buttons, expression box, update and reset buttons and context
    ''' menu are wired to the QDDE handlers in InitEventHandler.
    ''' </summary>
    Public singleQDDECalcCtrl As New SingleCalcControl
    ''' <summary>
    ''' Editor for grdJG1. Its controls are wired to the ZDY handlers in InitEventHandler.
    ''' </summary>
    Public singleZDYCalcCtrl As New SingleCalcControl

    ''' <summary>
    ''' WithEvents lets the Handles clauses on grdJG_CellMouseClick and grdJG_CellMouseDoubleClick
    ''' bind to this grid. InitComponent places the grid inside singleQDDECalcCtrl.
    ''' </summary>
    Public WithEvents grdJG As New DataGridView
    ''' <summary>
    ''' Second grid, hosted in singleZDYCalcCtrl. WithEvents lets the Handles clauses on the grdJG1
    ''' mouse handlers bind.
    ''' </summary>
    Public WithEvents grdJG1 As New DataGridView

    ''' <summary>
    ''' 存储标准计算结果
    ''' </summary>
    ''' <remarks></remarks>
    Public m_colStanderResult As New Collection
#End Region

    Public Sub New()
        InitializeComponent()
        ' InitComponent runs before InitEventHandler, so its clearing of the editor texts happens
        ' while no TextChanged or CellValueChanged handler is attached. Those resets therefore
        ' trigger no evaluation and no database write.
        InitComponent()
        InitEventHandler()
    End Sub

    ''' <summary>
    ''' Builds both grids with the same ten-column layout: hidden id (0) and jsbh (1), countitem
    ''' (2), the two type-name columns (3, 4), xh (5), countcontent (6), JG (7), StanderExpression
    ''' (8) and StanderResult (9). Every cell index used by the handlers below depends on this add
    ''' order.
    ''' </summary>
    Private Sub InitComponent()
        ' Starts on the second tab (index 1).
        tabControl1.SelectedIndex = 1
        SetDataGridViewProperty(grdJG)
        SetDataGridViewProperty(grdJG1)
        AddPublicDataGridViewColumn(grdJG)
        AddPublicDataGridViewColumn(grdJG1)
        AddPrivateDataGridViewColumnQD(grdJG)
        AddPrivateDataGridViewColumnItem(grdJG1)
        AddPublicDataGridViewStanderResultColumn(grdJG)
        AddPublicDataGridViewStanderResultColumn(grdJG1)
        ' The grids start without rows. Rows are filled by code outside this class.
        grdJG.Rows.Clear()
        grdJG1.Rows.Clear()
        lblComponentNameQD.Content = ""
        lblComonentNameItem.Content = ""
        singleQDDECalcCtrl.RichTxtbds.Text = ""
        singleZDYCalcCtrl.RichTxtbds.Text = ""
        singleQDDECalcCtrl.RichTxtjg.Text = ""
        singleZDYCalcCtrl.RichTxtjg.Text = ""
        ' Each grid docks with Fill into the upper panel of its editor's SplitContainer2. Each
        ' editor then becomes the child of its host element, so every tab shows one grid above one
        ' editor.
        singleQDDECalcCtrl.SplitContainer2.Panel1.Controls.Add(grdJG)
        singleZDYCalcCtrl.SplitContainer2.Panel1.Controls.Add(grdJG1)
        WinHostQD.Child = singleQDDECalcCtrl
        WinHostItem.Child = singleZDYCalcCtrl
    End Sub
    ''' <summary>
    ''' 设置DataGridView属性
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <remarks></remarks>
    Private Sub SetDataGridViewProperty(ByVal dataGridView As DataGridView)
        ' Applied identically to both grids. Users cannot type into cells or add rows and can
        ' select one cell at a time, while header and row styles wrap text and AllCells row sizing
        ' grows rows to fit wrapped formulas.
        dataGridView.BorderStyle = BorderStyle.None
        dataGridView.Height = 200
        dataGridView.BackgroundColor = Drawing.Color.White
        dataGridView.AllowUserToAddRows = False
        dataGridView.AllowUserToOrderColumns = True
        dataGridView.AllowUserToResizeColumns = True
        dataGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Dim dgvHeaderStyle As New DataGridViewCellStyle
        dgvHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvHeaderStyle.WrapMode = DataGridViewTriState.True
        dataGridView.ColumnHeadersDefaultCellStyle = dgvHeaderStyle
        ' Header height neither auto-sizes nor can be dragged, so wrapped header text stays within
        ' the default header height.
        dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dataGridView.Dock = DockStyle.Fill
        ' ReadOnly stops user edits only. Code in this class still writes cell values (Update,
        ' Reset, paste), and those writes raise CellValueChanged.
        dataGridView.ReadOnly = True
        dataGridView.MultiSelect = False
        dataGridView.ScrollBars = ScrollBars.Vertical
        dataGridView.ScrollBars = ScrollBars.Both

        Dim dgvRowStyle As New DataGridViewCellStyle
        dgvRowStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgvRowStyle.WrapMode = DataGridViewTriState.True
        dataGridView.RowsDefaultCellStyle = dgvRowStyle

        ' No row headers, so the first visible column starts at the grid's left edge.
        dataGridView.RowHeadersVisible = False
        dataGridView.SelectionMode = DataGridViewSelectionMode.CellSelect

    End Sub
    
    ''' <summary>
    ''' dgv添加公共列
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <remarks></remarks>
    Private Sub AddPublicDataGridViewColumn(ByVal dataGridView As DataGridView)
        ' One TextBoxCell is the template for all three columns. The grid clones the template for
        ' each new cell, so sharing it does not share cell values.
        Dim id As New DataGridViewTextBoxCell
        Dim uid As New DataGridViewColumn
        ' Column 0 is hidden and typed Integer. The handlers convert its value to Integer and use
        ' it as the jsbh key.
        uid.Name = "id"
        uid.HeaderText = "id"
        uid.Width = 5
        uid.Visible = False
        uid.CellTemplate = id
        uid.ValueType = GetType(Integer)
        uid.ReadOnly = True
        Dim jsbh As New DataGridViewColumn
        ' Column 1 is hidden. Update, Reset and the click handlers convert its value to Integer
        ' and use it as the countItem key.
        jsbh.Name = "jsbh"
        jsbh.HeaderText = "jsbh"
        jsbh.Width = 5
        jsbh.Visible = False
        jsbh.CellTemplate = id
        jsbh.ValueType = GetType(String)
        jsbh.ReadOnly = True

        Dim Countitem As New DataGridViewColumn
        ' Column 2 is the only visible shared column. CellValueChangedHandler uses its text as the
        ' countitem SQL parameter and as the second half of the m_colStanderResult key.
        Countitem.Name = "countitem"
        Countitem.HeaderText = "项目"
        Countitem.Width = 80
        Countitem.Visible = True
        Countitem.CellTemplate = id
        Countitem.ValueType = GetType(String)
        Countitem.ReadOnly = True

        dataGridView.Columns.Add(uid)
        dataGridView.Columns.Add(jsbh)
        dataGridView.Columns.Add(Countitem)

    End Sub
    ''' <summary>
    ''' dgv添加私有列
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <remarks></remarks>
    Private Sub AddPrivateDataGridViewColumnQD(ByVal dataGridView As DataGridView)
        ' Adds columns 3 to 7 for grdJG. Only the header texts differ from
        ' AddPrivateDataGridViewColumnItem, and both must keep the same order because the shared
        ' handlers address cells 6 and 7 by position.
        Dim id As New DataGridViewTextBoxCell
        Dim LXMCZWC As New DataGridViewColumn
        LXMCZWC.Name = "LXMCZWC"
        LXMCZWC.HeaderText = "类型名称（中文）"
        LXMCZWC.Width = 100
        LXMCZWC.Visible = True
        LXMCZWC.CellTemplate = id
        LXMCZWC.ValueType = GetType(String)
        LXMCZWC.ReadOnly = True

        Dim LXMCYWC2 As New DataGridViewColumn
        LXMCYWC2.Name = "LXMCYWC"
        LXMCYWC2.HeaderText = "类型名称（英文）"
        LXMCYWC2.Width = 100
        LXMCYWC2.Visible = True
        LXMCYWC2.CellTemplate = id
        LXMCYWC2.ValueType = GetType(String)
        LXMCYWC2.ReadOnly = True

        Dim xh As New DataGridViewColumn
        xh.Name = "xh"
        xh.HeaderText = "序号"
        xh.Width = 45
        xh.Visible = True
        xh.CellTemplate = id
        xh.ValueType = GetType(String)
        xh.ReadOnly = True

        Dim jsnr As New DataGridViewColumn
        ' Column 6 holds the composed formula text that UpdateQDDE and ResetQDDE rebuild around
        ' the 计算结果 marker.
        jsnr.Name = "countcontent"
        jsnr.HeaderText = "公式"
        jsnr.Width = 470
        jsnr.Visible = True
        jsnr.CellTemplate = id
        ' With Fill, the 470 width is not kept. This column and StanderExpression share the
        ' leftover width by FillWeight, and since both use the default weight they split it
        ' equally.
        jsnr.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        jsnr.ValueType = GetType(String)
        jsnr.ReadOnly = True

        Dim jg As New DataGridViewColumn
        ' Column 7 shows the numeric result. UpdateQDDE writes the base value plus the edited
        ' result here.
        jg.Name = "JG"
        jg.HeaderText = "计算结果"
        jg.Width = 75
        jg.Visible = True
        jg.CellTemplate = id
        jg.ValueType = GetType(String)
        jg.ReadOnly = True

        dataGridView.Columns.Add(LXMCZWC)
        dataGridView.Columns.Add(LXMCYWC2)
        dataGridView.Columns.Add(xh)
        dataGridView.Columns.Add(jsnr)
        dataGridView.Columns.Add(jg)

    End Sub
    ''' <summary>
    ''' dgv添加私有列
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <remarks></remarks>
    Private Sub AddPrivateDataGridViewColumnItem(ByVal dataGridView As DataGridView)
        ' Adds columns 3 to 7 for grdJG1 with the same names, widths and order as
        ' AddPrivateDataGridViewColumnQD. This keeps cells 6 and 7 at the same indexes in both
        ' grids.
        Dim id As New DataGridViewTextBoxCell
        Dim LXMCZWC As New DataGridViewColumn
        LXMCZWC.Name = "LXMCZWC"
        LXMCZWC.HeaderText = "类型中文名称"
        LXMCZWC.Width = 100
        LXMCZWC.Visible = True
        LXMCZWC.CellTemplate = id
        LXMCZWC.ValueType = GetType(String)
        LXMCZWC.ReadOnly = True

        Dim LXMCYWC As New DataGridViewColumn
        LXMCYWC.Name = "LXMCYWC"
        LXMCYWC.HeaderText = "类型英文名称"
        LXMCYWC.Width = 100
        LXMCYWC.Visible = True
        LXMCYWC.CellTemplate = id
        LXMCYWC.ValueType = GetType(String)
        LXMCYWC.ReadOnly = True

        Dim xh As New DataGridViewColumn
        xh.Name = "xh"
        xh.HeaderText = "序号"
        xh.Width = 45
        xh.Visible = True
        xh.CellTemplate = id
        xh.ValueType = GetType(String)
        xh.ReadOnly = True

        Dim jsnr As New DataGridViewColumn
        jsnr.Name = "countcontent"
        jsnr.HeaderText = "公式"
        jsnr.Width = 470
        jsnr.Visible = True
        jsnr.CellTemplate = id
        ' Fill column, like its counterpart in the QD layout. It shares the spare width equally
        ' with StanderExpression.
        jsnr.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        jsnr.ValueType = GetType(String)
        jsnr.ReadOnly = True

        Dim jg As New DataGridViewColumn
        jg.Name = "JG"
        jg.HeaderText = "计算结果"
        jg.Width = 75
        jg.Visible = True
        jg.CellTemplate = id
        jg.ValueType = GetType(String)
        jg.ReadOnly = True

        dataGridView.Columns.Add(LXMCZWC)
        dataGridView.Columns.Add(LXMCYWC)
        dataGridView.Columns.Add(xh)
        dataGridView.Columns.Add(jsnr)
        dataGridView.Columns.Add(jg)

    End Sub

    ''' <summary>
    ''' 添加公共列
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <remarks></remarks>
    Private Sub AddPublicDataGridViewStanderResultColumn(ByVal dataGridView As DataGridView)
        ' Adds columns 8 and 9 to both grids. CellValueChangedHandler watches column 9 and saves
        ' it together with the formula from column 8.
        Dim id As New DataGridViewTextBoxCell
        Dim StanderExpression As New DataGridViewColumn
        StanderExpression.Name = "StanderExpression"
        StanderExpression.HeaderText = "标准计算公式"
        StanderExpression.Width = 470
        StanderExpression.Visible = True
        StanderExpression.CellTemplate = id
        StanderExpression.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        StanderExpression.ValueType = GetType(String)
        StanderExpression.ReadOnly = True

        Dim StanderResult As New DataGridViewColumn
        StanderResult.Name = "StanderResult"
        StanderResult.HeaderText = "标准计算结果"
        StanderResult.Width = 75
        StanderResult.Visible = True
        StanderResult.CellTemplate = id
        StanderResult.ValueType = GetType(String)
        StanderResult.ReadOnly = True

        dataGridView.Columns.Add(StanderExpression)
        dataGridView.Columns.Add(StanderResult)

    End Sub

    ''' <summary>
    ''' Every operator button of an editor goes to one shared click handler that inserts that
    ''' button's own Text. Adding a button therefore needs only its Text and one AddHandler line
    ''' here.
    ''' </summary>
    Private Sub InitEventHandler()
        AddHandler singleQDDECalcCtrl.BtnSin.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnCos.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnTan.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnCot.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnSqrt.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnAdd.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnReduction.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnMultiply.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnDivide.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnLeftZ.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnRightZ.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnBracketsLeft.Click, AddressOf BtnQDDE_Click
        AddHandler singleQDDECalcCtrl.BtnBracketsRight.Click, AddressOf BtnQDDE_Click
        ' Any change to the expression box, whether typed or inserted by a button, re-evaluates
        ' the expression.
        AddHandler singleQDDECalcCtrl.RichTxtbds.TextChanged, AddressOf RichQDDETxtbds_TextChanged
        AddHandler singleQDDECalcCtrl.Btnupdate.Click, AddressOf UpdateQDDE
        AddHandler singleQDDECalcCtrl.btnReset.Click, AddressOf ResetQDDE
        ' Item 0 is wired to copy and item 1 to paste, both acting on grdJG's current cell.
        AddHandler singleQDDECalcCtrl.ContextMenuStrip1.Items(0).Click, AddressOf QDDEContextMenuStripClick
        AddHandler singleQDDECalcCtrl.ContextMenuStrip1.Items(1).Click, AddressOf QDDEContextMenuStripClickPaste
        ''添加dgv事件
        AddHandler grdJG.CellValueChanged, AddressOf CellValueChangedHandler
        ' The second editor gets the same wiring, but every handler works on singleZDYCalcCtrl and
        ' grdJG1.
        AddHandler singleZDYCalcCtrl.BtnSin.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnCos.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnTan.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnCot.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnSqrt.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnAdd.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnReduction.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnMultiply.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnDivide.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnLeftZ.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnRightZ.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnBracketsLeft.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.BtnBracketsRight.Click, AddressOf BtnZDY_Click
        AddHandler singleZDYCalcCtrl.RichTxtbds.TextChanged, AddressOf RichZDYTxtbds_TextChanged
        AddHandler singleZDYCalcCtrl.Btnupdate.Click, AddressOf UpdateZDY
        AddHandler singleZDYCalcCtrl.btnReset.Click, AddressOf ResetZDY
        AddHandler singleZDYCalcCtrl.ContextMenuStrip1.Items(0).Click, AddressOf ZDYContextMenuStripClick
        AddHandler singleZDYCalcCtrl.ContextMenuStrip1.Items(1).Click, AddressOf ZDYContextMenuStripClickPaste
        ' Both grids share CellValueChangedHandler, which tells them apart by sender.
        AddHandler grdJG1.CellValueChanged, AddressOf CellValueChangedHandler

        '创建事件
        m_Handler = New UpdateCalcResultComparison(Me)
        ' m_Handler and m_Event are Shared. Constructing another page replaces the handler and
        ' event that UpdateCalcResultData raises with ones bound to the newest page.
        m_Event = ExternalEvent.Create(m_Handler)

    End Sub
#Region "右键菜单"
    ''' <summary>
    ''' 菜单点击事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub QDDEContextMenuStripClick()
        ' Value is an Object and is converted when assigned to the String. An empty cell leaves
        ' strCopy Nothing, which the following check skips, so empty cells never overwrite the
        ' clipboard.
        Dim strCopy As String = ""
        If grdJG.CurrentCell Is Nothing = False Then
            strCopy = grdJG.CurrentCell.Value
        End If
        If strCopy IsNot Nothing AndAlso strCopy.Length > 0 Then
            My.Computer.Clipboard.SetText(strCopy)
        End If
    End Sub
    ''' <summary>
    ''' 菜单点击事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub QDDEContextMenuStripClickPaste()
        If grdJG.CurrentCell Is Nothing = False Then
            If My.Computer.Clipboard.ContainsText() Then
                ' Setting Value from code bypasses ReadOnly and raises CellValueChanged. Pasting
                ' into column 9 is therefore saved to the database by CellValueChangedHandler.
                grdJG.CurrentCell.Value = My.Computer.Clipboard.GetText()
            End If
        End If
    End Sub
    ''' <summary>
    ''' 菜单点击事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ZDYContextMenuStripClick()
        ' Same copy logic as QDDEContextMenuStripClick, applied to grdJG1.
        Dim strCopy As String = ""
        If grdJG1.CurrentCell Is Nothing = False Then
            strCopy = grdJG1.CurrentCell.Value
        End If
        If strCopy IsNot Nothing AndAlso strCopy.Length > 0 Then
            My.Computer.Clipboard.SetText(strCopy)
        End If
    End Sub
    ''' <summary>
    ''' 菜单点击事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ZDYContextMenuStripClickPaste()
        If grdJG1.CurrentCell Is Nothing = False Then
            If My.Computer.Clipboard.ContainsText() Then
                ' As with grdJG, this write raises CellValueChanged. A paste into column 9 is
                ' persisted.
                grdJG1.CurrentCell.Value = My.Computer.Clipboard.GetText()
            End If
        End If

    End Sub
#End Region

#Region "datagridview事件相应函数"

    ''' <summary>
    ''' 单元格内容变化事件处理函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CellValueChangedHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Acts only when the current cell of the sending grid is in column 9. Reads column 0 as
        ' jsbh, column 2 as countitem and column 8 as the formula, then records the new value in
        ' the cache and the database.
        Dim jsbh As String = ""
        Dim countitem As String = ""
        Dim countContent As String = ""
        Dim result As String = ""
        Dim bSuccess As Boolean = False
        ' Column 9 is StanderResult, given the column order built in InitComponent. The grid that
        ' raised the event supplies the row when its current cell sits in column 9.
        If sender Is grdJG AndAlso grdJG.CurrentCell Is Nothing = False AndAlso grdJG.CurrentCell.ColumnIndex = 9 Then
            Dim row As DataGridViewRow = grdJG.Rows(grdJG.CurrentCell.RowIndex)
            jsbh = row.Cells(0).Value
            countitem = row.Cells(2).Value
            countContent = row.Cells(8).Value
            result = grdJG.CurrentCell.Value
            bSuccess = True
        ElseIf sender Is grdJG1 AndAlso grdJG1.CurrentCell Is Nothing = False AndAlso grdJG1.CurrentCell.ColumnIndex = 9 Then
            Dim row As DataGridViewRow = grdJG1.Rows(grdJG1.CurrentCell.RowIndex)
            jsbh = row.Cells(0).Value
            countitem = row.Cells(2).Value
            countContent = row.Cells(8).Value
            result = grdJG1.CurrentCell.Value
            bSuccess = True
        End If
        ' CalcResultData carries the four values that are cached under the composite key.
        If bSuccess = True Then
            Dim temp As New CalcResultData
            temp.fid = jsbh
            temp.countItem = countitem
            temp.formula = countContent
            temp.result = result
            Dim strState As String = String.Empty
            ' The key is jsbh and countitem joined as text, so jsbh "12" with countitem "L" gives
            ' "12L". A cached key with a different result is replaced and marked 已修改. An equal
            ' result leaves strState empty, and an unseen key is added and marked 已添加.
            If m_colStanderResult.Contains(jsbh + countitem) Then
                If CType(m_colStanderResult(jsbh + countitem), CalcResultData).result <> result Then
                    strState = "已修改"
                    ' Collection has no in-place replace, so the old entry is removed before the
                    ' new one is added under the same key.
                    m_colStanderResult.Remove(jsbh + countitem)
                    m_colStanderResult.Add(temp, jsbh + countitem)
                End If
            Else
                strState = "已添加"
                m_colStanderResult.Add(temp, jsbh + countitem)
            End If
            Dim sql As String = ""
            ' Clearing first keeps parameters from an earlier statement out of this one.
            g_db.SqlParameters.Clear()
            ' In each branch, parameters are added in the order their @ placeholders appear in the
            ' statement.
            Select Case strState
                Case "已修改"
                    sql = "update jsgscsb set jg=@jg where jsbh=@jsbh AND countitem=@countitem;"
                    g_db.SqlParameters.Add(result, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
                Case "已添加"
                    sql = "insert into jsgscsb values (@jsbh,@countitem,@countcontent,@jg);"
                    g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(countContent, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(result, Nothing, Nothing, Nothing)
            End Select
            ' An empty sql means the value equalled the cached one, so nothing is written.
            If sql.Length > 0 Then
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            End If

        End If
    End Sub
#End Region

#Region "QDDE"

    ''' <summary>
    ''' 截取数据库公式内容
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub CutStr(ByRef str As String)
        ' Removes the first 【…】 block and recurses until no 【 comes before a 】. For example,
        ' "a【x】b【y】c" becomes "ab【y】c" and then "abc". When the first 】 precedes the first 【, as
        ' in "】a【", the string is left unchanged.
        If str.Contains("【") And str.Contains("】") Then
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                str = str.Substring(0, str.IndexOf("【"c)) & str.Substring(str.IndexOf("】"c) + 1)
                CutStr(str)
            End If
        End If
    End Sub
    ''' <summary>
    ''' QDDE-表达式文本框按钮事件处理函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnQDDE_Click(sender As Object, e As EventArgs)
        ' Inserts the clicked button's Text at the caret. With text "ab", the caret at 1 and a
        ' button reading "+", the box becomes "a+b" and the caret moves to 2. A selected range is
        ' kept, not replaced, and only buttons are wired to this handler, so the cast holds.
        Dim btn As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        Dim str As String = btn.Text
        Dim backspace As Integer = 0
        Dim current_pos As Integer = singleQDDECalcCtrl.RichTxtbds.SelectionStart
        Dim selection_len As Integer = singleQDDECalcCtrl.RichTxtbds.SelectionLength
        ' Text before the caret. The text after the caret is empty when the caret sits at the end.
        Dim former_str As String = singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, current_pos)
        Dim latter_str As String = ""
        If singleQDDECalcCtrl.RichTxtbds.Text.Length = current_pos Then
            latter_str = ""
        Else
            latter_str = singleQDDECalcCtrl.RichTxtbds.Text.Substring(current_pos, singleQDDECalcCtrl.RichTxtbds.Text.Length - current_pos)
        End If
        Dim strTemp As String = former_str & str & latter_str
        ' Assigning Text fires RichQDDETxtbds_TextChanged, so the inserted text is evaluated
        ' straight away.
        singleQDDECalcCtrl.RichTxtbds.Text = strTemp
        If backspace <> 0 Then
            singleQDDECalcCtrl.RichTxtbds.SelectionStart = current_pos + str.Length - 1
        Else
            ' Assigning Text resets the caret, so it is placed again just after the inserted text.
            singleQDDECalcCtrl.RichTxtbds.SelectionStart = current_pos + str.Length
        End If
        singleQDDECalcCtrl.RichTxtbds.Focus() '获取焦点

    End Sub
    ''' <summary>
    ''' QDDE-表达式文本框内容变化事件处理函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RichQDDETxtbds_TextChanged(sender As Object, e As EventArgs)
        ' Normalises the expression before evaluation, and the order of steps matters. "Sqrt(4)
        ' 【side】" loses the bracketed note, then the space, becomes "parDbSqrt(4)" and finally
        ' "pardbsqrt(4)". Cot is rewritten to 1/Tan before Tan is renamed, so "Cot(x)" ends as
        ' "1/pardbtan(x)".
        Dim tempStr As String = singleQDDECalcCtrl.RichTxtbds.Text
        CutStr(tempStr)
        ' Replace is case-sensitive. Only these exact capitalisations are rewritten, and ToLower
        ' runs last so the renamed functions are lower-case for CountStr.
        tempStr = tempStr.Replace(" ", "")
        tempStr = tempStr.Replace("Abs", "Math.Abs")
        tempStr = tempStr.Replace("Sqrt", "parDbSqrt")
        tempStr = tempStr.Replace("Sin", "parDbSin")
        '===================20200529添加 cot=========================
        tempStr = tempStr.Replace("Cot", "1/Tan")
        '===================20200529修改，余切和正切计算中增加弧度制=========================
        tempStr = tempStr.Replace("Tan", "parDbTan")
        tempStr = tempStr.ToLower
        '存放计算结果
        Dim zdnDouble As Double
        Dim cptescription As String = ""
        Dim formalCount As Func.FormalCount = New Func.FormalCount
        ' CountStr returns whether the string is legal and uses zdnDouble and cptescription for
        ' its outputs. A fresh FormalCount is created for every change.
        Dim bLegal As Boolean = formalCount.CountStr(tempStr, zdnDouble, cptescription)
        ' The red background marks an illegal expression, and UpdateQDDE refuses to save while it
        ' is red.
        If bLegal = False Then
            singleQDDECalcCtrl.RichTxtbds.BackColor = Drawing.Color.Red
        Else
            singleQDDECalcCtrl.RichTxtbds.BackColor = singleQDDECalcCtrl.RichTxtjg.BackColor
        End If
        ' The result box is refreshed even when the expression is illegal, using the value held in
        ' zdnDouble after the call.
        Dim sTmp As String = GraphicsMathLib.ComponentMath.CTDbl(zdnDouble)
        singleQDDECalcCtrl.RichTxtjg.Text = sTmp

    End Sub


#End Region

#Region "自定义"

    ''' <summary>
    ''' ZDY-表达式文本框按钮事件处理函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnZDY_Click(sender As Object, e As EventArgs)
        ' Same insertion logic as BtnQDDE_Click, applied to the ZDY editor. Setting Text fires
        ' RichZDYTxtbds_TextChanged.
        Dim btn As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        Dim str As String = btn.Text
        Dim backspace As Integer = 0
        Dim current_pos As Integer = singleZDYCalcCtrl.RichTxtbds.SelectionStart
        Dim selection_len As Integer = singleZDYCalcCtrl.RichTxtbds.SelectionLength
        Dim former_str As String = singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, current_pos)
        Dim latter_str As String = ""
        If singleZDYCalcCtrl.RichTxtbds.Text.Length = current_pos Then
            latter_str = ""
        Else
            latter_str = singleZDYCalcCtrl.RichTxtbds.Text.Substring(current_pos, singleZDYCalcCtrl.RichTxtbds.Text.Length - current_pos)
        End If
        Dim strTemp As String = former_str & str & latter_str
        singleZDYCalcCtrl.RichTxtbds.Text = strTemp
        If backspace <> 0 Then
            singleZDYCalcCtrl.RichTxtbds.SelectionStart = current_pos + str.Length - 1
        Else
            ' The caret is placed again just after the inserted text, because assigning Text
            ' resets it.
            singleZDYCalcCtrl.RichTxtbds.SelectionStart = current_pos + str.Length
        End If
        singleZDYCalcCtrl.RichTxtbds.Focus() '获取焦点

    End Sub
    ''' <summary>
    ''' ZDY-表达式文本框内容变化事件处理函数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RichZDYTxtbds_TextChanged(sender As Object, e As EventArgs)
        ' Same normalisation and evaluation as RichQDDETxtbds_TextChanged, so "Cot(x)" again
        ' becomes "1/pardbtan(x)" before CountStr sees it.
        Dim tempStr As String = singleZDYCalcCtrl.RichTxtbds.Text
        CutStr(tempStr)
        tempStr = tempStr.Replace(" ", "")
        tempStr = tempStr.Replace("Abs", "Math.Abs")
        tempStr = tempStr.Replace("Sqrt", "parDbSqrt")
        tempStr = tempStr.Replace("Sin", "parDbSin")
        '===================20200529添加 cot=========================
        tempStr = tempStr.Replace("Cot", "1/Tan")
        '===================20200529修改，余切和正切计算中增加弧度制=========================
        tempStr = tempStr.Replace("Tan", "parDbTan")
        tempStr = tempStr.ToLower
        '存放计算结果
        Dim zdnDouble As Double
        Dim cptescription As String = ""
        Dim formalCount As Func.FormalCount = New Func.FormalCount()
        Dim bLegal As Boolean = formalCount.CountStr(tempStr, zdnDouble, cptescription)
        ' Red marks an illegal expression here too. UpdateZDY refuses to save while it is red.
        If bLegal = False Then
            singleZDYCalcCtrl.RichTxtbds.BackColor = Drawing.Color.Red
        Else
            singleZDYCalcCtrl.RichTxtbds.BackColor = singleZDYCalcCtrl.RichTxtjg.BackColor
        End If
        Dim sTmp As String = GraphicsMathLib.ComponentMath.CTDbl(zdnDouble)
        singleZDYCalcCtrl.RichTxtjg.Text = sTmp

    End Sub

#End Region

#Region "更新Taglist中所改变行数据，并更改数据库中的数据"
    ''' <summary>
    ''' QDDE更新taglist row数据，修改结果表的最后一项的值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateQDDE()
        ' Saves the editor's expression for the current row, then folds it into that row's formula
        ' and result cells. It returns early while the expression box is red or the result text is
        ' not numeric, so only an evaluable expression is stored.
        If grdJG.CurrentRow Is Nothing = False Then
            If singleQDDECalcCtrl.RichTxtbds.BackColor = Drawing.Color.Red Then
                Exit Sub
            End If
            If Not IsNumeric(singleQDDECalcCtrl.RichTxtjg.Text) Then
                Exit Sub
            End If

            ' Key values come from hidden columns 0 and 1 and are converted to Integer. A
            ' non-numeric value there makes CType throw.
            Dim jsbh As Integer = CType(grdJG.CurrentRow.Cells(0).Value, Integer)
            Dim countItem As Integer = CType(grdJG.CurrentRow.Cells(1).Value, Integer)

            '更新数据库的值
            Dim sqlUpdate As String = ""
            ' Delete then insert replaces the stored record. Whether a record existed or not, one
            ' record for jsbh and countItem afterwards holds the editor's expression and result.
            sqlUpdate = "delete from jsgscsb where jsbh=@jsbh and countItem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            sqlUpdate = "insert into jsgscsb values (@jsbh,@countitem,@countcontent,@jg);"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(singleQDDECalcCtrl.RichTxtbds.Text, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(singleQDDECalcCtrl.RichTxtjg.Text, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            '获取换算系数
            Dim fcoefficientvalue As Double = 0
            ' The base value is the arrResult entry whose id equals countItem. With no match it
            ' stays 0.
            For Each item As SingleGJCount In arrResult
                If CType(item.id, Double) = countItem Then
                    fcoefficientvalue = CType(item.result, Double)
                    Exit For

                End If
            Next
            ' An empty cell 6 takes the form "(expr)+计算结果". A cell containing the 计算结果 marker has
            ' its tail rebuilt, and a cell without it gets the expression appended. In these cases
            ' cell 7 becomes the base plus the editor result, so base 2.5 and result 1.5 give "4".
            If grdJG.CurrentRow.Cells(6).Value Is Nothing = False AndAlso CType(grdJG.CurrentRow.Cells(6).Value, String).Length > 0 Then
                If CType(grdJG.CurrentRow.Cells(6).Value, String).Contains("计算结果") Then
                    If singleQDDECalcCtrl.RichTxtjg.Text.Length > 0 Then
                        If CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") <> 1 Then
                            If singleQDDECalcCtrl.RichTxtbds.Text Is Nothing = False AndAlso singleQDDECalcCtrl.RichTxtbds.Text.Length > 0 Then
                                If singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, 1) = "-" Then
                                    ' Taking the substring up to two characters before the marker
                                    ' drops the marker and the two characters just ahead of it, so
                                    ' a marker at index 6 keeps the first 4 characters. A leading
                                    ' "-" in the expression serves as the joiner; otherwise "+" is
                                    ' inserted.
                                    grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2) & singleQDDECalcCtrl.RichTxtbds.Text
                                    grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                                Else
                                    grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2) & "+" & singleQDDECalcCtrl.RichTxtbds.Text
                                    grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                                End If
                            End If
                        Else
                            ' When the marker sits at index 1, the whole cell is replaced by the
                            ' bracketed expression followed by "+计算结果".
                            grdJG.CurrentRow.Cells(6).Value = "(" & singleQDDECalcCtrl.RichTxtbds.Text & ")+计算结果"
                            grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                        End If

                    Else
                        grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2)
                        grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue, String)
                    End If
                ElseIf singleQDDECalcCtrl.RichTxtbds.Text Is Nothing = False AndAlso singleQDDECalcCtrl.RichTxtbds.Text.Length > 0 Then
                    If singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, 1) = "-" Then
                        ' Without the marker, the new expression is appended with its own leading minus.
                        grdJG.CurrentRow.Cells(6).Value = grdJG.CurrentRow.Cells(6).Value + singleQDDECalcCtrl.RichTxtbds.Text
                        grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                    Else
                        grdJG.CurrentRow.Cells(6).Value = grdJG.CurrentRow.Cells(6).Value + "+" + singleQDDECalcCtrl.RichTxtbds.Text
                        grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                    End If
                End If

            Else
                ' An empty formula cell starts the composed form with the marker after the
                ' bracketed expression.
                grdJG.CurrentRow.Cells(6).Value = "(" & singleQDDECalcCtrl.RichTxtbds.Text & ")+计算结果"
                grdJG.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
            End If

            ' The message appears only after both SQL statements and the cell writes have run.
            MessageBox.Show("数据更新成功。", "提示", MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the stored record for the current row, takes the edit back out of cells 6 and 7,
    ''' then clears the editor.
    ''' </summary>
    Private Sub ResetQDDE()

        If grdJG.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG.CurrentRow.Cells(0).Value, Integer)
            Dim countItem As Integer = CType(grdJG.CurrentRow.Cells(1).Value, Integer)
            Dim sqlUpdate As String = ""
            Dim dataset As DataSet = Nothing

            '获取换算系数
            Dim fcoefficientvalue As Double = 0
            ' Reads jg from the record with countitem 4 for this jsbh into fcoefficientvalue,
            ' taking the first row if several match.
            sqlUpdate = "select jg from jsgscsb where jsgscsb.jsbh=@jsbh AND countitem=4;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlUpdate, dataset, "")
            ' With no matching record, fcoefficientvalue stays 0.
            If dataset Is Nothing = False AndAlso dataset.Tables(0).Rows.Count > 0 Then
                fcoefficientvalue = dataset.Tables(0).Rows(0).Item(0)
            End If
            ' Unlike UpdateQDDE, nothing is inserted afterwards, so the row has no stored
            ' expression until the next Update.
            sqlUpdate = "delete from jsgscsb where jsbh=@jsbh and countItem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            Dim tempContent As Double = 0
            ' tempContent is the base value from arrResult matched by id, or 0 if nothing matches.
            ' It becomes cell 7 when the marker is cut off.
            For Each item As SingleGJCount In arrResult
                If CType(item.id, Double) = countItem Then
                    tempContent = CType(item.result, Double)
                    Exit For
                End If
            Next

            If grdJG.CurrentRow.Cells(6).Value Is Nothing = False AndAlso CType(grdJG.CurrentRow.Cells(6).Value, String).Length > 0 Then
                If CType(grdJG.CurrentRow.Cells(6).Value, String).Contains("计算结果") Then
                    ' A marker at index 1 empties cell 6 and sets cell 7 to "0". Otherwise the
                    ' marker and the two characters before it are cut and cell 7 gets tempContent,
                    ' while a cell without the marker is left as it is.
                    If CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") = 1 Then
                        grdJG.CurrentRow.Cells(6).Value = ""
                        grdJG.CurrentRow.Cells(7).Value = "0"
                    Else
                        grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2)
                        grdJG.CurrentRow.Cells(7).Value = tempContent
                    End If
                End If
            End If

            ' Clearing the expression runs the TextChanged evaluation on empty text first. Setting
            ' the result box afterwards makes it read "0" whatever that evaluation wrote.
            singleQDDECalcCtrl.RichTxtbds.Text = ""
            singleQDDECalcCtrl.RichTxtjg.Text = "0"
            MessageBox.Show("数据重置成功。", "提示", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' ZDY更新taglist row数据，修改结果表的最后一项的值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateZDY()
        ' Same flow as UpdateQDDE, working on grdJG1 and the ZDY editor. The same red-box and
        ' numeric guards apply.
        If grdJG1.CurrentRow Is Nothing = False Then
            If singleZDYCalcCtrl.RichTxtbds.BackColor = Drawing.Color.Red Then
                Exit Sub
            End If
            If Not IsNumeric(singleZDYCalcCtrl.RichTxtjg.Text) Then
                Exit Sub
            End If

            Dim jsbh As Integer = CType(grdJG1.CurrentRow.Cells(0).Value, Integer)
            Dim countItem As Integer = CType(grdJG1.CurrentRow.Cells(1).Value, Integer)
            '更新数据库的值
            Dim sqlUpdate As String = ""
            ' Delete then insert leaves one record for this jsbh and countItem holding the ZDY
            ' editor's expression and result.
            sqlUpdate = "delete from jsgscsb where jsbh=@jsbh and countItem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            sqlUpdate = "insert into jsgscsb values (@jsbh,@countitem,@countcontent,@jg);" '更新表格
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(singleZDYCalcCtrl.RichTxtbds.Text, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(singleZDYCalcCtrl.RichTxtjg.Text, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            '获取换算系数
            Dim fcoefficientvalue As Double = 0
            ' Base value from ZDYArrResult whose id equals countItem, 0 when none matches.
            For Each item As SingleGJZDYCount In ZDYArrResult
                If CType(item.id, Double) = countItem Then
                    fcoefficientvalue = CType(item.result, Double)
                    Exit For

                End If
            Next


            ' Cell 6 and 7 handling mirrors UpdateQDDE. An empty cell gets "(expr)+计算结果", a marked
            ' cell has its tail rebuilt, and an unmarked cell gets the expression appended with
            ' "+" unless the expression starts with "-".
            If grdJG1.CurrentRow.Cells(6).Value Is Nothing = False AndAlso CType(grdJG1.CurrentRow.Cells(6).Value, String).Length > 0 Then
                If CType(grdJG1.CurrentRow.Cells(6).Value, String).Contains("计算结果") Then
                    If singleZDYCalcCtrl.RichTxtjg.Text.Length > 0 Then
                        If CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") <> 1 Then
                            If singleZDYCalcCtrl.RichTxtbds.Text Is Nothing = False AndAlso singleZDYCalcCtrl.RichTxtbds.Text.Length > 0 Then
                                If singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "-" Then
                                    ' The substring up to two characters before the marker drops
                                    ' it and its two preceding characters before the new
                                    ' expression is attached.
                                    grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2) & singleZDYCalcCtrl.RichTxtbds.Text
                                    grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                                Else
                                    grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2) & "+" & singleZDYCalcCtrl.RichTxtbds.Text
                                    grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                                End If
                            End If
                        Else
                            grdJG1.CurrentRow.Cells(6).Value = "(" & singleZDYCalcCtrl.RichTxtbds.Text & ")+计算结果"
                            grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                        End If

                    Else
                        grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2)
                        grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue, String)
                    End If
                ElseIf singleZDYCalcCtrl.RichTxtbds.Text Is Nothing = False AndAlso singleZDYCalcCtrl.RichTxtbds.Text.Length > 0 Then
                    If singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "-" Then
                        grdJG1.CurrentRow.Cells(6).Value = grdJG1.CurrentRow.Cells(6).Value + singleZDYCalcCtrl.RichTxtbds.Text
                        grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                    Else
                        grdJG1.CurrentRow.Cells(6).Value = grdJG1.CurrentRow.Cells(6).Value + "+" + singleZDYCalcCtrl.RichTxtbds.Text
                        grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                    End If
                End If

            Else
                grdJG1.CurrentRow.Cells(6).Value = "(" & singleZDYCalcCtrl.RichTxtbds.Text & ")+计算结果"
                grdJG1.CurrentRow.Cells(7).Value = CType(fcoefficientvalue + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
            End If


            ' Shown once both statements and the cell writes have completed.
            MessageBox.Show("数据更新成功。", "提示", MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as ResetQDDE for grdJG1. The record is deleted, the marker is cut from cell 6 and
    ''' cell 7 falls back to the ZDYArrResult base.
    ''' </summary>
    Private Sub ResetZDY()
        If grdJG1.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG1.CurrentRow.Cells(0).Value, Integer)
            Dim countItem As Integer = CType(grdJG1.CurrentRow.Cells(1).Value, Integer)
            Dim sqlUpdate As String = ""

            Dim dataset As DataSet = Nothing
            '获取换算系数
            Dim fcoefficientvalue As Double = 0
            ' Reads jg of the countitem 4 record for this jsbh into fcoefficientvalue, or leaves
            ' it 0 when there is no row.
            sqlUpdate = "select jg from jsgscsb where jsgscsb.jsbh=@jsbh AND countitem=4;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sqlUpdate, dataset, "")
            If dataset Is Nothing = False AndAlso dataset.Tables(0).Rows.Count > 0 Then
                fcoefficientvalue = dataset.Tables(0).Rows(0).Item(0)
            End If
            sqlUpdate = "delete from jsgscsb where jsbh=@jsbh and countItem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countItem, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlUpdate, True, "", CommandType.Text)
            Dim tempContent As Double = 0
            ' tempContent is the base value from ZDYArrResult matched by id, or 0 when none
            ' matches.
            For Each item As SingleGJZDYCount In ZDYArrResult
                If CType(item.id, Double) = countItem Then
                    tempContent = CType(item.result, Double)
                    Exit For
                End If
            Next
            If grdJG1.CurrentRow.Cells(6).Value Is Nothing = False AndAlso CType(grdJG1.CurrentRow.Cells(6).Value, String).Length > 0 Then
                If CType(grdJG1.CurrentRow.Cells(6).Value, String).Contains("计算结果") Then
                    ' A marker at index 1 empties the formula and zeroes the result. Otherwise the
                    ' marker and its two preceding characters are cut and cell 7 takes
                    ' tempContent.
                    If CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") = 1 Then
                        grdJG1.CurrentRow.Cells(6).Value = ""
                        grdJG1.CurrentRow.Cells(7).Value = "0"
                    Else
                        grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("计算结果") - 2)
                        grdJG1.CurrentRow.Cells(7).Value = tempContent
                    End If
                End If
            End If

            ' Clearing the expression triggers evaluation first. The result box is then forced to
            ' "0".
            singleZDYCalcCtrl.RichTxtbds.Text = ""
            singleZDYCalcCtrl.RichTxtjg.Text = "0"
            MessageBox.Show("数据重置成功。", "提示", MessageBoxButtons.OK)
        End If
    End Sub
#End Region

#Region "datagridview Cell事件"
    ''' <summary>
    ''' DataGridView单击Cell事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdJG_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJG.CellMouseClick
        ' Loads the clicked row's stored expression and result from jsgscsb into the editor. It
        ' starts from "" and "0", so a missing DataSet or table leaves the editor cleared.
        If grdJG.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(grdJG.CurrentRow.Cells(1).Value, Integer)
            ' Clearing runs the TextChanged evaluation once before the query result arrives.
            singleQDDECalcCtrl.RichTxtbds.Text = ""
            singleQDDECalcCtrl.RichTxtjg.Text = "0"

            Dim sSql As String = ""
            Dim dataSet As DataSet = Nothing
            sSql = "select countcontent,jg from jsgscsb where jsbh=@jsbh AND countitem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
            ' The query takes jsbh and countitem in the same order as its placeholders.
            g_db.QueryInterfacePara(sSql, dataSet, "")
            If dataSet Is Nothing = False Then
                If dataSet.Tables Is Nothing = False AndAlso dataSet.Tables.Count <> 0 Then
                    If dataSet.Tables(0).Rows.Count > 0 Then
                        ' Item(0) is countcontent and Item(1) is jg, in select order. Assigning
                        ' the expression triggers evaluation, and the stored jg then overwrites
                        ' whatever that evaluation put in the result box.
                        singleQDDECalcCtrl.RichTxtbds.Text = dataSet.Tables(0).Rows(0).Item(0)
                        singleQDDECalcCtrl.RichTxtjg.Text = dataSet.Tables(0).Rows(0).Item(1)
                    Else
                        ' With no stored record, the editor shows an empty expression and "0".
                        singleQDDECalcCtrl.RichTxtbds.Text = ""
                        singleQDDECalcCtrl.RichTxtjg.Text = "0"
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' DataGridView双击Cell事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdJG_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJG.CellMouseDoubleClick

        ' Runs the same load as grdJG_CellMouseClick on a double click.
        If grdJG.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(grdJG.CurrentRow.Cells(1).Value, Integer)
            singleQDDECalcCtrl.RichTxtbds.Text = ""
            singleQDDECalcCtrl.RichTxtjg.Text = "0"

            Dim sSql As String = ""
            Dim dataSet As DataSet = Nothing
            sSql = "select countcontent,jg from jsgscsb where jsbh=@jsbh AND countitem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sSql, dataSet, "")
            If dataSet Is Nothing = False Then
                If dataSet.Tables Is Nothing = False AndAlso dataSet.Tables.Count <> 0 Then
                    If dataSet.Tables(0).Rows.Count > 0 Then
                        singleQDDECalcCtrl.RichTxtbds.Text = dataSet.Tables(0).Rows(0).Item(0)
                        singleQDDECalcCtrl.RichTxtjg.Text = dataSet.Tables(0).Rows(0).Item(1)
                    Else
                        singleQDDECalcCtrl.RichTxtbds.Text = ""
                        singleQDDECalcCtrl.RichTxtjg.Text = "0"
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' DataGridView单击Cell事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdJG1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJG1.CellMouseClick
        ' Load for grdJG1 into the ZDY editor. It clears to "" and "0", then shows countcontent
        ' and jg when a record exists.
        If grdJG1.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG1.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(grdJG1.CurrentRow.Cells(1).Value, Integer)
            singleZDYCalcCtrl.RichTxtbds.Text = ""
            singleZDYCalcCtrl.RichTxtjg.Text = "0"

            Dim sSql As String = ""
            Dim dataSet As DataSet = Nothing
            sSql = "select countcontent,jg from jsgscsb where jsbh=@jsbh AND countitem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sSql, dataSet, "")
            If dataSet Is Nothing = False Then
                If dataSet.Tables Is Nothing = False AndAlso dataSet.Tables.Count <> 0 Then
                    If dataSet.Tables(0).Rows.Count > 0 Then
                        ' Setting the expression evaluates it. The stored jg then replaces the
                        ' evaluated value in the result box.
                        singleZDYCalcCtrl.RichTxtbds.Text = dataSet.Tables(0).Rows(0).Item(0)
                        singleZDYCalcCtrl.RichTxtjg.Text = dataSet.Tables(0).Rows(0).Item(1)
                    Else
                        singleZDYCalcCtrl.RichTxtbds.Text = ""
                        singleZDYCalcCtrl.RichTxtjg.Text = "0"
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' DataGridView双击Cell事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdJG1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdJG1.CellMouseDoubleClick

        ' Runs the same load as grdJG1_CellMouseClick on a double click.
        If grdJG1.CurrentRow Is Nothing = False Then
            Dim jsbh As Integer = CType(grdJG1.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(grdJG1.CurrentRow.Cells(1).Value, Integer)
            singleZDYCalcCtrl.RichTxtbds.Text = ""
            singleZDYCalcCtrl.RichTxtjg.Text = "0"

            Dim sSql As String = ""
            Dim dataSet As DataSet = Nothing
            sSql = "select countcontent,jg from jsgscsb where jsbh=@jsbh AND countitem=@countitem;"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(jsbh, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
            g_db.QueryInterfacePara(sSql, dataSet, "")
            If dataSet Is Nothing = False Then
                If dataSet.Tables Is Nothing = False AndAlso dataSet.Tables.Count <> 0 Then
                    If dataSet.Tables(0).Rows.Count > 0 Then
                        singleZDYCalcCtrl.RichTxtbds.Text = dataSet.Tables(0).Rows(0).Item(0)
                        singleZDYCalcCtrl.RichTxtjg.Text = dataSet.Tables(0).Rows(0).Item(1)
                    Else
                        singleZDYCalcCtrl.RichTxtbds.Text = ""
                        singleZDYCalcCtrl.RichTxtjg.Text = "0"
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "实现DockablePane接口"
    ''' <summary>
    ''' 实现DockablePane接口
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub SetupDockablePane(ByVal data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        ' Revit shows this page itself as the pane content, docked at the bottom when first shown.
        data.FrameworkElement = Me

        Dim pageData As New DockablePaneProviderData()
        data.InitialState = New DockablePaneState()
        data.InitialState.DockPosition = DockPosition.Bottom
    End Sub

#End Region

#Region "Event与主线程同步,防止多个线程同时访问文档"
    ''' <summary>
    ''' Shared so that the Shared UpdateCalcResultData can raise the event. InitEventHandler sets
    ''' m_Handler and m_Event whenever a page is constructed.
    ''' </summary>
    Public Shared m_Handler As UpdateCalcResultComparison
    Public Shared m_Event As ExternalEvent
    Public Shared m_FormerIds As List(Of ElementId)

    ''' <summary>
    ''' Queues m_Handler to run through the ExternalEvent, which Revit executes later in its own API
    ''' context. It returns without raising when calcForm is Nothing or the pane is not shown. A
    ''' non-Nothing calcForm means a constructor has run, so m_Event exists.
    ''' </summary>
    Public Shared Sub UpdateCalcResultData(app As UIApplication, doc As Document, calcForm As SingleCalcResultComparison)

        If calcForm Is Nothing Then Return
        If IsExistDockablePane(app) = False Then Return
        m_Event.Raise()

    End Sub
    ''' <summary>
    ''' Looks up the pane by the Guid in HSMIDString.SingleCalcResultView. For the listed version
    ''' numbers it returns False when the pane is missing or hidden. Any other version, and any
    ''' exception during the lookup, yields True.
    ''' </summary>
    Public Shared Function IsExistDockablePane(ByVal application As UIApplication) As Boolean
        Dim ext_DP_ID As New Guid(HSMIDString.SingleCalcResultView)
        Dim dockableId As DockablePaneId
        dockableId = New DockablePaneId(ext_DP_ID)
        Try
            Select Case application.Application.VersionNumber
                ' VersionNumber is compared as a string, so only these exact values take the
                ' shown-pane check.
                Case "2022", "2021", "2020", "2019", "2018", "2017"
                    Dim DP As DockablePane = application.GetDockablePane(dockableId)
                    If DP Is Nothing Then
                        Return False
                    Else
                        If DP.IsShown() = False Then Return False
                    End If
                Case Else

            End Select
        Catch ex As Exception
            ' A failed lookup counts as the pane existing, so UpdateCalcResultData still raises
            ' the event.
            Return True

        End Try
        Return True
    End Function

#End Region
End Class
