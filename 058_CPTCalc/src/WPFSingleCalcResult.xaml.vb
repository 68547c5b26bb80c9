' Hosts a dockable Revit page with three tabs. Each tab wraps a WinForms calculator control that
' pairs a result grid, a rule grid, a formula box and a result box. Clicking a result-grid row
' loads that row's stored formula and result from the database into the calculator. Every edit to
' the formula box re-evaluates it and turns the box red when evaluation fails. The update and
' reset buttons write or clear the database row keyed by the grid's two hidden cells, then patch
' the row's expression and result cells by adding the base value from the matching in-memory
' result list. A 3D check draws the calculated components in a separate drawing window, and a
' shared external event lets outside code refresh the pane inside Revit's API context.
Imports BaseControlLib.Progress
Imports CptLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports RevitLib
Imports SqlDbOperating

''' <summary>
''' Implements IDockablePaneProvider so that Revit can ask the page to configure itself as a
''' dockable pane. The WinForms grids and calculator controls below are field initializers, so they
''' already exist when the constructor calls InitComponent.
''' </summary>
Public Class WPFSingleCalcResult
    Inherits System.Windows.Controls.Page
    Implements IDockablePaneProvider

    '当前计算结果，即单个组件的计算结果。
    Public Result As Collection
    '保持面板方向标志，true表示单个计算结果面板为竖直时的宽；
    '           false表示单个计算结果面板为横向的长
    Public panelFlag As Boolean = False
    '保存当前面板中除了dataGridView的宽度，在宽度和长度变化的时候，不发生变化，
    Public otherWidth As Integer = 0
    '保存当前面板中dataGridView的宽度，即dataGridView所在的列的宽度，在宽度和长度变化的时候，不发生变化
    Public dgvWidth As Integer = 0
    Public allColumnWidth As Integer = 0

    ''' <summary>
    ''' Holds SingleGJCount items. UpdateQDDE and ResetQDDE scan it for the item whose id equals the
    ''' selected row's second hidden cell, and use its result as the base value. It must be assigned
    ''' before those buttons are used, because For Each over Nothing throws.
    ''' </summary>
    Public arrResult As ArrayList

    ''' <summary>
    ''' Counterparts of Result and the panel layout fields above, kept separately for the ZDY grids.
    ''' </summary>
    Public ZDYResult As Collection
    Public ZDYPanelFlag As Boolean = False
    Public ZDYOtherWidth As Integer = 0
    Public ZDYDgvWidth As Integer = 0
    Public ZDYAllColumnWidth As Integer = 0

    ''' <summary>
    ''' Hold SingleGJZDYCount items for the grdJG1 and grdJG1QD tabs. UpdateZDY and ResetZDY scan
    ''' ZDYArrResult by id, and UpdateZDYQD and ResetZDYQD scan ZDYQDArrResult, to find the base
    ''' result for the selected row.
    ''' </summary>
    Public ZDYArrResult As ArrayList
    Public ZDYQDArrResult As ArrayList

    '定义私有成员
    Private rvtEWDraw As RevitEWDrawConversionLib.RevitEWDrawConversion

    ''' <summary>
    ''' One calculator per tab: singleQDDECalcCtrl backs grdJG, singleZDYCalcCtrl backs grdJG1, and
    ''' singleZDYQDCalcCtrl backs grdJG1QD. Each supplies RichTxtbds (the formula text), RichTxtjg
    ''' (the evaluated result), the operator buttons, a context menu and the two panels that receive
    ''' a result grid and a rule grid.
    ''' </summary>
    Public singleQDDECalcCtrl As New SingleCalcControl
    Public singleZDYCalcCtrl As New SingleCalcControl
    Public singleZDYQDCalcCtrl As New SingleCalcControl

    ''' <summary>
    ''' Result grids. WithEvents lets the Handles clauses on the click handlers attach to them. The
    ''' column order set in InitComponent fixes the cell indexes that the update, reset and click
    ''' code reads.
    ''' </summary>
    Public WithEvents grdJG As New DataGridView
    Public WithEvents grdJG1 As New DataGridView
    Public WithEvents grdJG1QD As New DataGridView

    ''' <summary>
    ''' Rule grids, one per calculator rule panel. Only grdJGRule gets the extra paramstand column.
    ''' </summary>
    Public WithEvents grdJGRule As New DataGridView
    Public WithEvents grdJG1Rule As New DataGridView
    Public WithEvents grdJG1QDRule As New DataGridView

    ''' <summary>
    ''' Shared so that the static UpdateCalcResultData can raise the event without a page reference.
    ''' Every page construction replaces all three, so the handler is bound to the most recently
    ''' created page.
    ''' </summary>
    Public Shared m_Handler As UpdateCalcResult
    Public Shared m_Event As ExternalEvent
    Public Shared m_FormerIds As List(Of ElementId)
    ''' <summary>
    ''' InitializeComponent must run first because InitComponent uses tabControl1, the labels and
    ''' the host elements it creates from the page markup. Event wiring comes last, once the grids
    ''' and calculators are in place.
    ''' </summary>
    Public Sub New()


        ' 此调用是设计器所必需的。
        Call InitializeComponent()


        ' 在 InitializeComponent() 调用之后添加任何初始化。
        InitComponent()
        InitEventHandler()
    End Sub

    ''' <summary>
    ''' Configures the three tabs in a fixed sequence: common grid styling, then columns, then
    ''' clearing rows and texts, then placing the grids into the calculator panels and the
    ''' calculators into the page's hosts. The tab control starts on index 1, which Check3D maps to
    ''' the SingleCalcZDYQDResult set.
    ''' </summary>
    Private Sub InitComponent()
        '初始化显示位置
        tabControl1.SelectedIndex = 1

        '设置datagridview属性
        SetDataGridViewProperty(grdJG)
        SetDataGridViewProperty(grdJG1)
        SetDataGridViewProperty(grdJG1QD)

        SetDataGridViewProperty(grdJGRule)
        SetDataGridViewProperty(grdJG1Rule)
        SetDataGridViewProperty(grdJG1QDRule)
        '添加datagridview基础列
        AddPublicDataGridViewColumn(grdJG)
        AddPublicDataGridViewColumn(grdJG1)
        AddPublicDataGridViewColumn(grdJG1QD)

        ' The QDDE rule grid gets jsjjh, paramstand and expression; the two other rule grids get
        ' only jsjjh and expression.
        AddCalcRuleDataGridViewColumnitemQDDE(grdJGRule)
        AddCalcRuleDataGridViewColumnitem(grdJG1Rule)
        AddCalcRuleDataGridViewColumnitem(grdJG1QDRule)
        '添加datagridview私有列
        AddPrivateDataGridViewColumnQD(grdJG)
        ' The two ZDY result grids get the same column names and widths as grdJG; only the
        ' captions of the name and param columns differ.
        AddPrivateDataGridViewColumnItem(grdJG1)
        AddPrivateDataGridViewColumnItem(grdJG1QD)

        '清空datagridview
        grdJG.Rows.Clear()
        grdJG1.Rows.Clear()
        grdJG1QD.Rows.Clear()
        '清空componentname
        lblComponentNameQD.Content = ""
        lblComonentNameItem.Content = ""
        lblComonentNameItemQD.Content = ""

        '初始化全局变量，放置计算的时候出错
        singleQDDECalcCtrl.RichTxtbds.Text = ""
        ' The TextChanged handlers are attached later in InitEventHandler, so clearing the formula
        ' boxes here does not trigger an evaluation.
        singleZDYCalcCtrl.RichTxtbds.Text = ""
        singleZDYQDCalcCtrl.RichTxtbds.Text = ""

        singleQDDECalcCtrl.RichTxtjg.Text = ""
        singleZDYCalcCtrl.RichTxtjg.Text = ""
        singleZDYQDCalcCtrl.RichTxtjg.Text = ""


        ' Each grid becomes a child of its calculator's panel. The Dock Fill set in
        ' SetDataGridViewProperty then sizes it to that panel.
        singleQDDECalcCtrl.pnlCalcResult.Controls.Add(grdJG)
        singleZDYCalcCtrl.pnlCalcResult.Controls.Add(grdJG1)
        singleZDYQDCalcCtrl.pnlCalcResult.Controls.Add(grdJG1QD)

        singleQDDECalcCtrl.pnlCalcRule.Controls.Add(grdJGRule)
        singleZDYCalcCtrl.pnlCalcRule.Controls.Add(grdJG1Rule)
        singleZDYQDCalcCtrl.pnlCalcRule.Controls.Add(grdJG1QDRule)

        ' Assigning a WinForms control as a host's Child is what places the WinForms calculators
        ' inside this WPF page.
        WinHostQD.Child = singleQDDECalcCtrl
        WinHostItem.Child = singleZDYCalcCtrl
        winHostItemQD.Child = singleZDYQDCalcCtrl
    End Sub

    ''' <summary>
    ''' Applies the shared look to every grid: read-only, no user-added rows, single selection, no
    ''' row headers, wrapped auto-height rows, centred wrapped headers with fixed header height, and
    ''' Dock Fill. Because of Dock Fill, the height of 200 only lasts until the grid is docked into
    ''' its panel.
    ''' </summary>
    Private Sub SetDataGridViewProperty(ByVal dataGridView As DataGridView)
        dataGridView.BorderStyle = BorderStyle.None
        dataGridView.Height = 200
        dataGridView.BackgroundColor = System.Drawing.Color.White
        dataGridView.AllowUserToAddRows = False
        dataGridView.AllowUserToOrderColumns = True
        dataGridView.AllowUserToResizeColumns = True
        ' AllCells row sizing together with the wrap mode set below lets long expressions grow a
        ' row's height instead of being cut off.
        dataGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        '设置datagridview的列头文字的位置
        Dim cellstyle1 As New DataGridViewCellStyle
        cellstyle1.Alignment = DataGridViewContentAlignment.MiddleCenter
        cellstyle1.WrapMode = DataGridViewTriState.True
        dataGridView.ColumnHeadersDefaultCellStyle = cellstyle1

        dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dataGridView.Dock = DockStyle.Fill
        ' ReadOnly keeps user edits out of the grid. The expression and result cells change only
        ' through the update and reset handlers.
        dataGridView.ReadOnly = True
        dataGridView.MultiSelect = False
        dataGridView.ScrollBars = ScrollBars.Vertical
        dataGridView.ScrollBars = ScrollBars.Both
        '设置datagridview的单元格文字的位置
        Dim cellstyle As New DataGridViewCellStyle
        cellstyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        cellstyle.WrapMode = DataGridViewTriState.True
        dataGridView.RowsDefaultCellStyle = cellstyle


        '当前行不显示
        dataGridView.RowHeadersVisible = False

        dataGridView.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
    End Sub

    ''' <summary>
    ''' Builds the three leading columns shared by all result grids. The two narrow hidden columns
    ''' carry the database keys used in every where clause. One text cell is reused as the template
    ''' for all three columns, because the grid clones the template for each new row.
    ''' </summary>
    Private Sub AddPublicDataGridViewColumn(ByVal dataGridView As DataGridView)

        Dim cell As New DataGridViewTextBoxCell
        Dim colID As New DataGridViewColumn
        colID.Name = "id"
        colID.HeaderText = "id"
        colID.Width = 5
        colID.Visible = False
        colID.CellTemplate = cell
        ' The handlers read both hidden cells into Integer locals, so the String-typed second
        ' column must hold numeric text.
        colID.ValueType = GetType(Integer)

        Dim colPID As New DataGridViewColumn
        colPID.Name = "pid"
        colPID.HeaderText = "pid"
        colPID.Width = 5
        colPID.Visible = False
        colPID.CellTemplate = cell
        colPID.ValueType = GetType(String)

        Dim colStandard As New DataGridViewColumn
        colStandard.Name = "jsjjh"
        colStandard.HeaderText = "计算书章节号"
        colStandard.Width = 80
        colStandard.Visible = True
        colStandard.CellTemplate = cell
        colStandard.ValueType = GetType(String)

        dataGridView.Columns.Add(colID)
        dataGridView.Columns.Add(colPID)
        dataGridView.Columns.Add(colStandard)

    End Sub

    ''' <summary>
    ''' Adds the five value columns of grdJG. The expression column uses Fill auto-size, so it takes
    ''' the width left over by the fixed-width columns.
    ''' </summary>
    Private Sub AddPrivateDataGridViewColumnQD(ByVal dataGridView As DataGridView)
        Dim cell As New DataGridViewTextBoxCell

        Dim colName As New DataGridViewColumn
        colName.Name = "name"
        colName.HeaderText = "指标名称"
        colName.Width = 100
        colName.Visible = True
        colName.CellTemplate = cell
        colName.ValueType = GetType(String)

        Dim colParam As New DataGridViewColumn
        colParam.Name = "param"
        colParam.HeaderText = "参数值"
        colParam.Width = 100
        colParam.Visible = True
        colParam.CellTemplate = cell
        colParam.ValueType = GetType(String)

        Dim colUnit As New DataGridViewColumn
        colUnit.Name = "unit"
        colUnit.HeaderText = "单位"
        colUnit.Width = 45
        colUnit.Visible = True
        colUnit.CellTemplate = cell
        colUnit.ValueType = GetType(String)

        Dim colExpression As New DataGridViewColumn
        colExpression.Name = "expression"
        colExpression.HeaderText = "表达式"
        colExpression.Width = 470
        colExpression.Visible = True
        colExpression.CellTemplate = cell
        colExpression.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colExpression.ValueType = GetType(String)

        Dim colResult As New DataGridViewColumn
        colResult.Name = "result"
        colResult.HeaderText = "计算结果"
        colResult.Width = 75
        colResult.Visible = True
        colResult.MinimumWidth = 45
        colResult.CellTemplate = cell
        colResult.ValueType = GetType(String)

        dataGridView.Columns.Add(colName)
        dataGridView.Columns.Add(colParam)
        dataGridView.Columns.Add(colUnit)
        dataGridView.Columns.Add(colExpression)
        dataGridView.Columns.Add(colResult)
    End Sub

    ''' <summary>
    ''' Same column names and widths as AddPrivateDataGridViewColumnQD, so Cells(6) and Cells(7)
    ''' mean expression and result in all three result grids. Only two header captions differ.
    ''' </summary>
    Private Sub AddPrivateDataGridViewColumnItem(ByVal dataGridView As DataGridView)
        Dim cell As New DataGridViewTextBoxCell

        Dim colName As New DataGridViewColumn
        colName.Name = "name"
        colName.HeaderText = "项目名称"
        colName.Width = 100
        colName.Visible = True
        colName.CellTemplate = cell
        colName.ValueType = GetType(String)

        Dim colParam As New DataGridViewColumn
        colParam.Name = "param"
        colParam.HeaderText = "参数名"
        colParam.Width = 100
        colParam.Visible = True
        colParam.CellTemplate = cell
        colParam.ValueType = GetType(String)

        Dim colUnit As New DataGridViewColumn
        colUnit.Name = "unit"
        colUnit.HeaderText = "单位"
        colUnit.Width = 45
        colUnit.Visible = True
        colUnit.CellTemplate = cell
        colUnit.ValueType = GetType(String)

        Dim colExpression As New DataGridViewColumn
        colExpression.Name = "expression"
        colExpression.HeaderText = "表达式"
        colExpression.Width = 470
        colExpression.Visible = True
        colExpression.CellTemplate = cell
        colExpression.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colExpression.ValueType = GetType(String)

        Dim colResult As New DataGridViewColumn
        colResult.Name = "result"
        colResult.HeaderText = "计算结果"
        colResult.Width = 75
        colResult.Visible = True
        colResult.MinimumWidth = 45
        colResult.CellTemplate = cell
        colResult.ValueType = GetType(String)

        dataGridView.Columns.Add(colName)
        dataGridView.Columns.Add(colParam)
        dataGridView.Columns.Add(colUnit)
        dataGridView.Columns.Add(colExpression)
        dataGridView.Columns.Add(colResult)
    End Sub

    ''' <summary>
    ''' Rule grid layout for the two ZDY tabs: the section number plus a fill-width function column.
    ''' </summary>
    Private Sub AddCalcRuleDataGridViewColumnitem(ByVal dataGridView As DataGridView)
        Dim cell As New DataGridViewTextBoxCell

        Dim colParam As New DataGridViewColumn
        colParam.Name = "jsjjh"
        colParam.HeaderText = "计算书章节号"
        colParam.Width = 80
        colParam.Visible = True
        colParam.CellTemplate = cell
        colParam.ValueType = GetType(String)


        Dim colFunction As New DataGridViewColumn
        colFunction.Name = "expression"
        colFunction.HeaderText = "计算函数"
        colFunction.Width = 450
        colFunction.Visible = True
        colFunction.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colFunction.CellTemplate = cell
        colFunction.ValueType = GetType(String)

        dataGridView.Columns.Add(colParam)
        dataGridView.Columns.Add(colFunction)
    End Sub

    ''' <summary>
    ''' Rule grid layout for the QDDE tab: paramstand sits between the section number and the
    ''' function column.
    ''' </summary>
    Private Sub AddCalcRuleDataGridViewColumnitemQDDE(ByVal dataGridView As DataGridView)
        Dim cell As New DataGridViewTextBoxCell

        Dim colParam As New DataGridViewColumn
        colParam.Name = "jsjjh"
        colParam.HeaderText = "计算书章节号"
        colParam.Width = 80
        colParam.Visible = True
        colParam.CellTemplate = cell
        colParam.ValueType = GetType(String)

        Dim colParam1 As New DataGridViewColumn
        colParam1.Name = "paramstand"
        colParam1.HeaderText = "标准单元参数"
        colParam1.Width = 80
        colParam1.Visible = True
        colParam1.CellTemplate = cell
        colParam1.ValueType = GetType(String)


        Dim colFunction As New DataGridViewColumn
        colFunction.Name = "expression"
        colFunction.HeaderText = "计算函数"
        colFunction.Width = 450
        colFunction.Visible = True
        colFunction.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colFunction.CellTemplate = cell
        colFunction.ValueType = GetType(String)

        dataGridView.Columns.Add(colParam)
        dataGridView.Columns.Add(colParam1)
        dataGridView.Columns.Add(colFunction)
    End Sub

    ''' <summary>
    ''' Routes each calculator's thirteen operator buttons to one click handler per tab, which
    ''' inserts the pressed button's caption. It then attaches formula evaluation, update, reset and
    ''' the first context-menu entry to that tab's own handlers. Each tab works only with its own
    ''' grid and boxes.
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
        AddHandler singleQDDECalcCtrl.RichTxtbds.TextChanged, AddressOf RichQDDETxtbds_TextChanged
        AddHandler singleQDDECalcCtrl.Btnupdate.Click, AddressOf UpdateQDDE
        AddHandler singleQDDECalcCtrl.btnReset.Click, AddressOf ResetQDDE
        ' Only Items(0) is wired: the first context-menu entry copies the selected grid cell.
        ' Other entries get no handler here.
        AddHandler singleQDDECalcCtrl.ContextMenuStrip1.Items(0).Click, AddressOf QDDEContextMenuStripClick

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

        AddHandler singleZDYQDCalcCtrl.BtnSin.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnCos.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnTan.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnCot.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnSqrt.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnAdd.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnReduction.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnMultiply.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnDivide.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnLeftZ.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnRightZ.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnBracketsLeft.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.BtnBracketsRight.Click, AddressOf BtnZDYQD_Click
        AddHandler singleZDYQDCalcCtrl.RichTxtbds.TextChanged, AddressOf RichZDYQDTxtbds_TextChanged
        AddHandler singleZDYQDCalcCtrl.Btnupdate.Click, AddressOf UpdateZDYQD
        AddHandler singleZDYQDCalcCtrl.btnReset.Click, AddressOf ResetZDYQD
        AddHandler singleZDYQDCalcCtrl.ContextMenuStrip1.Items(0).Click, AddressOf ZDYQDContextMenuStripClick


        ' The handler receives this page so it can act on these grids when the event fires.
        ' Creating a new ExternalEvent here replaces the shared one held by earlier pages.
        m_Handler = New UpdateCalcResult(Me)
        m_Event = ExternalEvent.Create(m_Handler)
    End Sub

    ''' <summary>
    ''' Copies the first selected grdJG cell's value to the clipboard. An empty selection, or a
    ''' Nothing or empty value, leaves the clipboard untouched. The value is assigned to a String,
    ''' so non-text cell values go through VB conversion.
    ''' </summary>
    Private Sub QDDEContextMenuStripClick()
        If grdJG.SelectedCells.Count = 0 Then Return
        Dim name As String = grdJG.SelectedCells.Item(0).Value
        If name IsNot Nothing AndAlso name.Length > 0 Then
            ' Clipboard.SetText raises an exception on Nothing or an empty string, which is why
            ' the length test comes before it.
            My.Computer.Clipboard.SetText(name)
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Same copy behaviour as QDDEContextMenuStripClick, for the selected cell of grdJG1.
    ''' </summary>
    Private Sub ZDYContextMenuStripClick()
        If grdJG1.SelectedCells.Count = 0 Then Return
        Dim name As String = grdJG1.SelectedCells.Item(0).Value
        If name IsNot Nothing AndAlso name.Length > 0 Then
            My.Computer.Clipboard.SetText(name)
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Same copy behaviour as QDDEContextMenuStripClick, for the selected cell of grdJG1QD.
    ''' </summary>
    Private Sub ZDYQDContextMenuStripClick()
        If grdJG1QD.SelectedCells.Count = 0 Then Return
        Dim name As String = grdJG1QD.SelectedCells.Item(0).Value
        If name IsNot Nothing AndAlso name.Length > 0 Then
            My.Computer.Clipboard.SetText(name)
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Removes bracketed notes from a formula in place through the ByRef argument, so the
    ''' evaluation handlers can pass their local copy and keep the result.
    ''' </summary>
    Private Sub CutStr(ByRef str As String)
        ' Both Contains calls are evaluated because And does not short-circuit. The order test
        ' then requires the first 【 to come before the first 】; otherwise recursion stops and any
        ' later pairs stay. Example: "】a【b】" is left unchanged.
        If str.Contains("【") And str.Contains("】") Then
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                ' Each call cuts one span, brackets included, and recurses until no ordered pair
                ' remains. Example: "a【x】+b【y】" becomes "a+b【y】" and then "a+b".
                str = str.Substring(0, str.IndexOf("【"c)) + str.Substring(str.IndexOf("】"c) + 1)
                CutStr(str)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts the clicked button's caption at the caret of the QDDE formula box and moves the
    ''' caret past it. Selected text is not replaced: the split happens at SelectionStart, so any
    ''' selection ends up after the caption. Example: text "ab", caret at 1, caption "+" gives "a+b"
    ''' with the caret at 2.
    ''' </summary>
    Private Sub BtnQDDE_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' DirectCast needs the sender to be a WinForms Button, which holds because only the
        ' operator buttons are wired to this handler.
        Dim str_one As String = DirectCast(sender, Button).Text
        Dim istr As Integer = 0

        Dim bdsStartPos As Integer = singleQDDECalcCtrl.RichTxtbds.SelectionStart
        Dim bdsLength As Integer = singleQDDECalcCtrl.RichTxtbds.SelectionLength


        ' Substring(0, SelectionStart) stays in range because SelectionStart never exceeds the
        ' text length. A caret at the very end yields the whole text as strStart and an empty
        ' StrEnd.
        Dim strStart As String = singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, bdsStartPos)
        Dim StrEnd As String = ""
        If singleQDDECalcCtrl.RichTxtbds.Text.Length = bdsStartPos Then
            StrEnd = ""
        Else
            StrEnd = singleQDDECalcCtrl.RichTxtbds.Text.Substring(bdsStartPos, singleQDDECalcCtrl.RichTxtbds.Text.Length - bdsStartPos)
        End If

        Dim bdsText As String = strStart + str_one + StrEnd

        '将完整的文本赋给公式编辑框
        singleQDDECalcCtrl.RichTxtbds.Text = bdsText

        '重新定位光标位置     
        If istr <> 0 Then
            singleQDDECalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length - 1
        Else
            singleQDDECalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length
        End If
        ' Assigning Text above already fired RichQDDETxtbds_TextChanged, so the result box is
        ' current before the caret moves. Focus returns keyboard input to the formula box after
        ' the button took it.
        singleQDDECalcCtrl.RichTxtbds.Focus()
    End Sub

    ''' <summary>
    ''' Evaluates the QDDE formula on every change. It strips bracketed notes with CutStr, removes
    ''' spaces, replaces line breaks and tabs with fixed characters, and lower-cases the text before
    ''' Func.FormalCount.CountStr parses it. A False return paints the box red, which UpdateQDDE
    ''' checks to refuse saving. Success restores the result box's background colour. The result box
    ''' receives the formatted d_result either way.
    ''' </summary>
    Private Sub RichQDDETxtbds_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        '将当前单元格输入的内容用于之后的计算
        Dim str = singleQDDECalcCtrl.RichTxtbds.Text
        '将公式中【】内的内容去掉准备计算
        CutStr(str)
        '将输入的空格 换行 tab键 空白去掉
        str = str.Replace(" ", "")
        ' Only the local copy is normalised. The box keeps its notes, spacing and case, and that
        ' raw text is what UpdateQDDE saves to the database.
        str = str.Replace(vbCrLf, Chr(131))
        str = str.Replace(vbTab, Chr(1))
        str = str.Replace(vbNewLine, Chr(131))
        '将计算的字符串转换成小写
        str = str.ToLower
        Dim d_result As Double
        Dim s_result As String = ""
        ' A new FormalCount is created per change, and d_result comes back through the ByRef
        ' argument.
        If Not (New Func.FormalCount).CountStr(str, d_result, s_result) Then
            singleQDDECalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red
        Else
            singleQDDECalcCtrl.RichTxtbds.BackColor = singleQDDECalcCtrl.RichTxtjg.BackColor
        End If
        ' CTDbl produces the display string. UpdateQDDE later requires this text to be numeric and
        ' adds it to the base result.
        Dim jgstr As String = GraphicsMathLib.ComponentMath.CTDbl(d_result)
        singleQDDECalcCtrl.RichTxtjg.Text = jgstr
    End Sub

    ''' <summary>
    ''' Same caret insertion as BtnQDDE_Click, applied to the ZDY calculator's formula box.
    ''' </summary>
    Private Sub BtnZDY_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim str_one As String = DirectCast(sender, Button).Text
        Dim istr As Integer = 0

        Dim bdsStartPos As Integer = singleZDYCalcCtrl.RichTxtbds.SelectionStart
        Dim bdsLength As Integer = singleZDYCalcCtrl.RichTxtbds.SelectionLength


        Dim strStart As String = singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, bdsStartPos)
        Dim StrEnd As String = ""
        If singleZDYCalcCtrl.RichTxtbds.Text.Length = bdsStartPos Then
            StrEnd = ""
        Else
            StrEnd = singleZDYCalcCtrl.RichTxtbds.Text.Substring(bdsStartPos, singleZDYCalcCtrl.RichTxtbds.Text.Length - bdsStartPos)
        End If

        Dim bdsText As String = strStart + str_one + StrEnd

        '将完整的文本赋给公式编辑框
        singleZDYCalcCtrl.RichTxtbds.Text = bdsText

        '重新定位光标位置     
        If istr <> 0 Then
            singleZDYCalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length - 1
        Else
            singleZDYCalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length
        End If
        singleZDYCalcCtrl.RichTxtbds.Focus()
    End Sub

    ''' <summary>
    ''' Same caret insertion as BtnQDDE_Click, applied to the ZDYQD calculator's formula box.
    ''' </summary>
    Private Sub BtnZDYQD_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim str_one As String = DirectCast(sender, Button).Text
        Dim istr As Integer = 0

        Dim bdsStartPos As Integer = singleZDYQDCalcCtrl.RichTxtbds.SelectionStart
        Dim bdsLength As Integer = singleZDYQDCalcCtrl.RichTxtbds.SelectionLength


        Dim strStart As String = singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(0, bdsStartPos)
        Dim StrEnd As String = ""
        If singleZDYQDCalcCtrl.RichTxtbds.Text.Length = bdsStartPos Then
            StrEnd = ""
        Else
            StrEnd = singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(bdsStartPos, singleZDYQDCalcCtrl.RichTxtbds.Text.Length - bdsStartPos)
        End If

        Dim bdsText As String = strStart + str_one + StrEnd

        '将完整的文本赋给公式编辑框
        singleZDYQDCalcCtrl.RichTxtbds.Text = bdsText

        '重新定位光标位置     
        If istr <> 0 Then
            singleZDYQDCalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length - 1
        Else
            singleZDYQDCalcCtrl.RichTxtbds.SelectionStart = bdsStartPos + str_one.Length
        End If
        singleZDYQDCalcCtrl.RichTxtbds.Focus()
    End Sub

    ''' <summary>
    ''' Same evaluation as RichQDDETxtbds_TextChanged for the ZDY formula box; a red background here
    ''' blocks UpdateZDY.
    ''' </summary>
    Private Sub RichZDYTxtbds_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        '将当前单元格输入的内容用于之后的计算
        Dim str = singleZDYCalcCtrl.RichTxtbds.Text
        '将公式中【】内的内容去掉准备计算
        CutStr(str)
        '将输入的空格 换行 tab键 空白去掉
        str = str.Replace(" ", "")
        str = str.Replace(vbCrLf, Chr(131))
        str = str.Replace(vbTab, Chr(1))
        str = str.Replace(vbNewLine, Chr(131))
        '将计算的字符串转换成小写
        str = str.ToLower
        Dim d_result As Double
        Dim s_result As String = ""
        If Not (New Func.FormalCount).CountStr(str, d_result, s_result) Then
            singleZDYCalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red
        Else
            singleZDYCalcCtrl.RichTxtbds.BackColor = singleZDYCalcCtrl.RichTxtjg.BackColor
        End If
        Dim jgstr As String = GraphicsMathLib.ComponentMath.CTDbl(d_result)

        singleZDYCalcCtrl.RichTxtjg.Text = jgstr
    End Sub

    ''' <summary>
    ''' Same evaluation as RichQDDETxtbds_TextChanged for the ZDYQD formula box; a red background
    ''' here blocks UpdateZDYQD.
    ''' </summary>
    Private Sub RichZDYQDTxtbds_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        '将当前单元格输入的内容用于之后的计算
        Dim str As String = singleZDYQDCalcCtrl.RichTxtbds.Text
        '将公式中【】内的内容去掉准备计算
        CutStr(str)
        '将输入的空格 换行 tab键 空白去掉
        str = str.Replace(" ", "")
        str = str.Replace(vbCrLf, Chr(131))
        str = str.Replace(vbTab, Chr(1))
        str = str.Replace(vbNewLine, Chr(131))
        '将计算的字符串转换成小写
        str = str.ToLower
        Dim d_result As Double
        Dim s_result As String = ""
        If Not (New Func.FormalCount).CountStr(str, d_result, s_result) Then
            singleZDYQDCalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red
        Else
            singleZDYQDCalcCtrl.RichTxtbds.BackColor = singleZDYQDCalcCtrl.RichTxtjg.BackColor
        End If
        Dim jgstr As String = GraphicsMathLib.ComponentMath.CTDbl(d_result)
        singleZDYQDCalcCtrl.RichTxtjg.Text = jgstr
    End Sub
    ''' <summary>
    ''' Saves the QDDE formula for the selected grdJG row and patches that row's expression and
    ''' result cells. It checks three preconditions in order: a current row exists, the formula box
    ''' is not red (the last evaluation succeeded), and the result text is numeric. If any check
    ''' fails, the method returns silently and nothing is written.
    ''' </summary>
    Private Sub UpdateQDDE()
        If grdJG.CurrentRow Is Nothing Then Return

        '公式文字存在
        If singleQDDECalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red Then Return
        '计算结果输入的数字
        If Not IsNumeric(singleQDDECalcCtrl.RichTxtjg.Text) Then Return

        ' Cells(0) feeds the pid parameter and Cells(1) the id parameter. Values are added in the
        ' order ?1, ?2 (and ?3, ?4 below).
        Dim pid As Integer = grdJG.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG.CurrentRow.Cells(1).Value
        Dim strSql As String = ""
        '数据库更新公式
        strSql = "update 计算书 set 公式='',结果='' where pid=?1 and id=?2"
        ' SqlParameters is one list on g_db, and the code clears it before every statement so that
        ' values from the previous statement do not carry over.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        ' The first statement blanks 公式 and 结果. This one writes the raw formula text, including
        ' any 【】 notes, together with the displayed result string.
        strSql = "update 计算书 set 公式=?3,结果=?4 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.SqlParameters.Add(singleQDDECalcCtrl.RichTxtbds.Text)
        g_db.SqlParameters.Add(singleQDDECalcCtrl.RichTxtjg.Text)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        ' tcount stays 0 when no arrResult item has the row's id, so the new result is then shown
        ' on its own.
        Dim tcount As Double = 0
        For Each tGj As SingleGJCount In arrResult
            If tGj.id = myiid Then
                tcount = tGj.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG.CurrentRow.Cells(6).Value, String).Length > 0 Then
            ' Cells(6) is the expression column and Cells(7) the result column. When the
            ' expression already refers to 结果, the new formula replaces the part appended by an
            ' earlier update instead of piling up.
            If CType(grdJG.CurrentRow.Cells(6).Value, String).Contains("结果") Then
                If singleQDDECalcCtrl.RichTxtjg.Text.Length > 0 Then
                    ' When 结果 is after index 2, the text from two characters before 结果 to the end
                    ' is dropped and the new formula is appended in its place.
                    If CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") > 2 Then
                        If singleQDDECalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleQDDECalcCtrl.RichTxtbds.Text.Length > 0 Then
                            If singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                                ' Example: "=L*2+(结果+(3))" has 结果 at index 6, so the first four
                                ' characters "=L*2" are kept. A formula "=5" then gives "=L*2+5",
                                ' and with tcount 12.5 and result 5 the result cell becomes 17.5.
                                grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+" & singleQDDECalcCtrl.RichTxtbds.Text.Substring(1)
                                grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                            Else
                                grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+(" & singleQDDECalcCtrl.RichTxtbds.Text
                                grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                            End If
                        End If
                    Else
                        ' An index of 2 or less, as in "=(结果+(3))" where 结果 sits at index 2, is
                        ' rebuilt from scratch. Example: formula "5", tcount 12.5 and result "5"
                        ' give "=(结果+(5))" and 17.5.
                        grdJG.CurrentRow.Cells(6).Value = "=(结果+(" + singleQDDECalcCtrl.RichTxtbds.Text + "))"
                        grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                    End If

                Else
                    grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                    grdJG.CurrentRow.Cells(7).Value = CType(tcount, String)
                End If
            Else
                ' The expression has no 结果: the formula is appended with + when it starts with =
                ' (that = is dropped), otherwise with +(. An empty formula leaves both cells as
                ' they are.
                If singleQDDECalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleQDDECalcCtrl.RichTxtbds.Text.Length > 0 Then
                    If singleQDDECalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                        grdJG.CurrentRow.Cells(6).Value += "+" + singleQDDECalcCtrl.RichTxtbds.Text.Substring(1)
                        grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                    Else
                        grdJG.CurrentRow.Cells(6).Value += "+(" + singleQDDECalcCtrl.RichTxtbds.Text
                        grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
                    End If
                End If
            End If
        Else
            ' An empty expression cell starts directly in the =(结果+(formula)) form, with the
            ' result being tcount plus the new value.
            grdJG.CurrentRow.Cells(6).Value = "=(结果+(" + singleQDDECalcCtrl.RichTxtbds.Text + "))"
            grdJG.CurrentRow.Cells(7).Value = CType(tcount + CType(singleQDDECalcCtrl.RichTxtjg.Text, Double), String)
        End If

        ' The confirmation appears only after both the database and the grid were updated. A
        ' conversion failure earlier in the method ends it before this line.
        MessageBox.Show("修改成功！", "提示", MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' Clears the stored formula and result for the selected grdJG row. It then cuts the appended
    ''' part from the expression cell and restores the base result from arrResult.
    ''' </summary>
    Private Sub ResetQDDE()
        If grdJG.CurrentRow Is Nothing Then Return

        Dim pid As Integer = grdJG.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG.CurrentRow.Cells(1).Value
        Dim zbType As Double
        Dim strSql As String = ""
        Dim dsType As DataSet = Nothing
        strSql = "select 计算方式 from 计算书 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.QueryInterfacePara(strSql, dsType, "")
        If dsType IsNot Nothing AndAlso dsType.Tables(0).Rows.Count > 0 Then
            zbType = dsType.Tables(0).Rows(0).Item(0)
        End If
        '数据库更新公式,结果置空
        strSql = "update 计算书 set 公式='',结果='' where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        Dim tcount As Double = 0
        For Each tGj As SingleGJCount In arrResult
            If tGj.id = myiid Then
                tcount = tGj.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG.CurrentRow.Cells(6).Value, String).Length > 0 AndAlso CType(grdJG.CurrentRow.Cells(6).Value, String).Contains("结果") Then
            ' Only expressions containing 结果 are touched. 结果 at index 1 empties both cells;
            ' otherwise the text from two characters before 结果 onward is cut. Example:
            ' "=L*2+(结果+(3))" becomes "=L*2" with result tcount, while "=(结果+(3))" (index 2)
            ' becomes an empty expression with result tcount.
            If CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") = 1 Then
                grdJG.CurrentRow.Cells(6).Value = CType("", String)
                grdJG.CurrentRow.Cells(7).Value = CType("", String)
            Else
                grdJG.CurrentRow.Cells(6).Value = CType(grdJG.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                grdJG.CurrentRow.Cells(7).Value = tcount
            End If
        End If
        ' Clearing the formula box fires the TextChanged handler, which re-evaluates the empty
        ' text before the result box is cleared.
        singleQDDECalcCtrl.RichTxtbds.Text = ""
        singleQDDECalcCtrl.RichTxtjg.Text = ""
        System.Windows.Forms.MessageBox.Show("重置计算书计算公式成功！", "提示", MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' Same flow and same 结果 rules as UpdateQDDE, using the 计算书自定义 table, grdJG1, the
    ''' singleZDYCalcCtrl boxes and ZDYArrResult.
    ''' </summary>
    Private Sub UpdateZDY()
        If grdJG1.CurrentRow Is Nothing Then Return

        '公式文字存在
        If singleZDYCalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red Then Return
        '计算结果输入的数字
        If Not IsNumeric(singleZDYCalcCtrl.RichTxtjg.Text) Then Return

        Dim pid As Integer = grdJG1.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1.CurrentRow.Cells(1).Value

        Dim strSql As String = ""
        '数据库更新公式
        strSql = "update 计算书自定义 set 公式='',结果='' where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        strSql = "update 计算书自定义 set 公式=?3,结果=?4 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.SqlParameters.Add(singleZDYCalcCtrl.RichTxtbds.Text)
        g_db.SqlParameters.Add(singleZDYCalcCtrl.RichTxtjg.Text)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        Dim tcount As Double = 0
        ' Items are read as SingleGJZDYCount. An item of another type in ZDYArrResult makes the
        ' loop throw an InvalidCastException, and so does a Nothing list.
        For Each tGj1 As SingleGJZDYCount In ZDYArrResult
            If tGj1.id = myiid Then
                tcount = tGj1.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG1.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG1.CurrentRow.Cells(6).Value, String).Length > 0 Then
            If CType(grdJG1.CurrentRow.Cells(6).Value, String).Contains("结果") Then
                If singleZDYCalcCtrl.RichTxtjg.Text.Length > 0 Then
                    If CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") > 2 Then
                        If singleZDYCalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleZDYCalcCtrl.RichTxtbds.Text.Length > 0 Then
                            If singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                                ' Same cut as in UpdateQDDE: everything from two characters before
                                ' 结果 onward is replaced by the new formula, and the result becomes
                                ' tcount plus the newly computed value.
                                grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+" & singleZDYCalcCtrl.RichTxtbds.Text.Substring(1)
                                grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                            Else
                                grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+(" & singleZDYCalcCtrl.RichTxtbds.Text
                                grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                            End If
                        End If
                    Else
                        grdJG1.CurrentRow.Cells(6).Value = "=(结果+(" + singleZDYCalcCtrl.RichTxtbds.Text + "))"
                        grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                    End If

                Else
                    grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                    grdJG1.CurrentRow.Cells(7).Value = CType(tcount, String)
                End If
            Else
                If singleZDYCalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleZDYCalcCtrl.RichTxtbds.Text.Length > 0 Then
                    If singleZDYCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                        grdJG1.CurrentRow.Cells(6).Value += "+" + singleZDYCalcCtrl.RichTxtbds.Text.Substring(1)
                        grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                    Else
                        grdJG1.CurrentRow.Cells(6).Value += "+(" + singleZDYCalcCtrl.RichTxtbds.Text
                        grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
                    End If
                End If
            End If
        Else
            grdJG1.CurrentRow.Cells(6).Value = "=(结果+(" + singleZDYCalcCtrl.RichTxtbds.Text + "))"
            grdJG1.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYCalcCtrl.RichTxtjg.Text, Double), String)
        End If

        MessageBox.Show("修改成功！", "提示", MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' Same flow and same 结果 rules as UpdateQDDE, using the 计算短自定义 table, grdJG1QD, the
    ''' singleZDYQDCalcCtrl boxes and ZDYQDArrResult.
    ''' </summary>
    Private Sub UpdateZDYQD()
        If grdJG1QD.CurrentRow Is Nothing Then Return
        '公式文字存在
        If singleZDYQDCalcCtrl.RichTxtbds.BackColor = System.Drawing.Color.Red Then Return
        '计算结果输入的数字
        If Not IsNumeric(singleZDYQDCalcCtrl.RichTxtjg.Text) Then Return

        Dim pid As Integer = grdJG1QD.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1QD.CurrentRow.Cells(1).Value

        Dim strSql As String = ""
        '数据库更新公式
        strSql = "update 计算短自定义 set 公式='',结果='' where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        ' Blanking first and then writing matches the two-step pattern of the other update
        ' handlers, so all three tables end up in the same state after an update.
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        strSql = "update 计算短自定义 set 公式=?3,结果=?4 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.SqlParameters.Add(singleZDYQDCalcCtrl.RichTxtbds.Text)
        g_db.SqlParameters.Add(singleZDYQDCalcCtrl.RichTxtjg.Text)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        Dim tcount As Double = 0
        For Each tGj1 As SingleGJZDYCount In ZDYQDArrResult
            If tGj1.id = myiid Then
                tcount = tGj1.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG1QD.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Length > 0 Then
            If CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Contains("结果") Then
                If singleZDYQDCalcCtrl.RichTxtjg.Text.Length > 0 Then
                    If CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") > 2 Then
                        If singleZDYQDCalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleZDYQDCalcCtrl.RichTxtbds.Text.Length > 0 Then
                            If singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                                grdJG1QD.CurrentRow.Cells(6).Value = CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+" & singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(1)
                                grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
                            Else
                                grdJG1QD.CurrentRow.Cells(6).Value = CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2) & "+(" & singleZDYQDCalcCtrl.RichTxtbds.Text
                                grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
                            End If
                        End If
                    Else
                        grdJG1QD.CurrentRow.Cells(6).Value = "=(结果+(" + singleZDYQDCalcCtrl.RichTxtbds.Text + "))"
                        grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
                    End If

                Else
                    grdJG1QD.CurrentRow.Cells(6).Value = CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                    grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount, String)
                End If
            Else
                If singleZDYQDCalcCtrl.RichTxtbds.Text IsNot Nothing AndAlso singleZDYQDCalcCtrl.RichTxtbds.Text.Length > 0 Then
                    If singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(0, 1) = "=" Then
                        grdJG1QD.CurrentRow.Cells(6).Value += "+" + singleZDYQDCalcCtrl.RichTxtbds.Text.Substring(1)
                        grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
                    Else
                        grdJG1QD.CurrentRow.Cells(6).Value += "+(" + singleZDYQDCalcCtrl.RichTxtbds.Text
                        grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
                    End If
                End If
            End If
        Else
            grdJG1QD.CurrentRow.Cells(6).Value = "=(结果+(" + singleZDYQDCalcCtrl.RichTxtbds.Text + "))"
            grdJG1QD.CurrentRow.Cells(7).Value = CType(tcount + CType(singleZDYQDCalcCtrl.RichTxtjg.Text, Double), String)
        End If

        MessageBox.Show("修改成功！", "提示", MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' Reset for grdJG1 against 计算书自定义, with the same index-1 and cut rules as ResetQDDE and the
    ''' base value taken from ZDYArrResult.
    ''' </summary>
    Private Sub ResetZDY()
        If grdJG1.CurrentRow Is Nothing Then Return
        Dim pid As Integer = grdJG1.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1.CurrentRow.Cells(1).Value
        Dim zbType As Double
        Dim strSql As String = ""
        Dim dsType As DataSet = Nothing
        strSql = "select 计算方式 from 计算书自定义 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.QueryInterfacePara(strSql, dsType, "")
        If dsType IsNot Nothing AndAlso dsType.Tables(0).Rows.Count > 0 Then
            zbType = dsType.Tables(0).Rows(0).Item(0)
        End If
        '数据库更新公式
        strSql = "update 计算书自定义 set 公式='',结果='' where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        Dim tcount As Double = 0
        For Each tGj1 As SingleGJZDYCount In ZDYArrResult
            If tGj1.id = myiid Then
                tcount = tGj1.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG1.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG1.CurrentRow.Cells(6).Value, String).Length > 0 AndAlso CType(grdJG1.CurrentRow.Cells(6).Value, String).Contains("结果") Then
            If CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") = 1 Then
                grdJG1.CurrentRow.Cells(6).Value = CType("", String)
                grdJG1.CurrentRow.Cells(7).Value = CType("", String)
            Else
                grdJG1.CurrentRow.Cells(6).Value = CType(grdJG1.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                grdJG1.CurrentRow.Cells(7).Value = tcount
            End If
        End If
        singleZDYCalcCtrl.RichTxtbds.Text = ""
        singleZDYCalcCtrl.RichTxtjg.Text = ""
        System.Windows.Forms.MessageBox.Show("重置计算书计算公式成功！", "提示", MessageBoxButtons.OK)
    End Sub


    ''' <summary>
    ''' Reset for grdJG1QD against 计算短自定义, with the same index-1 and cut rules as ResetQDDE and the
    ''' base value taken from ZDYQDArrResult.
    ''' </summary>
    Private Sub ResetZDYQD()
        If grdJG1QD.CurrentRow Is Nothing Then Return
        Dim pid As Integer = grdJG1QD.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1QD.CurrentRow.Cells(1).Value
        Dim zbType As Double
        Dim strSql As String = ""
        Dim dsType As DataSet = Nothing
        strSql = "select 计算方式 from 计算短自定义 where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.QueryInterfacePara(strSql, dsType, "")
        If dsType IsNot Nothing AndAlso dsType.Tables(0).Rows.Count > 0 Then
            zbType = dsType.Tables(0).Rows(0).Item(0)
        End If
        '数据库更新公式
        strSql = "update 计算短自定义 set 公式='',结果='' where pid=?1 and id=?2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(myiid)
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
        Dim tcount As Double = 0
        For Each tGj1 As SingleGJZDYCount In ZDYQDArrResult
            If tGj1.id = myiid Then
                tcount = tGj1.result
                Exit For
            End If
        Next
        '更新datagridview的相应项
        If grdJG1QD.CurrentRow.Cells(6).Value IsNot Nothing AndAlso CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Length > 0 AndAlso CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Contains("结果") Then
            If CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") = 1 Then
                grdJG1QD.CurrentRow.Cells(6).Value = CType("", String)
                grdJG1QD.CurrentRow.Cells(7).Value = CType("", String)
            Else
                grdJG1QD.CurrentRow.Cells(6).Value = CType(grdJG1QD.CurrentRow.Cells(6).Value, String).Substring(0, CType(grdJG1QD.CurrentRow.Cells(6).Value, String).IndexOf("结果") - 2)
                grdJG1QD.CurrentRow.Cells(7).Value = tcount
            End If
        End If
        singleZDYQDCalcCtrl.RichTxtbds.Text = ""
        singleZDYQDCalcCtrl.RichTxtjg.Text = ""
        System.Windows.Forms.MessageBox.Show("重置计算书计算公式成功！", "提示", MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' Loads the stored formula and result of the clicked grdJG row into the QDDE calculator. The
    ''' boxes are cleared first, so a failed query or a missing row leaves them blank instead of
    ''' showing the previous row's values.
    ''' </summary>
    Private Sub grdJG_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdJG.CellMouseClick

        If grdJG.CurrentRow Is Nothing Then Return

        Dim pid As Integer = grdJG.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG.CurrentRow.Cells(1).Value

        singleQDDECalcCtrl.RichTxtbds.Text = ""
        singleQDDECalcCtrl.RichTxtjg.Text = ""

        Dim strSql As String = ""
        Dim rstDs As System.Data.DataSet = Nothing
        strSql = "select 公式,结果 from 计算书 where pid=?1 and id=?2"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(myiid)
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSql, rstDs, "")
        If rstDs IsNot Nothing AndAlso rstDs.Tables IsNot Nothing AndAlso rstDs.Tables.Count <> 0 Then
            If rstDs.Tables(0).Rows.Count > 0 Then
                ' Setting the formula fires evaluation, which writes a computed value to the
                ' result box. The stored 结果 assigned on the next line then replaces it. Both
                ' columns must hold text: a DBNull cannot convert to String and throws.
                singleQDDECalcCtrl.RichTxtbds.Text = rstDs.Tables(0).Rows(0).Item(0)
                singleQDDECalcCtrl.RichTxtjg.Text = rstDs.Tables(0).Rows(0).Item(1)
            Else
                singleQDDECalcCtrl.RichTxtbds.Text = ""
                singleQDDECalcCtrl.RichTxtjg.Text = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Double-clicking repeats the single-click load, so the editor shows the same content
    ''' whichever gesture selected the row.
    ''' </summary>
    Private Sub grdJG_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdJG.CellMouseDoubleClick
        If grdJG.CurrentRow Is Nothing Then Return

        Dim pid As Integer = grdJG.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG.CurrentRow.Cells(1).Value

        singleQDDECalcCtrl.RichTxtbds.Text = ""
        singleQDDECalcCtrl.RichTxtjg.Text = ""

        Dim strSql As String = ""
        Dim rstDs As System.Data.DataSet = Nothing
        strSql = "select 公式,结果 from 计算书 where pid=?1 and id=?2"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(myiid)
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSql, rstDs, "")
        If rstDs IsNot Nothing AndAlso rstDs.Tables IsNot Nothing AndAlso rstDs.Tables.Count <> 0 Then
            If rstDs.Tables(0).Rows.Count > 0 Then
                singleQDDECalcCtrl.RichTxtbds.Text = rstDs.Tables(0).Rows(0).Item(0)
                singleQDDECalcCtrl.RichTxtjg.Text = rstDs.Tables(0).Rows(0).Item(1)
            Else
                singleQDDECalcCtrl.RichTxtbds.Text = ""
                singleQDDECalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same load as grdJG_CellMouseClick, for grdJG1 reading the 计算书自定义 table into the ZDY
    ''' calculator.
    ''' </summary>
    Private Sub grdJG1_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdJG1.CellMouseClick
        If grdJG1.CurrentRow Is Nothing Then Return

        Dim pid As Integer = grdJG1.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1.CurrentRow.Cells(1).Value

        singleZDYCalcCtrl.RichTxtbds.Text = ""
        singleZDYCalcCtrl.RichTxtjg.Text = ""

        Dim strSql As String = ""
        Dim rstDs As System.Data.DataSet = Nothing
        strSql = "select 公式,结果 from 计算书自定义 where pid=?1 and id=?2"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(myiid)
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSql, rstDs, "")
        If rstDs IsNot Nothing AndAlso rstDs.Tables IsNot Nothing AndAlso rstDs.Tables.Count <> 0 Then
            If rstDs.Tables(0).Rows.Count > 0 Then
                singleZDYCalcCtrl.RichTxtbds.Text = rstDs.Tables(0).Rows(0).Item(0)
                singleZDYCalcCtrl.RichTxtjg.Text = rstDs.Tables(0).Rows(0).Item(1)
            Else
                singleZDYCalcCtrl.RichTxtbds.Text = ""
                singleZDYCalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-click variant for grdJG1, identical to its single-click load.
    ''' </summary>
    Private Sub grdJG1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdJG1.CellMouseDoubleClick
        If grdJG1.CurrentRow Is Nothing Then Return

        Dim pid As Integer = grdJG1.CurrentRow.Cells(0).Value
        Dim myiid As Integer = grdJG1.CurrentRow.Cells(1).Value

        singleZDYCalcCtrl.RichTxtbds.Text = ""
        singleZDYCalcCtrl.RichTxtjg.Text = ""

        Dim strSql As String = ""
        Dim rstDs As System.Data.DataSet = Nothing
        strSql = "select 公式,结果 from 计算书自定义 where pid=?1 and id=?2"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(myiid)
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSql, rstDs, "")
        If rstDs IsNot Nothing AndAlso rstDs.Tables IsNot Nothing AndAlso rstDs.Tables.Count <> 0 Then
            If rstDs.Tables(0).Rows.Count > 0 Then
                singleZDYCalcCtrl.RichTxtbds.Text = rstDs.Tables(0).Rows(0).Item(0)
                singleZDYCalcCtrl.RichTxtjg.Text = rstDs.Tables(0).Rows(0).Item(1)
            Else
                singleZDYCalcCtrl.RichTxtbds.Text = ""
                singleZDYCalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called by Revit when the pane is registered. It makes this page the pane's content and docks
    ''' it on the right side initially.
    ''' </summary>
    Public Sub SetupDockablePane(ByVal data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane

        data.FrameworkElement = Me

        Dim state As DockablePaneState = New DockablePaneState

        '设置窗体 初始状态
        state.DockPosition = DockPosition.Right
        '默认停靠的布局位置
        data.InitialState = state

    End Sub


    '从单个组件计算结果中，获取该组件id
    Private Function GetIdFromSingleResult(ByVal SingleResult As Collection) As Integer
        ' Walks three nesting levels (the outer collection, its inner collections, then
        ' CountRecClass records) and returns the fid of the first record it reaches. It returns 0
        ' for Nothing, an empty input, or inner collections that hold no records.
        If SingleResult Is Nothing OrElse SingleResult.Count = 0 Then
            Return 0
        End If
        For Each m_UseParametersRecord In SingleResult
            Dim tmpCol As Collection = Nothing
            For Each tmpCol In m_UseParametersRecord
                For Each m_singleCountRec As CptLib.CountRecClass In tmpCol
                    Return m_singleCountRec.fid
                Next
            Next
        Next
        ' Reached only when every inner collection is empty.
        Return 0
    End Function

    ''' <summary>
    ''' Turns the intersecting elements into a Collection of integer element ids, skipping any
    ''' element whose GetProperValue for ComponentType is blank. A Nothing or empty list returns
    ''' Nothing; a list whose elements are all skipped returns an empty Collection.
    ''' </summary>
    Private Function LoadIntersectElementIds(ByVal listIntersectElem As List(Of Element)) As Collection
        If (listIntersectElem Is Nothing OrElse listIntersectElem.Count = 0) Then
            Return Nothing
        End If
        ' Assigning to the function name builds the return value in place. With no explicit
        ' Return, this collection is what the caller receives.
        LoadIntersectElementIds = New Collection
        For Each elem As Element In listIntersectElem
            If (String.IsNullOrWhiteSpace(RevitLib.RevitDBOClass.GetProperValue(elem, m_doc, ComponentType))) Then Continue For
            LoadIntersectElementIds.Add(elem.Id.IntegerValue)
        Next
    End Function

    '获取该层级下类型和的校核内容
    Private Function GetDedectionsCheckContent(ByVal colDedectionId As Collection, ByVal curType As String, ByVal countItem As String) As Collection
        ' Builds CheckContent entries from the rules stored in colDedectionContent under curType,
        ' then countItem. Each rule with a real name (not blank and not 无放置) and a non-empty class
        ' list yields one entry. The entry's id lists, semicolon-terminated, the given elements
        ' whose class name is in that list. Example: matches 101 and 205 give "101;205;".
        If colDedectionId Is Nothing Then Return Nothing

        Dim colRet As New Collection
        If colDedectionContent.Contains(curType) Then
            Dim colTemp As Collection = colDedectionContent(curType)
            If colTemp.Contains(countItem) Then
                Dim colContent As Collection = colTemp(countItem)
                For Each dedect As Dedections In colContent
                    If dedect.name Is Nothing OrElse dedect.name.Length = 0 OrElse dedect.name = "无放置" Then Continue For
                    If dedect.colClassname Is Nothing OrElse dedect.colClassname.Count = 0 Then Continue For
                    Dim ccType As New CheckContent
                    ccType.name = dedect.name
                    For Each elemId As Integer In colDedectionId
                        ' Ids that no longer resolve in m_doc are skipped rather than failing.
                        Dim elem As Element = m_doc.GetElement(New ElementId(elemId))
                        If elem Is Nothing Then Continue For
                        Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, m_doc, ComponentType)
                        If dedect.colClassname Is Nothing OrElse dedect.colClassname.Contains(strClassName) = False Then Continue For
                        ccType.id += elemId.ToString & ";"
                    Next
                    ' An entry is added even when no element matched, so callers must check that
                    ' id is non-empty.
                    colRet.Add(ccType)
                Next

            End If
        End If
        ' The result is empty, not Nothing, when curType or countItem has no rules.
        Return colRet
    End Function
    ''' <summary>
    ''' Builds a modal 3D drawing of one component and its intersecting elements. Each record's
    ''' element is drawn as a solid with a label, and each deduction element is subtracted from
    ''' copies of that solid. The drawing form's tree groups the records, and each node's tag is a
    ''' collection of drawing entity ids keyed by their string form.
    ''' </summary>
    Private Sub Check1(ByVal SingleResult As Collection, ByVal isZdy As Boolean)
        Dim id As Integer = GetIdFromSingleResult(SingleResult)

        If IsDBNull(id) OrElse id = 0 Then Return
        Dim element1 As Element = m_doc.GetElement(New ElementId(id))
        ' The component id comes from the first record. Only intersecting elements that have a
        ' component type survive LoadIntersectElementIds.
        Dim listOfIntersect As List(Of Element) = Intersect.GetAllIntersectElemInBox(m_doc, element1, False, False, False)
        Dim cltOfIntersect As Collection = LoadIntersectElementIds(listOfIntersect)
        Dim ParentNode As TreeNode = Nothing


        Dim mycol As Collection
        ' Maps each drawing entity id, as a string key, to a two-item collection of label text and
        ' centre point. It becomes the root node's tag, and the Contains checks keep one entry per
        ' entity.
        Dim mycolGjParent As Collection = New Collection


        ' This local shadows the rvtEWDraw field, so Check1 always draws in a fresh window and
        ' leaves the field that Check3 tests unchanged.
        Dim rvtEWDraw As New RevitEWDrawConversionLib.RevitEWDrawConversion()
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("请稍后 正在加载转图数据")


        '子集布尔相减的基准
        Dim intJgId As Integer

        For Each mwh In SingleResult
            mycol = Nothing
            For Each mycol In mwh
                For Each mh As CptLib.CountRecClass In mycol
                    Dim m_ds As DataSet = Nothing
                    Dim strSql2 As String = ""
                    Dim name As String = ""


                    ' isZdy selects the name source, 项目自定义 or 项目, both queried by the record's
                    ' pid. The alias makes Item("名称") valid for either table.
                    If isZdy Then
                        strSql2 = "select 项目名称 as 名称 from 项目自定义 where id=?1"
                    Else
                        strSql2 = "select 名称 from 项目 where id=?1"
                    End If

                    g_db.SqlParameters.Clear()

                    name = ""
                    g_db.SqlParameters.Add(mh.pid)
                    ' A record whose name query fails or returns no rows is skipped entirely,
                    ' drawing included; a record with fid 0 is skipped as well.
                    If g_db.QueryInterfacePara(strSql2, m_ds, "") Then
                        If m_ds.Tables(0).Rows.Count <> 0 Then
                            If m_ds.Tables(0).Rows(0).Item("名称") IsNot Nothing AndAlso Not IsDBNull(m_ds.Tables(0).Rows(0).Item("名称")) Then
                                name = m_ds.Tables(0).Rows(0).Item("名称")
                            End If
                            If Not IsDBNull(mh.fid) AndAlso mh.fid <> 0 Then
                                Dim element2 As Element = m_doc.GetElement(New ElementId(mh.fid))
                                Dim intJgChildBefor As Integer
                                ' The element's solid is created and then copied. The copy,
                                ' intJgId, stays untouched as the base for per-element
                                ' differences, while intJgChildBefor is reduced step by step.
                                intJgChildBefor = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, element2)

                                intJgId = rvtEWDraw.CopyEntity(intJgChildBefor)

                                Dim locationCenter As XYZ = XYZ.Zero
                                ' Labels go at the midpoint of a location curve (normalised
                                ' parameter 0.5) or at the bounding-box centre for point-located
                                ' elements. Other location kinds keep XYZ.Zero.
                                If TypeOf element2.Location Is LocationCurve Then
                                    Dim autoCenter1 As Curve = (CType(element2.Location, LocationCurve)).Curve
                                    locationCenter = autoCenter1.Evaluate(0.5, True)
                                ElseIf TypeOf element2.Location Is LocationPoint Then
                                    ' For model elements OwnerViewId is invalid, GetElement
                                    ' returns Nothing, and BoundingBox(Nothing) gives the model
                                    ' bounding box.
                                    Dim bbxyzBoundCenter As BoundingBoxXYZ = element2.BoundingBox(m_doc.GetElement(element2.OwnerViewId))
                                    locationCenter = (bbxyzBoundCenter.Max + bbxyzBoundCenter.Min) / 2
                                End If


                                rvtEWDraw.SetEntityColor(intJgChildBefor, 330)
                                rvtEWDraw.SetEntityTransparency(intJgChildBefor, 0.4)
                                ' Revit coordinates are in feet, so multiplying by 304.8 converts
                                ' them to millimetres for the text position.
                                Dim intJgText As Integer = rvtEWDraw.DrawText(element2.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element2.Name.ToString, locationCenter.X * 304.8, locationCenter.Y * 304.8, locationCenter.Z * 304.8)

                                rvtEWDraw.SetEntityColor(intJgText, 230)

                                ' Only the first drawn record creates the root node, whose text
                                ' uses that record's element and position. Every later record
                                ' attaches beneath it.
                                If ParentNode Is Nothing Then
                                    ParentNode = New TreeNode


                                    Dim temtextDes As String = ""
                                    temtextDes = element2.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element2.Name.ToString & " " & mh.position
                                    ParentNode.Text = temtextDes
                                    ParentNode.Tag = mycolGjParent
                                    rvtEWDraw.s_axDrawFrm.tvData.Nodes.Add(ParentNode)

                                End If

                                Dim RcdNd As TreeNode = Nothing
                                ' Each record gets its own node named after the queried name, plus
                                ' a 扣减区域 child whose tag receives the fully reduced solid.
                                Dim RcdNdBoolean As New TreeNode
                                Dim unionContent As Collection = New Collection
                                Dim unionContentDeduct As Collection = New Collection
                                If Not ParentNode Is Nothing Then
                                    RcdNd = New TreeNode
                                    RcdNd.Tag = unionContent
                                    RcdNd.Text = name
                                    ParentNode.Nodes.Add(RcdNd)


                                    RcdNdBoolean.Tag = unionContentDeduct
                                    RcdNdBoolean.Text = "扣减区域"
                                    RcdNd.Nodes.Add(RcdNdBoolean)

                                End If


                                Dim classType As String = RevitLib.RevitDBOClass.GetProperValue(element2, m_doc, ComponentType)

                                ' The component's type and the record's name select the deduction
                                ' rules, and cltOfIntersect limits which elements they apply to.
                                Dim curCol As Collection = GetDedectionsCheckContent(cltOfIntersect, classType, name)


                                If Not curCol Is Nothing AndAlso curCol.Count > 0 Then

                                    For Each ccontent As CheckContent In curCol
                                        If Not ccontent.id Is Nothing AndAlso ccontent.id.Length > 0 Then
                                            ' Drops the trailing semicolon before splitting.
                                            ' Example: "101;205;" becomes "101;205" and splits
                                            ' into two ids.
                                            Dim strAryId() As String = ccontent.id.Substring(0, ccontent.id.Length - 1).Split(";"c)
                                            If Not strAryId Is Nothing AndAlso strAryId.Length > 0 Then
                                                Dim dedType As TreeNode = Nothing
                                                Dim dedTypeContent As Collection = New Collection
                                                If Not RcdNd Is Nothing Then
                                                    dedType = New TreeNode
                                                    dedType.Text = ccontent.name
                                                    dedType.Tag = dedTypeContent
                                                    RcdNd.Nodes.Add(dedType)
                                                End If

                                                For Each strId As String In strAryId
                                                    Dim ae As Element = m_doc.GetElement(New ElementId(CInt(strId)))
                                                    Dim locationCenter1 As XYZ = XYZ.Zero
                                                    Dim bbxyzBoundCenter As BoundingBoxXYZ = ae.BoundingBox(m_doc.GetElement(ae.OwnerViewId))
                                                    locationCenter1 = (bbxyzBoundCenter.Max + bbxyzBoundCenter.Min) / 2

                                                    ' Each deduction element is drawn as its own solid
                                                    ' and then copied. The copy is what the collections
                                                    ' and tree reference, while proIntNum serves as the
                                                    ' cutting solid in the booleans.
                                                    Dim proIntNum As Integer = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, ae)
                                                    Dim rvcCopyPro As Integer = 0
                                                    rvcCopyPro = rvtEWDraw.CopyEntity(proIntNum)


                                                    ' The first time a copied entity appears, its label
                                                    ' and centre are registered in the root map.
                                                    If Not mycolGjParent.Contains(rvcCopyPro.ToString) Then
                                                        Dim colItemContent As New Collection

                                                        colItemContent.Add(ae.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & ae.Name.ToString)
                                                        colItemContent.Add(locationCenter1)
                                                        mycolGjParent.Add(colItemContent, rvcCopyPro.ToString)
                                                    End If
                                                    If Not dedTypeContent.Contains(rvcCopyPro.ToString) Then
                                                        dedTypeContent.Add(rvcCopyPro, rvcCopyPro.ToString)
                                                    End If

                                                    If Not unionContent.Contains(rvcCopyPro.ToString) Then
                                                        unionContent.Add(rvcCopyPro, rvcCopyPro.ToString)
                                                    End If
                                                    If Not dedType Is Nothing Then
                                                        Dim cilpChild As TreeNode = New TreeNode

                                                        Dim dedCtent As Collection = New Collection
                                                        If Not dedCtent.Contains(rvcCopyPro.ToString) Then
                                                            dedCtent.Add(rvcCopyPro, rvcCopyPro.ToString)
                                                        End If
                                                        ' A fresh copy of the base solid is cut by this one
                                                        ' element, so each child node shows the component
                                                        ' minus just that element, independent of the other
                                                        ' deductions.
                                                        Dim int_after As Integer = rvtEWDraw.ExcuteDifferenceBoolean(rvtEWDraw.CopyEntity(intJgId), proIntNum)
                                                        If Not dedCtent.Contains(int_after.ToString) Then
                                                            dedCtent.Add(int_after, int_after.ToString)
                                                        End If
                                                        If Not mycolGjParent.Contains(int_after.ToString) Then

                                                            Dim colItemDedContent As New Collection
                                                            colItemDedContent.Add(element2.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element2.Name.ToString)
                                                            colItemDedContent.Add(locationCenter)
                                                            mycolGjParent.Add(colItemDedContent, int_after.ToString)
                                                        End If


                                                        cilpChild.Tag = dedCtent
                                                        cilpChild.Text = ae.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & _
                                                        "：" & ae.Name.ToString
                                                        dedType.Nodes.Add(cilpChild)
                                                    End If
                                                    ' The running solid is cut by every deduction
                                                    ' element in turn, and the returned id replaces the
                                                    ' previous one. After the loop it represents the
                                                    ' component minus all listed elements.
                                                    intJgChildBefor = rvtEWDraw.ExcuteDifferenceBoolean1(intJgChildBefor, proIntNum)

                                                    rvtEWDraw.SetEntityColor(rvcCopyPro, 360)
                                                    rvtEWDraw.SetEntityTransparency(rvcCopyPro, 0.8)
                                                    Dim rvtProText As Integer = rvtEWDraw.DrawText(ae.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & _
                                                   "：" & ae.Name.ToString, locationCenter1.X * 304.8, locationCenter1.Y * 304.8, locationCenter1.Z * 304.8)

                                                    rvtEWDraw.SetEntityColor(rvtProText, 230)


                                                Next
                                                ' The fully reduced solid is added to the type node,
                                                ' the 扣减区域 node and the record node, and registered
                                                ' in the root map with the component's label and
                                                ' centre.
                                                If Not dedTypeContent.Contains(intJgChildBefor.ToString) Then
                                                    dedTypeContent.Add(intJgChildBefor, intJgChildBefor.ToString)
                                                End If
                                                If Not unionContentDeduct.Contains(intJgChildBefor.ToString) Then
                                                    unionContentDeduct.Add(intJgChildBefor, intJgChildBefor.ToString)
                                                End If
                                                If Not unionContent.Contains(intJgChildBefor.ToString) Then
                                                    unionContent.Add(intJgChildBefor, intJgChildBefor.ToString)
                                                End If

                                                If Not mycolGjParent.Contains(intJgChildBefor.ToString) Then
                                                    Dim colItemDedContent As New Collection
                                                    colItemDedContent.Add(element2.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element2.Name.ToString)
                                                    colItemDedContent.Add(locationCenter)
                                                    mycolGjParent.Add(colItemDedContent, intJgChildBefor.ToString)
                                                End If
                                                ' View and zoom are reset after each deduction type
                                                ' so that the whole scene stays in view.
                                                rvtEWDraw.SetViewCondition(7)
                                                rvtEWDraw.ZoomAll()

                                            End If
                                        End If
                                    Next

                                End If
                                rvtEWDraw.s_axDrawFrm.tvData.ExpandAll()
                            End If
                        End If
                    End If
                Next
            Next
        Next


        MarqueeProgress.close()
        rvtEWDraw.s_axDrawFrm.TopMost = True
        ' ShowDialog blocks until the drawing window closes; TopMost keeps the window above Revit
        ' meanwhile.
        rvtEWDraw.s_axDrawFrm.ShowDialog()

    End Sub
    ''' <summary>
    ''' Non-modal 3D check that draws each record's check host, the add-content faces and the listed
    ''' deduction elements as coloured translucent solids with labels. Tree nodes are tagged with
    ''' lists of entity ids. An exception inside the loop closes the progress marquee and is
    ''' reported through Prompt with the element processed last.
    ''' </summary>
    Private Sub Check3(ByVal SingleResult As Collection, ByVal isZdy As Boolean, ByVal isQdOrDe As Boolean)

        If Not SingleResult Is Nothing Then
            Dim ParentNode As TreeNode = Nothing
            '存储尺寸和体ID
            Dim dicSolidDim As Dictionary(Of Integer, Collection) = New Dictionary(Of Integer, Collection)
            ' It reuses the rvtEWDraw field. A first call, or any call after the window was
            ' closed, gets a fresh drawing; a window that is still visible makes the call return
            ' without drawing.
            If rvtEWDraw Is Nothing Then
                rvtEWDraw = New RevitEWDrawConversionLib.RevitEWDrawConversion()
            ElseIf rvtEWDraw.s_axDrawFrm.Visible = True Then
                Return
            Else
                rvtEWDraw = New RevitEWDrawConversionLib.RevitEWDrawConversion()
            End If

            MarqueeProgress.Start()
            MarqueeProgress.SetTipInfo("请稍后 正在加载转图数据")
            Dim element1 As Element = Nothing

            Try
                For Each mwh In SingleResult
                    Dim mh As Collection = Nothing
                    For Each mh In mwh
                        For Each m_singleCount As CptLib.CountRecClass In mh
                            Dim m_ds As DataSet = Nothing
                            Dim strSql2 As String = ""


                            ' Name source: without isZdy it reads 项目. With isZdy and isQdOrDe it
                            ' reads 项目自定义; with isZdy alone it reads 体名称 from 体自定义. Both custom
                            ' queries alias their column to 名称.
                            If isZdy Then
                                If isQdOrDe Then
                                    strSql2 = "select 项目名称 as 名称 from 项目自定义 where id=?1"
                                Else
                                    strSql2 = "select 体名称 as 名称 from 体自定义 where id=?1"
                                End If

                            Else
                                strSql2 = "select 名称 from 项目 where id=?1"
                            End If

                            g_db.SqlParameters.Clear()

                            Dim name As String = ""
                            g_db.SqlParameters.Add(m_singleCount.pid)
                            If g_db.QueryInterfacePara(strSql2, m_ds, "") Then
                                If m_ds.Tables(0).Rows.Count <> 0 Then
                                    If m_ds.Tables(0).Rows(0).Item("名称") IsNot Nothing AndAlso Not IsDBNull(m_ds.Tables(0).Rows(0).Item("名称")) Then
                                        name = m_ds.Tables(0).Rows(0).Item("名称")
                                    End If
                                    If Not IsDBNull(m_singleCount.fid) AndAlso m_singleCount.fid <> 0 Then
                                        element1 = m_doc.GetElement(New ElementId(m_singleCount.fid))
                                        '宿主，物理体的ID
                                        Dim OriginalCheckHostId As Integer = 0
                                        Dim ListCheckHostId As List(Of Integer) = New List(Of Integer)
                                        Dim locationPtOfElement As XYZ = XYZ.Zero

                                        ' checkHost decides what represents the host. Nothing or a
                                        ' List(Of Curve) draws element1's own solid, with curves
                                        ' drawn in addition. An Element draws that element, a
                                        ' Solid is rebuilt from its faces, and a single Face gives
                                        ' one id. FaceArray, List(Of Face) or Collection produce a
                                        ' list of face ids and leave OriginalCheckHostId at 0.
                                        If m_singleCount.checkHost Is Nothing Then
                                            OriginalCheckHostId = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, element1)
                                        Else
                                            If TypeOf m_singleCount.checkHost Is Element Then
                                                OriginalCheckHostId = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, DirectCast(m_singleCount.checkHost, Element))
                                            ElseIf TypeOf m_singleCount.checkHost Is Solid Then
                                                OriginalCheckHostId = rvtEWDraw.CreateSolidByAllFaces(DirectCast(m_singleCount.checkHost, Solid))
                                            ElseIf TypeOf m_singleCount.checkHost Is FaceArray Then
                                                ListCheckHostId = rvtEWDraw.CreateFace(DirectCast(m_singleCount.checkHost, FaceArray))
                                            ElseIf TypeOf m_singleCount.checkHost Is List(Of Face) Then
                                                ListCheckHostId = rvtEWDraw.CreateFace(DirectCast(m_singleCount.checkHost, List(Of Face)))
                                            ElseIf TypeOf m_singleCount.checkHost Is Collection Then
                                                ListCheckHostId = rvtEWDraw.CreateFace(DirectCast(m_singleCount.checkHost, Collection))
                                            ElseIf TypeOf m_singleCount.checkHost Is List(Of Curve) Then
                                                OriginalCheckHostId = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, element1)
                                                ListCheckHostId = rvtEWDraw.CreateCurve(DirectCast(m_singleCount.checkHost, List(Of Curve)))
                                            ElseIf TypeOf m_singleCount.checkHost Is Face Then
                                                OriginalCheckHostId = rvtEWDraw.CreateFace(DirectCast(m_singleCount.checkHost, Face))
                                            End If
                                        End If

                                        ' Non-curve elements take the bounding-box centre shifted
                                        ' by the origin of the box transform.
                                        If TypeOf element1.Location Is LocationCurve Then
                                            Dim autoCenter1 As Curve = (CType(element1.Location, LocationCurve)).Curve
                                            locationPtOfElement = autoCenter1.Evaluate(0.5, True)
                                        Else
                                            Dim bbxyzBoundCenter As BoundingBoxXYZ = element1.BoundingBox(m_doc.GetElement(element1.OwnerViewId))
                                            locationPtOfElement = (bbxyzBoundCenter.Max + bbxyzBoundCenter.Min) / 2 + bbxyzBoundCenter.Transform.Origin
                                        End If

                                        rvtEWDraw.SetEntityColor(OriginalCheckHostId, 203)
                                        rvtEWDraw.SetEntityTransparency(OriginalCheckHostId, 0.4)

                                        ' When the host came as a face list, each face is coloured
                                        ' and the first face id becomes the host id for the map
                                        ' and node tags. If that list is empty too,
                                        ' ListCheckHostId(0) throws and the Catch reports it.
                                        If OriginalCheckHostId = 0 Then
                                            For Each nId In ListCheckHostId
                                                rvtEWDraw.SetEntityColor(nId, 203)
                                                rvtEWDraw.SetEntityTransparency(nId, 0.4)
                                            Next
                                            OriginalCheckHostId = ListCheckHostId(0)
                                        End If

                                        Dim intElemText As Integer = rvtEWDraw.DrawText(element1.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element1.Name.ToString, locationPtOfElement.X * 304.8, locationPtOfElement.Y * 304.8, locationPtOfElement.Z * 304.8)

                                        rvtEWDraw.SetEntityColor(intElemText, 230)


                                        ' dicSolidDim maps each drawn solid id to its label and
                                        ' centre. ContainsKey avoids the duplicate-key exception
                                        ' from Dictionary.Add when records share a host solid.
                                        If Not dicSolidDim.ContainsKey(OriginalCheckHostId) Then
                                            Dim checkCTNET As New Collection
                                            checkCTNET.Add(element1.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element1.Name.ToString)
                                            checkCTNET.Add(locationPtOfElement)
                                            dicSolidDim.Add(OriginalCheckHostId, checkCTNET)
                                        End If


                                        If ParentNode Is Nothing Then
                                            ParentNode = New TreeNode
                                            Dim temtextDes As String = ""
                                            temtextDes = element1.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & element1.Name.ToString & " " & m_singleCount.position
                                            ParentNode.Text = temtextDes
                                            ParentNode.Tag = dicSolidDim
                                            rvtEWDraw.s_axDrawFrm.tvData.Nodes.Add(ParentNode)
                                        End If

                                        ' The record node's tag collects every id drawn for the
                                        ' record as it is created: host, faces, add-content ids
                                        ' and deduction solids. The 扣减区域 child's tag holds the
                                        ' host ids only.
                                        Dim RcdNd As New TreeNode
                                        Dim RcdNdBoolean As New TreeNode
                                        Dim unionContent As New List(Of Integer)
                                        Dim unionContentDeduct As New List(Of Integer)
                                        unionContent.Add(OriginalCheckHostId)
                                        unionContent.AddRange(ListCheckHostId)
                                        unionContentDeduct.Add(OriginalCheckHostId)
                                        unionContentDeduct.AddRange(ListCheckHostId)
                                        RcdNd.Tag = unionContent
                                        RcdNd.Text = name
                                        ParentNode.Nodes.Add(RcdNd)


                                        RcdNdBoolean.Tag = unionContentDeduct
                                        RcdNdBoolean.Text = "扣减区域"
                                        RcdNd.Nodes.Add(RcdNdBoolean)
                                        '获取设置的可放置不可放置的Id list
                                        Dim col3DCheckAddList As Collection = m_singleCount.col3DCheckAddContent
                                        ' Gathers the face ids of every add-content entry. Later
                                        ' deduction tags include them so that the added faces show
                                        ' with each deduction.
                                        Dim listAddId As List(Of Integer) = New List(Of Integer)
                                        If Not col3DCheckAddList Is Nothing AndAlso col3DCheckAddList.Count > 0 Then
                                            For Each checkC As CheckContent In col3DCheckAddList
                                                If Not checkC.obj Is Nothing Then
                                                    Dim listCheckIds As List(Of Integer) = New List(Of Integer)
                                                    ' checkC.obj may be a face list, a Collection or a
                                                    ' single Face. Any other type produces an empty id
                                                    ' list but still gets a tree node.
                                                    If TypeOf checkC.obj Is List(Of Face) Then
                                                        listCheckIds = rvtEWDraw.CreateFace(DirectCast(checkC.obj, List(Of Face)))
                                                    ElseIf TypeOf checkC.obj Is Collection Then
                                                        listCheckIds = rvtEWDraw.CreateFace(DirectCast(checkC.obj, Collection))
                                                    ElseIf TypeOf checkC.obj Is Face Then
                                                        listCheckIds.Add(rvtEWDraw.CreateFace(DirectCast(checkC.obj, Face)))
                                                    End If

                                                    Dim listunionContent As List(Of Integer) = New List(Of Integer)
                                                    Dim RcdCheck As TreeNode = Nothing
                                                    RcdCheck = New TreeNode
                                                    RcdCheck.Text = checkC.name
                                                    RcdCheck.Tag = listunionContent
                                                    RcdNd.Nodes.Add(RcdCheck)
                                                    listunionContent.AddRange(listCheckIds)
                                                    ' Each add-content node is tagged with its own faces
                                                    ' followed by the host ids.
                                                    listunionContent.Add(OriginalCheckHostId)
                                                    listunionContent.AddRange(ListCheckHostId)
                                                    listAddId.AddRange(listCheckIds)
                                                End If
                                            Next
                                        End If

                                        ' Appended after the add-content loop, so the record tag
                                        ' holds the host ids, then the add-content ids, then the
                                        ' deduction ids.
                                        unionContent.AddRange(listAddId)

                                        '获取设置的列出类型Id list
                                        Dim col3DCheckDedList As Collection = m_singleCount.col3DCheckDedContent
                                        If Not col3DCheckDedList Is Nothing AndAlso col3DCheckDedList.Count > 0 Then
                                            For Each ccontent As CheckContent In col3DCheckDedList

                                                If Not ccontent.id Is Nothing AndAlso ccontent.id.Length > 0 Then
                                                    ' Same trailing-semicolon removal and split as in
                                                    ' Check1.
                                                    Dim strAryId() As String = ccontent.id.Substring(0, ccontent.id.Length - 1).Split(";"c)
                                                    If Not strAryId Is Nothing AndAlso strAryId.Length > 0 Then
                                                        Dim dedType As TreeNode = Nothing
                                                        Dim dedTypeContent As New List(Of Integer)
                                                        ' Type tags start with the host and add-content ids
                                                        ' and gain each element solid in the loop, so a type
                                                        ' node covers the host together with all of its
                                                        ' listed elements.
                                                        dedTypeContent.Add(OriginalCheckHostId)
                                                        dedTypeContent.AddRange(ListCheckHostId)
                                                        dedTypeContent.AddRange(listAddId)

                                                        If Not RcdNd Is Nothing Then

                                                            dedType = New TreeNode
                                                            dedType.Text = ccontent.name
                                                            dedType.Tag = dedTypeContent
                                                            RcdNd.Nodes.Add(dedType)
                                                        End If

                                                        For Each strId As String In strAryId
                                                            If CInt(strId) < 1 Then
                                                                '不绘制梁柱用户创建的LOD等图形
                                                                Continue For
                                                            End If
                                                            Dim elem As Element = m_doc.GetElement(New ElementId(CInt(strId)))
                                                            Dim locationCenterDed As XYZ = XYZ.Zero
                                                            Dim bbxyzBoundCenter As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                                                            locationCenterDed = (bbxyzBoundCenter.Max + bbxyzBoundCenter.Min) / 2

                                                            ' No boolean subtraction happens here: each listed
                                                            ' element is drawn as a separate translucent solid
                                                            ' beside the host.
                                                            Dim dedElemId As Integer = CreationClass.CreateElementSolidInEWDraw(m_doc, rvtEWDraw, elem)

                                                            If Not dicSolidDim.ContainsKey(dedElemId) Then
                                                                Dim checkCTNET As New Collection
                                                                checkCTNET.Add(elem.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & elem.Name.ToString)
                                                                checkCTNET.Add(locationCenterDed)
                                                                dicSolidDim.Add(dedElemId, checkCTNET)

                                                            End If
                                                            dedTypeContent.Add(dedElemId)
                                                            unionContent.Add(dedElemId)
                                                            If Not dedType Is Nothing Then
                                                                ' Each element node's tag is the host ids, the
                                                                ' add-content ids and that single element solid.
                                                                Dim RcdShiTi As TreeNode = New TreeNode
                                                                Dim RcdShiTiTag As List(Of Integer) = New List(Of Integer)
                                                                RcdShiTiTag.Add(OriginalCheckHostId)
                                                                RcdShiTiTag.AddRange(ListCheckHostId)
                                                                RcdShiTiTag.AddRange(listAddId)
                                                                RcdShiTiTag.Add(dedElemId)
                                                                RcdShiTi.Tag = RcdShiTiTag
                                                                RcdShiTi.Text = elem.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & elem.Name.ToString
                                                                dedType.Nodes.Add(RcdShiTi)
                                                            End If

                                                            rvtEWDraw.SetEntityColor(dedElemId, 360)
                                                            rvtEWDraw.SetEntityTransparency(dedElemId, 0.8)


                                                            Dim elemDedId As Integer = rvtEWDraw.DrawText(elem.Parameter(BuiltInParameter.ELEM_CATEGORY_PARAM_MT).AsValueString & "：" & elem.Name.ToString, locationCenterDed.X * 304.8, locationCenterDed.Y * 304.8, locationCenterDed.Z * 304.8)
                                                            rvtEWDraw.SetEntityColor(elemDedId, 230)
                                                        Next
                                                    End If
                                                End If
                                            Next
                                        End If

                                    End If
                                End If
                            End If
                        Next


                        ' Runs once per inner collection, after all of its records, to reset the
                        ' view and zoom and expand the tree.
                        rvtEWDraw.SetViewCondition(7)
                        rvtEWDraw.ZoomAll()
                        rvtEWDraw.s_axDrawFrm.tvData.ExpandAll()

                    Next
                Next


                MarqueeProgress.close()
                rvtEWDraw.s_axDrawFrm.TopMost = True
                ' Show keeps the window non-modal, so later calls can find it visible and return
                ' early.
                rvtEWDraw.s_axDrawFrm.Show()
            Catch ex As Exception
                MarqueeProgress.close()
                ' element1 is the last element fetched, or Nothing if the failure happened before
                ' any element was fetched.
                Call New Prompt().ShowExceptionMessage(element1, ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Selects the result set by tab. Index 0 checks SingleCalcQDDEResult with 项目 names, and index
    ''' 2 checks SingleCalcZDYResult with 项目自定义 names. Every other index, including the initial 1,
    ''' checks SingleCalcZDYQDResult with 体自定义 names.
    ''' </summary>
    Private Sub Check3D(sender As Object, e As System.Windows.RoutedEventArgs)
        If tabControl1.SelectedIndex = 0 Then
            Check3(SingleCalcQDDEResult, False, False)
        ElseIf tabControl1.SelectedIndex = 2 Then
            Check3(SingleCalcZDYResult, True, True)
        Else
            Check3(SingleCalcZDYQDResult, True, False)

        End If
    End Sub

    ''' <summary>
    ''' Each rule panel's collapsed state is inverted separately, so the three stay in step only
    ''' while they start out in the same state.
    ''' </summary>
    Private Sub btnShowCalcRule_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnShowCalcRule.Click
        singleQDDECalcCtrl.SplitContainer3.Panel2Collapsed = Not singleQDDECalcCtrl.SplitContainer3.Panel2Collapsed
        singleZDYCalcCtrl.SplitContainer3.Panel2Collapsed = Not singleZDYCalcCtrl.SplitContainer3.Panel2Collapsed
        singleZDYQDCalcCtrl.SplitContainer3.Panel2Collapsed = Not singleZDYQDCalcCtrl.SplitContainer3.Panel2Collapsed

    End Sub

    ''' <summary>
    ''' Entry point for callers outside the page. When isClickSingleCalcCmd is set and the active
    ''' document has a selection, the pane is shown if hidden. Then, if IsExistDockablePane reports
    ''' the pane, the shared external event is raised so that the UpdateCalcResult handler runs
    ''' later in Revit's API context.
    ''' </summary>
    Public Shared Sub UpdateCalcResultData(ByVal app As UIApplication, ByVal doc As Document, ByVal calcForm As WPFSingleCalcResult)

        If calcForm Is Nothing Then
            Exit Sub
        End If

        ' GetElementIds is cast to List(Of ElementId) to read Count. AndAlso skips the cast when
        ' isClickSingleCalcCmd is False.
        If (isClickSingleCalcCmd = True AndAlso CType(app.ActiveUIDocument.Selection.GetElementIds(), List(Of ElementId)).Count > 0) Then

            ' The same fixed GUID is used in IsExistDockablePane; both must match for the two
            ' methods to address the same pane.
            Dim uid As New Guid("08d40205-a4fc-4c33-b6a6-1bc43bfca7e4")
            Dim dpid As New DockablePaneId(uid)
            Dim obj As DockablePane = app.GetDockablePane(dpid)
            If obj.IsShown = False Then
                obj.Show()
            End If

        End If




        '判断dockpane是否显示
        If IsExistDockablePane(app) = True Then
            '临时更新单个计算结果的内容，控件。

            m_Event.Raise()

        End If
    End Sub

    ''' <summary>
    ''' Returns False only for a listed version string where GetDockablePane yields Nothing or a
    ''' hidden pane. Any other version string, or any exception from the lookup (swallowed by the
    ''' empty Catch), ends in True.
    ''' </summary>
    Public Shared Function IsExistDockablePane(ByVal application As Autodesk.Revit.UI.UIApplication) As Boolean

        Dim uid As New Guid("08d40205-a4fc-4c33-b6a6-1bc43bfca7e4")
        Dim dpid As New DockablePaneId(uid)

        Try
            Dim strVersionNumber = application.Application.VersionNumber
            Select Case strVersionNumber
                Case "2016", "2017", "2018", "2019", "2020", "2021", "2022", "2023", "2024"
                    Dim sView As Autodesk.Revit.UI.DockablePane = application.GetDockablePane(dpid)
                    If sView Is Nothing Then
                        Return False
                    Else
                        If sView.IsShown = False Then
                            Return False
                        End If
                    End If
            End Select

        Catch ex As Exception

        End Try

        Return True

    End Function
End Class
