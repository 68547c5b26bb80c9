' Handles the report window's printing, sub-tab switching, tree tooltips, jump-to-drawing and
' display-option toggles. The print button checks WELSAVIOLockClass.MyCheck, then chooses a report
' class from the outer TabZong index, and for the grouped tabs from the inner tab control through
' FbReportSelect, CsReportSelect or DORLETOR_ReportSelect. Each report gets a tree, a new
' PrintDocument and a level, and a preview opens only when its Init returns True. Every tree
' shares the single ToolTip1, which hover handlers turn on and move or leave handlers turn off.
' Double-clicking a row passes two integer handles from its columns to cadobj, and the check boxes
' clear load flags before RepaintData rebuilds the visible tab.
Imports CadLib
Imports Func
Imports System.Linq
Imports System.Data.SqlClient
Partial Public Class ChaKanForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Declared WithEvents so the Handles clauses below can attach to this tree's hover, move,
	''' leave and double-click events.
	''' </summary>
	Friend WithEvents TreeFbDeFormual As System.Windows.Forms.TreeListView
	''' <summary>
	''' One tooltip shared by every tree in the form; each handler changes only its Active flag and
	''' the text bound to a control, so the last tree hovered decides what it shows.
	''' </summary>
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents TreeFBde As System.Windows.Forms.TreeListView
	Friend WithEvents TreeCSDe As System.Windows.Forms.TreeListView
	Friend WithEvents TreeZsFormula As System.Windows.Forms.TreeListView
	Friend WithEvents TreeListViewMCD As System.Windows.Forms.TreeListView

	''' <summary>
	''' Print entry point: TabZong.SelectedIndex selects the report family; an index outside 0 to 5
	''' does nothing, and all three selectors are called with False so the level always comes from
	''' GetLevel.
	''' </summary>
	Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles BtnOpen.Click
		' When MyCheck returns False a message box is shown and the handler exits before any
		' report is built.
		If Not WELSAVIOLockClass.MyCheck() Then
			MsgBox("识别不到正式版狗！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示信息")
			Exit Sub
		End If

		' A fresh PrintDocument per click, so no page settings carry over from an earlier preview.
		Dim pd As New Printing.PrintDocument
		If TabZong.SelectedIndex = 0 Then
			Dim level As Integer = 0
			' GetLevel reads the depth to print from the tree itself; the report's Init receives
			' it unchanged.
			level = GetLevel(TreeGJFormula)
			Dim rpGj As New GjReportView
			' PreviewPrint runs only when init returns True, so a report that cannot initialise
			' produces no preview.
			If rpGj.init(TreeGJFormula, pd, level) Then
				rpGj.PreviewPrint()
			End If
		ElseIf TabZong.SelectedIndex = 1 Then
			FbReportSelect(False)
		ElseIf TabZong.SelectedIndex = 2 Then
			CsReportSelect(False)
		ElseIf TabZong.SelectedIndex = 3 Then
			' The tab at index 3 holds its own inner tab control, so the choice of report is
			' passed on to DORLETOR_ReportSelect.
			DORLETOR_ReportSelect(False)
		ElseIf TabZong.SelectedIndex = 4 Then
			Dim level As Integer = 0
			level = GetLevel(TreeZsFormula)
			' Tabs 4 and 5 both use ZsReport; only the tree passed to init differs, TreeZsFormula
			' here and TreeListViewMCD below.
			Dim rpGj As New ZsReport
			If rpGj.init(TreeZsFormula, pd, level) Then
				rpGj.PreviewPrint()
			End If
		ElseIf TabZong.SelectedIndex = 5 Then
			Dim level As Integer = 0
			level = GetLevel(TreeListViewMCD)
			Dim rpGj As New ZsReport
			If rpGj.init(TreeListViewMCD, pd, level) Then
				rpGj.PreviewPrint()
			End If
		End If

	End Sub
#Region "打印方法"

	''' <summary>
	''' Prints the sub-tab selected in TabFbFormula; bn True forces level 5 in place of the value
	''' GetLevel would read from the tree.
	''' </summary>
	Private Sub FbReportSelect(ByVal bn As Boolean)
		Dim pd As New Printing.PrintDocument
		Dim level As Integer = 0
		' These are separate If blocks, not ElseIf, but SelectedIndex holds one value, so at most
		' one report is built per call.
		If TabFbFormula.SelectedIndex = 0 Then
			If bn Then
				' The fixed 5 is used without reading the tree at all; every caller shown in this
				' file passes False, so this branch is not reached from here.
				level = 5
			Else
				level = GetLevel(TreeFbQdFormula)
			End If
			Dim rpfbqd As New FbQdReport
			If rpfbqd.init(TreeFbQdFormula, pd, level) Then
				rpfbqd.PreviewPrint()
			End If
		End If
		' Index 1 prints with FbQdDeReport from TreeFbDeFormual, using the same bn rule for the
		' level.
		If TabFbFormula.SelectedIndex = 1 Then
			Dim rp As New FbQdDeReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeFbDeFormual)
			End If
			If rp.Init(TreeFbDeFormual, pd, level) Then
				rp.PreviewPrint()
			End If
		End If
		' Index 2 prints with FbDeJJReport from TreeDEJJ; an index beyond 2 leaves the method with
		' nothing printed.
		If TabFbFormula.SelectedIndex = 2 Then
			Dim rp As New FbDeJJReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeDEJJ)
			End If
			If rp.Init(TreeDEJJ, pd, level) Then
				rp.PreviewPrint()
			End If
		End If
	End Sub

	''' <summary>
	''' Same pattern for TabControCuos: one report class and tree per sub-tab index 0 to 2, level 5
	''' when bn is True, else GetLevel.
	''' </summary>
	Private Sub CsReportSelect(ByVal bn As Boolean)
		Dim pd As New Printing.PrintDocument
		Dim level As Integer = 0
		If TabControCuos.SelectedIndex = 0 Then
			Dim rpCsqD As New CsQdReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCsqd)
			End If
			If rpCsqD.Init(TreeCsqd, pd, level) Then
				rpCsqD.PreviewPrint()
			End If

		ElseIf TabControCuos.SelectedIndex = 1 Then
			Dim rpCsqd As New CsQdDeReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCSqdde)
			End If
			If rpCsqd.Init(TreeCSqdde, pd, level) Then
				rpCsqd.PreviewPrint()
			End If

		ElseIf TabControCuos.SelectedIndex = 2 Then
			Dim rp As New CsDeJJReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCSJJ)
			End If
			If rp.Init(TreeCSJJ, pd, level) Then
				rp.PreviewPrint()
			End If
		End If
	End Sub


	''' <summary>
	''' Maps the six sub-tabs of TabDORLETOR to reports; indexes 0 and 2 both use FbQdResultReport,
	''' and 1 and 3 both use FbQdDeResultReport, each with a different tree.
	''' </summary>
	Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
		Dim pd As New Printing.PrintDocument
		Dim level As Integer = 0
		If TabDORLETOR.SelectedIndex = 0 Then
			Dim rpqd As New FbQdResultReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeqdResult)
			End If
			If rpqd.Init(TreeqdResult, pd, level) Then
				rpqd.PreviewPrint()
			End If
		ElseIf TabDORLETOR.SelectedIndex = 1 Then
			Dim rpqdde As New FbQdDeResultReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeQdDeResult)
			End If
			If rpqdde.Init(TreeQdDeResult, pd, level) Then
				rpqdde.PreviewPrint()
			End If
		ElseIf TabDORLETOR.SelectedIndex = 2 Then
			' Same class as index 0, fed TreeCSQdResult; the report layout is shared and only the
			' rows change.
			Dim rpccsqd As New FbQdResultReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCSQdResult)
			End If
			If rpccsqd.Init(TreeCSQdResult, pd, level) Then
				rpccsqd.PreviewPrint()
			End If
		ElseIf TabDORLETOR.SelectedIndex = 3 Then
			Dim rpqdde As New FbQdDeResultReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCSQdDeResults)
			End If
			If rpqdde.Init(TreeCSQdDeResults, pd, level) Then
				rpqdde.PreviewPrint()
			End If
		ElseIf TabDORLETOR.SelectedIndex = 4 Then
			' Indexes 4 and 5 use their own classes, DORLETORFbDeReport and DORLETORCsDeReport,
			' with TreeFBde and TreeCSDe.
			Dim rp As New DORLETORFbDeReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeFBde)
			End If
			If rp.Init(TreeFBde, pd, level) Then
				rp.PreviewPrint()
			End If
		ElseIf TabDORLETOR.SelectedIndex = 5 Then
			Dim rp As New DORLETORCsDeReport
			If bn Then
				level = 5
			Else
				level = GetLevel(TreeCSDe)
			End If
			If rp.Init(TreeCSDe, pd, level) Then
				rp.PreviewPrint()
			End If
		End If
	End Sub
#End Region

#Region "分布分项"

	''' <summary>
	''' These buttons only switch the inner sub-tab; what FbReportSelect prints next follows from
	''' the index they set.
	''' </summary>
	Private Sub BtnFbQd_Click(sender As System.Object, e As System.EventArgs) Handles BtnFBQd.Click
		TabFbFormula.SelectedIndex = 0
	End Sub

	Private Sub BtnFbQdDe_Click(sender As System.Object, e As System.EventArgs) Handles BtnFbQdDe.Click
		TabFbFormula.SelectedIndex = 1
	End Sub

	Private Sub BtnDeJJ_Click(sender As System.Object, e As System.EventArgs) Handles BtnDeJJ.Click
		TabFbFormula.SelectedIndex = 2
	End Sub

#End Region

#Region "措施项目"

	''' <summary>
	''' Same role for TabControCuos, whose index later decides which report CsReportSelect builds.
	''' </summary>
	Private Sub BtnCsQd_Click(sender As System.Object, e As System.EventArgs) Handles BtnCsQd.Click
		TabControCuos.SelectedIndex = 0
	End Sub

	Private Sub BtnCsQdDe_Click(sender As System.Object, e As System.EventArgs) Handles BtnCsQdDe.Click
		TabControCuos.SelectedIndex = 1
	End Sub

	Private Sub BTnCsDeJJ_Click(sender As System.Object, e As System.EventArgs) Handles BTnCsDeJJ.Click
		TabControCuos.SelectedIndex = 2
	End Sub
