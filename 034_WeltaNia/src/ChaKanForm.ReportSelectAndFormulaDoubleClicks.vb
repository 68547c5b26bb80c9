' Builds print previews from the form's tree lists, moves tab pages from buttons, and centres the
' Revit view on an element picked by double-clicking a tree row. The report selectors pick a tree
' by the current tab index, choose the level (5 when bn is True, else GetLevel of that tree), and
' call the report's Init, previewing only when Init returns True. Every double-click handler reads
' cells 5 and 6 of the first selected node and passes cell 6 as an element id to
' ShowElementsCenterAndHighlight with m_uidoc. InitData resets the form's load and first-time
' flags, and the option handlers call it before RepaintData.
Imports System.Drawing.Printing

Imports DevExpress.XtraTreeList
Imports Az3D.Base

Imports PubClass
Imports PubClass.Utility
Imports RevitLib
Imports ReportCommonLib

Imports ReportBaseClass = ReportCommonLib.ReportBaseClass

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form



    '分部清单计算规则分部定额是是否第一次初始

#Region "措施定额参考措施定额标签页按"

    ''' <summary>
    ''' Prints one of the three tree lists on TabControCuos as a DetailModeReport in SimpleMode. The
    ''' tree and the fixed title are chosen by the selected page index, and an index outside 0 to 2
    ''' prints nothing.
    ''' </summary>
    Private Sub CsReportSelect(ByVal bn As Boolean)
        ' A new PrintDocument is created on each call and passed to Init with the chosen tree.
        Dim pp As New PrintDocument

        Dim num As Integer = 0

        ' The branch order must match the page order of TabControCuos, which BtnCsQd_Click_1,
        ' BtnCsQdDe_Click_1 and BTnCsDeJJ_Click_1 set as 0, 1 and 2.
        If TabControCuos.SelectedIndex = 0 Then
            '措施清单
            Dim repT As New DetailModeReport

            ' bn True fixes the level at 5 whatever the tree holds. With bn False on a tree for
            ' which GetLevel returns 3, Init receives 3.
            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.tlCsqd1)
            End If

            ' Init receives the tree, the print document, the level, the title and the tree's own
            ' Columns, then fixed flags, -1 and the report mode. PreviewPrint runs only when Init
            ' returns True, so a failed Init shows no preview.
            If repT.Init(Me.tlCsqd1, pp, num, "措施清单", Me.tlCsqd1.Columns, False, False, -1, DetailModeReport.ReportMode.SimpleMode) Then
                repT.PreviewPrint()
            End If

        ElseIf TabControCuos.SelectedIndex = 1 Then

            Dim repT As New DetailModeReport

            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeCSqdde1)
            End If

            If repT.Init(Me.TreeCSqdde1, pp, num, "措施清单定额", Me.TreeCSqdde1.Columns, False, False, -1, DetailModeReport.ReportMode.SimpleMode) Then
                repT.PreviewPrint()
            End If

        ElseIf TabControCuos.SelectedIndex = 2 Then
            Dim repT As New DetailModeReport

            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeCSJJ1)
            End If

            If repT.Init(Me.TreeCSJJ1, pp, num, "措施定额计价", Me.TreeCSJJ1.Columns, False, False, -1, DetailModeReport.ReportMode.SimpleMode) Then
                repT.PreviewPrint()
            End If
        Else

        End If
    End Sub


#End Region

#Region "工程量标签页打印"
    ''' <summary>
    ''' 工程量标签页打印
    ''' </summary>
    Private Sub DORLETOR_ReportSelect(ByVal bn As Boolean)
        ' Follows the same pattern as CsReportSelect, but builds a SumModeReport in
        ' SumValueComponentsMode from the tree list on the selected page of TabDORLETOR.
        Dim pp As New PrintDocument

        Dim num As Integer = 0

        If TabDORLETOR.SelectedIndex = 0 Then

            Dim repT As New SumModeReport
            If bn = True Then
                num = 5
            Else
                ' tlGclqd is also the tree that TreeqdResult_DoubleClick locates from, so a row
                ' printed here can be found in the model by double-clicking it.
                num = GetLevel(Me.tlGclqd)
            End If

            ' The report title is fixed per tab index, so these branches must follow the order of
            ' the TabDORLETOR pages.
            If repT.Init(Me.tlGclqd, pp, num, "分部清单工程量（不含定额）", Me.tlGclqd.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
                repT.PreviewPrint()
            End If

        ElseIf TabDORLETOR.SelectedIndex = 1 Then

            Dim repT As New SumModeReport
            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeQdDeResult)
            End If

            If repT.Init(Me.TreeQdDeResult, pp, num, "分部清单工程量（含定额）", Me.TreeQdDeResult.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
                repT.PreviewPrint()
            End If
        ElseIf TabDORLETOR.SelectedIndex = 2 Then
            Dim repT As New SumModeReport
            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeCSQdResult)
            End If

            If repT.Init(Me.TreeCSQdResult, pp, num, "措施清单工程量（不含定额）", Me.TreeCSQdResult.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
                repT.PreviewPrint()
            End If
        ElseIf TabDORLETOR.SelectedIndex = 3 Then
            Dim repT As New SumModeReport
            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeCSQdDeResults)
            End If

            If repT.Init(Me.TreeCSQdDeResults, pp, num, "措施清单工程量（含定额）", Me.TreeCSQdDeResults.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
                repT.PreviewPrint()
            End If
        ElseIf TabDORLETOR.SelectedIndex = 4 Then
            Dim repT As New SumModeReport
            If bn = True Then
                num = 5
            Else
                num = GetLevel(Me.TreeFBde)
            End If

            If repT.Init(Me.TreeFBde, pp, num, "分部定额工程量", Me.TreeFBde.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
                repT.PreviewPrint()
            End If
        ElseIf TabDORLETOR.SelectedIndex = 5 Then

        End If
    End Sub

#End Region


#Region "实物量工程量标签页打印"
    ''' <summary>
    ''' 实物量工程量标签页打印
    ''' </summary>
    Private Sub SWLGCL_ReportSelect(ByVal bn As Boolean)
        ' Only one tree, tlSwlhz, is involved, so no tab index is checked. The level rule is the
        ' same: 5 when bn is True, otherwise GetLevel of the tree.
        Dim pp As New PrintDocument

        Dim num As Integer = 0

        Dim repT As New SumModeReport

        If bn = True Then
            num = 5
        Else
            num = GetLevel(Me.tlSwlhz)
        End If

        If repT.Init(Me.tlSwlhz, pp, num, "实物量工程量", Me.tlSwlhz.Columns, False, False, -1, SumModeReport.ReportMode.SumValueComponentsMode) Then
            repT.PreviewPrint()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Prints tlZdyhzb through a ZdyhzReport. isQDRule only picks the title suffix; the tree, the
    ''' level rule and the preview step match the other selectors.
    ''' </summary>
    Private Sub Zdyhzb_ReportSelect(ByVal bn As Boolean, ByVal isQDRule As Boolean)

        Dim pp As New PrintDocument

        Dim num As Integer = 0

        Dim repT As New ZdyhzReport

        If bn = True Then
            num = 5
        Else
            num = GetLevel(Me.tlZdyhzb)
        End If

        ' Worked title: with isQDRule True, r becomes "自定义汇总表-清单规则"; with False, it becomes
        ' "自定义汇总表-定额规则".
        Dim r As String = "自定义汇总表"
        If isQDRule Then
            r += "-清单规则"
        Else
            r += "-定额规则"
        End If
        ' A new, empty column-setting dictionary is made on each call, so Init gets no entries
        ' from this method.
        Dim repWidthSetDict As New Dictionary(Of String, ReportColumnSettingData)
        ' Unlike the other selectors, this call uses ReportBaseClass.ReportMode.UserdefinedMode
        ' and passes two more arguments: False and the dictionary.
        If repT.Init(Me.tlZdyhzb, pp, num, r, Me.tlZdyhzb.Columns, False, False, -1, ReportBaseClass.ReportMode.UserdefinedMode, False, repWidthSetDict) Then
            repT.PreviewPrint()
        End If

    End Sub

#Region "分部分项右键清单工程量，分部定额"
    ''' <summary>
    ''' 分部分项右键分部清单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnFbQd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFBQd.Click

        ' The 分部 buttons select TabFbFormula pages 0 to 2, and the 措施 buttons below select pages 3
        ' to 5, so the six buttons together cover one tab control.
        TabFbFormula.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' 分部分项右键分部清单定额
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnFbQdDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFbQdDe.Click

        TabFbFormula.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' 分部分项右键分部定额
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnDeJJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDeJJ.Click

        TabFbFormula.SelectedIndex = 2

    End Sub

#End Region

#Region "措施定额右键事件"
    Private Sub btnCsqd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsqd.Click
        ' Continues the TabFbFormula numbering from the 分部 buttons; reordering the pages means
        ' updating these indexes.
        TabFbFormula.SelectedIndex = 3
    End Sub

    Private Sub btnCsqdde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsqdde.Click
        TabFbFormula.SelectedIndex = 4
    End Sub

    Private Sub btnCsdejj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsdejj.Click
        TabFbFormula.SelectedIndex = 5
    End Sub
#End Region

#Region "措施定额标签页按"

    Private Sub BtnCsQd_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCsQd1.Click
        ' These three indexes are the same ones CsReportSelect tests, so the button pressed here
        ' decides which tree a later report prints.
        TabControCuos.SelectedIndex = 0
    End Sub
    Private Sub BtnCsQdDe_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCsQdDe1.Click
        TabControCuos.SelectedIndex = 1
    End Sub

    Private Sub BTnCsDeJJ_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTnCsDeJJ1.Click
        TabControCuos.SelectedIndex = 2
    End Sub

#End Region

#Region "工程量标签页按"
    Private Sub BtnFbQdDORLETOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFbQdDORLETOR.Click

        ' Indexes 0 to 5 follow the TabDORLETOR page order that DORLETOR_ReportSelect relies on.
        TabDORLETOR.SelectedIndex = 0

    End Sub
    Private Sub BtnFbQdDeDORLETOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFbQdDeDORLETOR.Click
        TabDORLETOR.SelectedIndex = 1
    End Sub

    Private Sub BtnCsQdDORLETOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCsQdDORLETOR.Click
        TabDORLETOR.SelectedIndex = 2
    End Sub

    Private Sub BtnCsQdDeDORLETOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCsQdDeDORLETOR.Click
        TabDORLETOR.SelectedIndex = 3
    End Sub

    ''' <summary>
    ''' Page 4 is the page on which DORLETOR_ReportSelect prints TreeFBde.
    ''' </summary>
    Private Sub Btnfbde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnfbde.Click
        TabDORLETOR.SelectedIndex = 4
    End Sub

    ''' <summary>
    ''' The Handles clause wires this handler to Btncsde despite its name; it selects the sixth
    ''' TabDORLETOR page.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btncsde.Click
        TabDORLETOR.SelectedIndex = 5
    End Sub

#End Region

#Region "按钮事件"

    ''' <summary>
    ''' Closing the form ends all of its tabs and reports.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "工程量标签页右键"

    ''' <summary>
    ''' 工程量标签页工程量转定额计算显示定位
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub TreeGJFormula_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlQddemx.DoubleClick
        ' The two guards stop the handler when nothing is selected, before Selection(0) is read.
        If Me.tlQddemx.Selection Is Nothing Then Exit Sub
        If Me.tlQddemx.Selection.Count = 0 Then Exit Sub

        ' Only the first selected node is used, even when several rows are selected.
        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.tlQddemx.Selection(0)

        ' Only rows at level 3 are located; double-clicks on rows at any other level do nothing.
        ' This handler is the only one here that checks the level and checks cells 5 and 6 for
        ' Nothing.
        If nodeS.Level <> 3 Then

            Exit Sub
        End If
        If nodeS(5) Is Nothing Then Exit Sub
        If nodeS(6) Is Nothing Then Exit Sub

        ' Cells 5 and 6 are read as text, but only the value from cell 6 decides which element is
        ' shown.
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        ' Trim makes a cell such as " 0 " count as zero. A blank or zero end cell means the row
        ' has nothing to locate, so the method exits before any conversion.
        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        ' Both cells must hold integer text for CInt; for example, "1234" becomes 1234.
        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ' The end value is used as a Revit element id in the document held by m_uidoc. For
        ' example, cell 6 holding "1234" centres element 1234.
        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub

    ''' <summary>
    ''' Centres the active Revit view on the element whose id is fid. It stops early when the id is
    ''' not positive or the active view is a schedule, and it turns any failure while centring into
    ''' a message instead of an exception.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal fid As Integer)

        ' A zero or negative id returns before the document is touched; this matches the callers'
        ' exit when cell 6 is "0".
        If fid <= 0 Then
            Return
        End If

        ' The Integer overload of ElementId builds the id. GetElement returns Nothing when no
        ' element has that id, for example after the element was deleted.
        Dim eleId As New Autodesk.Revit.DB.ElementId(fid)
        Dim ele As Autodesk.Revit.DB.Element = uiDoc.Document.GetElement(eleId)

        Dim vObj As Autodesk.Revit.DB.View = uiDoc.ActiveView
        ' A schedule view cannot be used for locating, so the user is told to switch views and
        ' nothing is centred.
        If TypeOf vObj Is Autodesk.Revit.DB.ViewSchedule Then
            Dim td As New Autodesk.Revit.UI.TaskDialog("提示")
            td.MainInstruction = "当前视图不能定位,请切换到非明细表视图."
            td.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Ok
            ' TitleAutoPrefix False keeps the dialog title as exactly "提示", without Revit's add-in
            ' name in front of it.
            td.TitleAutoPrefix = False
            Dim taskRes As Autodesk.Revit.UI.TaskDialogResult = td.Show()
            ' Each listed result returns, so after the dialog closes through any of these results,
            ' no centring is attempted.
            Select Case taskRes
                Case Autodesk.Revit.UI.TaskDialogResult.Yes
                    Return
                Case Autodesk.Revit.UI.TaskDialogResult.Ok
                    Return
                Case Autodesk.Revit.UI.TaskDialogResult.Cancel
                    Return
                Case Autodesk.Revit.UI.TaskDialogResult.Close
                    Return
                Case Autodesk.Revit.UI.TaskDialogResult.No
                    Return
            End Select

        End If

        ' CenterInView gets the UI document, the element and 5. Any exception it raises is caught,
        ' reported through Prompt.ShowComponentDeletedMessage, and ends the method.
        Try
            Call PeltaTia.RevitCommonClass.CenterInView(uiDoc, ele, 5)
        Catch ex As Exception
            Dim msgPrompt = New Prompt
            msgPrompt.ShowComponentDeletedMessage()
            Return
        End Try

    End Sub

    ''' <summary>
    ''' 分部工程量计算规则工程量转分部清单工程量定位演示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeFbQdFormula_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlFbfxqd.DoubleClick
        ' Follows the steps of TreeGJFormula_DoubleClick but without the level and Nothing checks,
        ' so a row at any level is located when its cell 6 holds a nonzero integer.
        If Me.tlFbfxqd.Selection Is Nothing Then Exit Sub
        If Me.tlFbfxqd.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.tlFbfxqd.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub


    ''' <summary>
    ''' ''分部工程量计算规则  双击事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeFbDeFormual_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeFbDeFormual.DoubleClick
        ' Locates from TreeFbDeFormual using the same cell 5 and 6 rule; only the tree read is
        ' different.
        If Me.TreeFbDeFormual.Selection Is Nothing Then Exit Sub
        If Me.TreeFbDeFormual.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeFbDeFormual.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)
    End Sub
#End Region
#Region "措施定额计算显示"

    ''' <summary>
    ''' 措施清单定额计算规则
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeCSqdde_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCSqdde1.DoubleClick

        ' TreeCSqdde1 is the tree that CsReportSelect prints for page 1, so the rows located here
        ' are the rows in that report.
        If Me.TreeCSqdde1.Selection Is Nothing Then Exit Sub
        If Me.TreeCSqdde1.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeCSqdde1.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub

    ''' <summary>
    ''' 分部定额计价定位
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeDEJJ_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeDEJJ.DoubleClick
        ' TreeDEJJ is not printed by any selector here; double-clicking is its only link to the
        ' model in this code.
        If Me.TreeDEJJ.Selection Is Nothing Then Exit Sub
        If Me.TreeDEJJ.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeDEJJ.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub

    ''' <summary>
    ''' 措施定额计价定位
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeCSJJ_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCSJJ1.DoubleClick
        ' TreeCSJJ1 is the tree printed for page 2 by CsReportSelect.
        If Me.TreeCSJJ1.Selection Is Nothing Then Exit Sub
        If Me.TreeCSJJ1.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeCSJJ1.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)
    End Sub

    ''' <summary>
    ''' tlCsqd1 is the tree printed for page 0 by CsReportSelect.
    ''' </summary>
    Private Sub TreeCsqd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlCsqd1.DoubleClick
        If Me.tlCsqd1.Selection Is Nothing Then Exit Sub
        If Me.tlCsqd1.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.tlCsqd1.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub
#End Region


#Region "工程量处理函数"

    ''' <summary>
    ''' tlGclqd matches page 0 of DORLETOR_ReportSelect. The cell 6 value must be a nonzero integer,
    ''' or the row is skipped.
    ''' </summary>
    Private Sub TreeqdResult_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlGclqd.DoubleClick
        If Me.tlGclqd.Selection Is Nothing Then Exit Sub
        If Me.tlGclqd.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.tlGclqd.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)
    End Sub
    ''' <summary>
    ''' TreeQdDeResult matches page 1 of DORLETOR_ReportSelect.
    ''' </summary>
    Private Sub TreeQdDeResult_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeQdDeResult.DoubleClick

        If Me.TreeQdDeResult.Selection Is Nothing Then Exit Sub
        If Me.TreeQdDeResult.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeQdDeResult.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub

    ''' <summary>
    ''' TreeCSQdResult matches page 2 of DORLETOR_ReportSelect.
    ''' </summary>
    Private Sub TreeCSQdResult_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCSQdResult.DoubleClick
        If Me.TreeCSQdResult.Selection Is Nothing Then Exit Sub
        If Me.TreeCSQdResult.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeCSQdResult.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub

    ''' <summary>
    ''' TreeCSQdDeResults matches page 3 of DORLETOR_ReportSelect.
    ''' </summary>
    Private Sub TreeCSQdDeResults_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCSQdDeResults.DoubleClick
        If Me.TreeCSQdDeResults.Selection Is Nothing Then Exit Sub
        If Me.TreeCSQdDeResults.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeCSQdDeResults.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)
    End Sub

    ''' <summary>
    ''' TreeFBde matches page 4 of DORLETOR_ReportSelect.
    ''' </summary>
    Private Sub TreeFBde_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeFBde.DoubleClick
        If Me.TreeFBde.Selection Is Nothing Then Exit Sub
        If Me.TreeFBde.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeFBde.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)

    End Sub
    ''' <summary>
    ''' TreeCSDe is not passed to any report selector here; only the locate path uses it.
    ''' </summary>
    Private Sub TreeCSDe_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCSDe.DoubleClick
        If Me.TreeCSDe.Selection Is Nothing Then Exit Sub
        If Me.TreeCSDe.Selection.Count = 0 Then Exit Sub

        Dim nodeS As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.TreeCSDe.Selection(0)
        Dim strStartLine As String = CStr(nodeS(5))
        Dim strEndLine As String = CStr(nodeS(6))

        Dim nStartLine As Integer = 0
        Dim nEndLine As Integer = 0

        If Trim(strEndLine) = "" OrElse Trim(strEndLine) = "0" Then
            Exit Sub
        End If

        nStartLine = CInt(strStartLine)
        nEndLine = CInt(strEndLine)

        ShowElementsCenterAndHighlight(m_uidoc, nEndLine)
    End Sub
#End Region


    ''' <summary>
    ''' InitData runs before RepaintData, so the repaint starts with every load flag False and every
    ''' first-time flag True. Swapping the two calls would repaint before the reset.
    ''' </summary>
    Private Sub CheckTz_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub

    Private Sub CheckFs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub


    ''' <summary>
    ''' Sets every listed load flag to False and every listed first-time flag to True, then clears
    ''' the two cached view objects. The option handlers in this file rely on it to bring the form
    ''' back to its not-yet-loaded state before repainting.
    ''' </summary>
    Public Sub InitData()
        Me.FbQdIsLoad = False
        Me.FbQdDeIsload = False
        Me.fbDeJJIsload = False
        Me.CsQdIsload = False
        Me.CsQdDeIsload = False
        Me.CsDeJJIsload = False
        Me.CsQdIsload1 = False
        Me.CsQdDeIsload1 = False
        Me.CsDeJJIsload1 = False

        Me.DORLETOR_FBQDIsLoad = False
        Me.DORLETOR_FBQdDeIsLoad = False
        Me.DORLETOR_CSQDIsload = False
        Me.DORLETOR_CSQdDeIsload = False
        Me.DORLETOR_FBDeIsload = False
        Me.DORLETOR_CSDeIsload = False

        Me.SWLGCL_FBQDIsLoad = False
        ' The first-time flags are set to True, the opposite of the load flags above, so both
        ' groups end up in their initial state.
        Me.isGjFirst = True
        Me.isFbQdFirst = True
        Me.isFbQdDEFirst = True
        Me.isFbDeFirst = True
        Me.isCSQdFirst = True
        Me.isCSQdDEFirst = True
        Me.isCSDeFirst = True
        Me.IsswlDORLETORFirst = True
        Me.isswlGJFirst = True

        ' Setting zdyviewObj and gjviewObj to Nothing drops the cached view objects, so code that
        ' reads them after the reset finds no earlier view.
        Me.zdyviewObj = Nothing
        Me.gjviewObj = Nothing
    End Sub

    ''' <summary>
    ''' Like the other option handlers, this resets the flags through InitData before calling
    ''' RepaintData.
    ''' </summary>
    Private Sub CheckZero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub

    Private Sub CheckGridCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub

    ''' <summary>
    ''' The two radio handlers do the same work, so switching between them resets the flags and
    ''' repaints either way.
    ''' </summary>
    Private Sub RadioBtnbmq_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub

    Private Sub RadioBtnbmh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InitData()
        RepaintData()
    End Sub


End Class