#End Region

#Region "工程量"

	''' <summary>
	''' Index 0 to 5 of TabDORLETOR, matching the six branches of DORLETOR_ReportSelect.
	''' </summary>
	Private Sub BtnFbQdDORLETOR_Click(sender As System.Object, e As System.EventArgs) Handles BtnFbQdDORLETOR.Click
		TabDORLETOR.SelectedIndex = 0
	End Sub

	Private Sub BtnFbQdDeDORLETOR_Click(sender As System.Object, e As System.EventArgs) Handles BtnFbQdDeDORLETOR.Click
		TabDORLETOR.SelectedIndex = 1
	End Sub

	Private Sub BtnCsQdDORLETOR_Click(sender As System.Object, e As System.EventArgs) Handles BtnCsQdDORLETOR.Click
		TabDORLETOR.SelectedIndex = 2

	End Sub

	Private Sub BtnCsQdDeDORLETOR_Click(sender As System.Object, e As System.EventArgs) Handles BtnCsQdDeDORLETOR.Click
		TabDORLETOR.SelectedIndex = 3
	End Sub

	Private Sub Btnfbde_Click(sender As System.Object, e As System.EventArgs) Handles Btnfbde.Click
		TabDORLETOR.SelectedIndex = 4
	End Sub

	''' <summary>
	''' Despite its generic name, this is bound to Btncsde and selects index 5.
	''' </summary>
	Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Btncsde.Click
		TabDORLETOR.SelectedIndex = 5
	End Sub

#End Region


	Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
		Me.Close()
	End Sub

	''' <summary>
	''' On this tree the tooltip appears only for level-0 items, unlike the other trees, which use
	''' level 1; the text shown is the item's second column.
	''' </summary>
	Private Sub TreeGJFormula_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeGJFormula.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)

		If currItem.Level = 0 Then
			ToolTip1.Active = True
			' SetToolTip binds the text to the whole tree control rather than to the item, so it
			' stays until another hover replaces it or Active goes False.
			ToolTip1.SetToolTip(Me.TreeGJFormula, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If

	End Sub

	''' <summary>
	''' GetItemAt returns Nothing over empty space below or beside the rows, and the tooltip is
	''' hidden there so it does not linger from the last item.
	''' </summary>
	Private Sub TreeGJFormula_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeGJFormula.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeGJFormula.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub

	''' <summary>
	''' Leaving the control hides the shared tooltip so it does not show over other parts of the
	''' form.
	''' </summary>
	Private Sub TreeGJFormula_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeGJFormula.MouseLeave
		ToolTip1.Active = False
	End Sub

	''' <summary>
	''' Level-1 rows show their second column as a tooltip, and every other level turns the shared
	''' tooltip off.
	''' </summary>
	Private Sub TreeFbQdFormula_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeFbQdFormula.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			' w and h take the item position but are not read again in this handler.
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeFbQdFormula, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeFbQdFormula_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeFbQdFormula.MouseLeave
		ToolTip1.Active = False
	End Sub

	Private Sub TreeFbQdFormula_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeFbQdFormula.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeFbQdFormula.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If

	End Sub


	''' <summary>
	''' Same level-1 tooltip rule as TreeFbQdFormula, applied to TreeFbDeFormual.
	''' </summary>
	Private Sub TreeFbDeFormual_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeFbDeFormual.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeFbDeFormual, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeFbDeFormual_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeFbDeFormual.MouseLeave
		ToolTip1.Active = False
	End Sub

	Private Sub TreeFbDeFormual_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeFbDeFormual.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeFbDeFormual.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub

	''' <summary>
	''' Same level-1 tooltip rule for TreeDEJJ; the MouseMove and MouseLeave handlers below hide it.
	''' </summary>
	Private Sub TreeDEJJ_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeDEJJ.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeDEJJ, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeDEJJ_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeDEJJ.MouseMove

		Dim location As New Point
		location = e.Location
		If Me.TreeDEJJ.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If

	End Sub
	Private Sub TreeDEJJ_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeDEJJ.MouseLeave
		ToolTip1.Active = False
	End Sub

	''' <summary>
	''' Level-1 hover tooltip for TreeCsqd, sharing ToolTip1 with every other tree.
	''' </summary>
	Private Sub TreeCsqd_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeCsqd.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeCsqd, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeCsqd_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeCsqd.MouseLeave
		ToolTip1.Active = False
	End Sub

	Private Sub TreeCsqd_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeCsqd.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeCsqd.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub

	''' <summary>
	''' Level-1 hover tooltip for TreeCSqdde, same pattern as the other trees.
	''' </summary>
	Private Sub TreeCSqdde_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeCSqdde.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeCSqdde, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeCSqdde_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeCSqdde.MouseLeave
		ToolTip1.Active = False
	End Sub

	Private Sub TreeCSqdde_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeCSqdde.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeCSqdde.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub

	''' <summary>
	''' Level-1 hover tooltip for TreeCSJJ, same pattern as the other trees.
	''' </summary>
	Private Sub TreeCSJJ_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeCSJJ.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeCSJJ, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeCSJJ_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeCSJJ.MouseLeave
		ToolTip1.Active = False
	End Sub

	Private Sub TreeCSJJ_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeCSJJ.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeCSJJ.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub


	Private Sub TreeZsFormula_MouseLeave(sender As Object, e As System.EventArgs) Handles TreeZsFormula.MouseLeave
		ToolTip1.Active = False
	End Sub

	''' <summary>
	''' Hit-testing here and the tooltip binding in the hover handler below both use TreeCSJJ, not
	''' TreeZsFormula.
	''' </summary>
	Private Sub TreeZsFormula_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeZsFormula.MouseMove
		Dim location As New Point
		location = e.Location
		If Me.TreeCSJJ.GetItemAt(location) Is Nothing Then
			ToolTip1.Active = False
		End If
	End Sub

	Private Sub TreeZsFormula_ItemMouseHover(sender As Object, e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles TreeZsFormula.ItemMouseHover
		Dim currItem As TreeListViewItem = DirectCast(e.Item, TreeListViewItem)
		If currItem.Level = 1 Then
			Dim w As Integer = e.Item.Position.X
			Dim h As Integer = e.Item.Position.Y
			ToolTip1.Active = True
			ToolTip1.SetToolTip(Me.TreeCSJJ, currItem.SubItems(1).Text)
		Else
			ToolTip1.Active = False
		End If
	End Sub

	''' <summary>
	''' Jumps from a selected row to its drawing object: the row must have exactly 7 columns, with
	''' columns 5 and 6 holding nonzero integers.
	''' </summary>
	Private Sub TreeGJFormula_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeGJFormula.DoubleClick
		If TreeGJFormula.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		' Rows with any other column count are ignored, so group or header rows built with fewer
		' columns never reach the handle parsing.
		If TreeGJFormula.SelectedItems(0).SubItems.Count <> 7 Then
			Exit Sub
		End If
		Dim Handle As Integer
		Dim EntHandle As Integer = 0
		Handle = 0
		Dim x, y, Angle As Double
		' Blank or "0" in either column stops here; for example "12" and "0" exits on the column 6
		' check, and nothing is located.
		If Trim(TreeGJFormula.SelectedItems(0).SubItems(5).Text) = "" Then Exit Sub
		If Trim(TreeGJFormula.SelectedItems(0).SubItems(5).Text) = "0" Then Exit Sub
		If Trim(TreeGJFormula.SelectedItems(0).SubItems(6).Text) = "" Then Exit Sub
		If Trim(TreeGJFormula.SelectedItems(0).SubItems(6).Text) = "0" Then Exit Sub
		' CInt throws on non-numeric text such as "A1", because the checks above reject only blank
		' and "0".
		Handle = CInt(TreeGJFormula.SelectedItems(0).SubItems(5).Text)
		EntHandle = CInt(TreeGJFormula.SelectedItems(0).SubItems(6).Text)
		' SetMainForm receives the first handle before cadobj locates the object, so both steps
		' use the same handle value.
		SetMainForm(Handle)
		cadobj.LocateGraphy(Handle, EntHandle)
		x = 0
		y = 0
		Angle = 0
		' x, y and Angle are zeroed just before GetCurView, so anything it does not set stays 0.
		cadobj.GetCurView(x, y, Angle)
		' SetCurView reuses x and y but passes the fixed 0.08 as its third argument, so the Angle
		' value from GetCurView is never used.
		cadobj.SetCurView(x, y, 0.08)
		' The report form is minimized last, after the view has been set.
		Me.WindowState = FormWindowState.Minimized
	End Sub

	''' <summary>
	''' Same seven-column check and handle jump as TreeGJFormula, applied to TreeFbQdFormula.
	''' </summary>
	Private Sub TreeFbQdFormula_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeFbQdFormula.DoubleClick
		If TreeFbQdFormula.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		If TreeFbQdFormula.SelectedItems(0).SubItems.Count <> 7 Then
			Exit Sub
		End If
		Dim Handle As Integer
		Dim EntHandle As Integer = 0
		Handle = 0
		Dim x, y, Angle As Double
		If Trim(TreeFbQdFormula.SelectedItems(0).SubItems(5).Text) = "" Then Exit Sub
		If Trim(TreeFbQdFormula.SelectedItems(0).SubItems(5).Text) = "0" Then Exit Sub
		If Trim(TreeFbQdFormula.SelectedItems(0).SubItems(6).Text) = "" Then Exit Sub
		If Trim(TreeFbQdFormula.SelectedItems(0).SubItems(6).Text) = "0" Then Exit Sub
		Handle = CInt(TreeFbQdFormula.SelectedItems(0).SubItems(5).Text)
		EntHandle = CInt(TreeFbQdFormula.SelectedItems(0).SubItems(6).Text)
		SetMainForm(Handle)
		cadobj.LocateGraphy(Handle, EntHandle)
		x = 0
		y = 0
		Angle = 0
		cadobj.GetCurView(x, y, Angle)
		cadobj.SetCurView(x, y, 0.08)
		Me.WindowState = FormWindowState.Minimized
	End Sub


	''' <summary>
	''' Same handle jump for TreeFbDeFormual rows.
	''' </summary>
	Private Sub TreeFbDeFormual_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeFbDeFormual.DoubleClick
		If TreeFbDeFormual.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		If TreeFbDeFormual.SelectedItems(0).SubItems.Count <> 7 Then
			Exit Sub
		End If
		Dim Handle As Integer
		Dim EntHandle As Integer = 0
		Handle = 0
		Dim x, y, Angle As Double
		If Trim(TreeFbDeFormual.SelectedItems(0).SubItems(5).Text) = "" Then Exit Sub
		If Trim(TreeFbDeFormual.SelectedItems(0).SubItems(5).Text) = "0" Then Exit Sub
		If Trim(TreeFbDeFormual.SelectedItems(0).SubItems(6).Text) = "" Then Exit Sub
		If Trim(TreeFbDeFormual.SelectedItems(0).SubItems(6).Text) = "0" Then Exit Sub
		Handle = CInt(TreeFbDeFormual.SelectedItems(0).SubItems(5).Text)
		EntHandle = CInt(TreeFbDeFormual.SelectedItems(0).SubItems(6).Text)
		SetMainForm(Handle)
		cadobj.LocateGraphy(Handle, EntHandle)
		x = 0
		y = 0
		Angle = 0
		cadobj.GetCurView(x, y, Angle)
		cadobj.SetCurView(x, y, 0.08)
		Me.WindowState = FormWindowState.Minimized
	End Sub

	''' <summary>
	''' Same handle jump for TreeCSqdde rows.
	''' </summary>
	Private Sub TreeCSqdde_DoubleClick(sender As Object, e As System.EventArgs) Handles TreeCSqdde.DoubleClick
		If TreeCSqdde.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		If TreeCSqdde.SelectedItems(0).SubItems.Count <> 7 Then
			Exit Sub
		End If
		Dim Handle As Integer
		Dim EntHandle As Integer = 0
		Handle = 0
		Dim x, y, Angle As Double
		If Trim(TreeCSqdde.SelectedItems(0).SubItems(5).Text) = "" Then Exit Sub
		If Trim(TreeCSqdde.SelectedItems(0).SubItems(5).Text) = "0" Then Exit Sub
		If Trim(TreeCSqdde.SelectedItems(0).SubItems(6).Text) = "" Then Exit Sub
		If Trim(TreeCSqdde.SelectedItems(0).SubItems(6).Text) = "0" Then Exit Sub
		Handle = CInt(TreeCSqdde.SelectedItems(0).SubItems(5).Text)
		EntHandle = CInt(TreeCSqdde.SelectedItems(0).SubItems(6).Text)
		SetMainForm(Handle)
		cadobj.LocateGraphy(Handle, EntHandle)
		x = 0
		y = 0
		Angle = 0
		cadobj.GetCurView(x, y, Angle)
		cadobj.SetCurView(x, y, 0.08)
		Me.WindowState = FormWindowState.Minimized

	End Sub


	''' <summary>
	''' Clears all twelve load flags so every tab rebuilds on its next visit; unlike CheckFs and
	''' CheckZero, it leaves the isXxxFirst flags unchanged.
	''' </summary>
	Private Sub CheckTz_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTz.CheckedChanged
		FbQdIsLoad = False
		FbQdDeIsload = False
		fbDeJJIsload = False

		CsQdIsload = False
		CsQdDeIsload = False
		CsDeJJIsload = False

		DORLETOR_FBQDIsLoad = False
		DORLETOR_FBQdDeIsLoad = False
		DORLETOR_CSQDIsload = False
		DORLETOR_CSQdDeIsload = False
		DORLETOR_FBDeIsload = False
		DORLETOR_CSDeIsload = False

		' Only the tab now visible is rebuilt at once; the others wait for their flags to be
		' checked later.
		RepaintData()
	End Sub

	''' <summary>
	''' Clears the same load flags and also sets the seven isXxxFirst flags to True before
	''' RepaintData.
	''' </summary>
	Private Sub CheckFs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckFs.CheckedChanged
		FbQdIsLoad = False
		FbQdDeIsload = False
		fbDeJJIsload = False

		CsQdIsload = False
		CsQdDeIsload = False
		CsDeJJIsload = False

		DORLETOR_FBQDIsLoad = False
		DORLETOR_FBQdDeIsLoad = False
		DORLETOR_CSQDIsload = False
		DORLETOR_CSQdDeIsload = False
		DORLETOR_FBDeIsload = False
		DORLETOR_CSDeIsload = False

		isGjFirst = True
		isFbQdFirst = True
		isFbQdDEFirst = True
		isFbDeFirst = True
		isCSQdFirst = True
		isCSQdDEFirst = True
		isCSDeFirst = True
		RepaintData()
	End Sub

	''' <summary>
	''' Resets exactly the same flags as CheckFs, so the two options are handled identically apart
	''' from the control that fires them.
	''' </summary>
	Private Sub CheckZero_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckZero.CheckedChanged
		FbQdIsLoad = False
		FbQdDeIsload = False
		fbDeJJIsload = False

		CsQdIsload = False
		CsQdDeIsload = False
		CsDeJJIsload = False

		DORLETOR_FBQDIsLoad = False
		DORLETOR_FBQdDeIsLoad = False
		DORLETOR_CSQDIsload = False
		DORLETOR_CSQdDeIsload = False
		DORLETOR_FBDeIsload = False
		DORLETOR_CSDeIsload = False

		isGjFirst = True
		isFbQdFirst = True
		isFbQdDEFirst = True
		isFbDeFirst = True
		isCSQdFirst = True
		isCSQdDEFirst = True
		isCSDeFirst = True
		RepaintData()
	End Sub

	''' <summary>
	''' Rebuilds the visible outer tab; indexes 4 and 5 are not handled, so toggling an option there
	''' redraws nothing until another tab is chosen.
	''' </summary>
	Private Sub RepaintData()
		If TabZong.SelectedIndex = 0 Then
			' With no node selected in TreeGouJian there is nothing for SelectGj to show, so it
			' exits.
			If TreeGouJian.SelectedNode Is Nothing Then
				Exit Sub
			End If
			SelectGj(TreeGouJian.SelectedNode)
		ElseIf TabZong.SelectedIndex = 1 Then
			TabControl2()
		ElseIf TabZong.SelectedIndex = 2 Then
			TabConTroCuos_select()
		ElseIf TabZong.SelectedIndex = 3 Then
			TabControDORLETOR_select()
		End If
	End Sub


	''' <summary>
	''' Previews FirstRportClass, which, unlike the other reports, is initialised with only the
	''' PrintDocument and no tree or level.
	''' </summary>
	Private Sub BtnFirst_Click(sender As System.Object, e As System.EventArgs) Handles BtnFirst.Click
		Dim pd As New Printing.PrintDocument()
		Dim rp As New FirstRportClass()
		rp.Init(pd)
		rp.PreviewPrint()

	End Sub

	''' <summary>
	''' Holds the most recent ZBForm; VB names are case-insensitive, so zbform and ZBForm refer to
	''' the same type.
	''' </summary>
	Private Property Setzbtypeform As zbform
	''' <summary>
	''' Each click creates and shows a new non-modal ZBForm, so repeated clicks can leave several
	''' open at once.
	''' </summary>
	Private Sub BtnSetType_Click(sender As System.Object, e As System.EventArgs) Handles BtnSetType.Click
		Setzbtypeform = New ZBForm()
		' init receives g_db and db before Show, so the form has its data before it first appears.
		Setzbtypeform.init(g_db, db)
		' Setting Owner keeps the child above this form and closes or minimizes it along with this
		' form.
		Setzbtypeform.Owner = Me
		Setzbtypeform.Show()

	End Sub
End Class
