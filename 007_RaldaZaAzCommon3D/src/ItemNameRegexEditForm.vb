' Provides a dialog for editing a regular expression for item names and a replacement format for
' each quota item. It works from a BillQuotaManager and a BillQuotaManagerView built from it in
' the constructor. Load fills the tree from the manager and binds the grid to all quota items.
' Selecting a node, typing a search or toggling the non-empty filter rebinds the grid to a subset.
' Both fill buttons send the selected rows through GetFillResult, which checks each value against
' the row's QuotaItemData before writing it, while search-and-replace rewrites one column over all
' rows. A shared counter makes a second instance close itself, and the view is committed only when
' the user answers Yes on closing.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Public Class ItemNameRegexEditForm
    ''' <summary>
    ''' 材料统计-引用国家清单管理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property BillQuotaManager() As BillQuotaManager
        Get
            Return _billQuotaManager
        End Get
    End Property
    ''' <summary>
    ''' The manager is checked before the designer code runs, so a null or unconnected manager fails
    ''' before any control exists.
    ''' </summary>
    Public Sub New(ByVal sysBillQuotaManager As BillQuotaManager)
        '必须有材料统计-引用国家清单管理
        If sysBillQuotaManager Is Nothing Then
            Throw New Exception(String.Format("构造函数参数""{0}""不能为Nothing！", "sysBillQuotaManager"))
        ElseIf sysBillQuotaManager.IsEmpty Then
            Throw New Exception(String.Format("构造函数参数""{0}""未连接外部数据库！", "sysBillQuotaManager"))
        End If

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _billQuotaManager = sysBillQuotaManager
        billQuotaManagerView = New BillQuotaManagerView(sysBillQuotaManager)
    End Sub
    ''' <summary>
    ''' Fills the selected rows from a separate dialog, where either value may be left blank so
    ''' GetFillResult skips that column. The ByRef flag reports a rejected format, and the three
    ''' branches report failed regex codes, a format failure, or both. Nothing is shown when
    ''' everything succeeds.
    ''' </summary>
    Private Sub barBtnSelectedFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnSelectedFill.ItemClick
        Dim fillRegexForm = New FillItemNameRegexEditFrom()
        If fillRegexForm.ShowDialog = DialogResult.OK Then
            Dim selectedRowHandles = gvwRegexEdit.GetSelectedRows()
            Dim isFiledAttribute As Boolean = False
            Dim fillFailKey = GetFillResult(fillRegexForm.txtRegexEdit.Text, fillRegexForm.txtItemProperty.Text, selectedRowHandles, isFiledAttribute)

            If (Not fillFailKey.Count = 0) AndAlso isFiledAttribute Then
                MessageBox.Show(Me, "格式替换项的填充格式错误，格式替换填充失败!" & vbCrLf &
                                "正则项填充失败的项目编号有:" & String.Join("、", fillFailKey),
                                "填充结果",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
            ElseIf (Not fillFailKey.Count = 0) AndAlso isFiledAttribute = False Then
                MessageBox.Show(Me, "正则项填充失败的项目编号有:" & String.Join("、", fillFailKey),
                               "填充结果",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Exclamation)
            ElseIf fillFailKey.Count = 0 AndAlso isFiledAttribute Then
                MessageBox.Show(Me, "格式替换项的填充格式错误，格式替换填充失败!",
                               "填充结果",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Exclamation)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the first selected row's regex and format to every selected row, including itself.
    ''' Display text is used, so an empty cell gives "" and GetFillResult skips that column. Only
    ''' regex failures are reported here, as the format flag is left at its optional default.
    ''' </summary>
    Private Sub barBtnQuicklyFill_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnQuicklyFill.ItemClick
        Dim selectedRowHandles = gvwRegexEdit.GetSelectedRows()
        If selectedRowHandles.Length = 0 Then Return
        Dim firstExpression = gvwRegexEdit.GetRowCellDisplayText(selectedRowHandles(0), gdcRegexEditItemExpression)
        Dim firstAttributeValue = gvwRegexEdit.GetRowCellDisplayText(selectedRowHandles(0), gdcRegexEditItemAttribute)
        If String.IsNullOrEmpty(firstExpression) AndAlso String.IsNullOrEmpty(firstAttributeValue) Then
            MessageBox.Show(Me, "选中项中正则表达式与替换项目为空，无法填充，请重新操作!",
                            "提示",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
            Return
        End If
        Dim fillFailKey = GetFillResult(firstExpression, firstAttributeValue, selectedRowHandles)
        If Not fillFailKey.Count = 0 Then
            MessageBox.Show(Me, "正则项填充失败的项目编号有:" & String.Join("、", fillFailKey),
                           "填充结果",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub barBtnReplace_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnSearchReplace.ItemClick
        If gvwRegexEdit.RowCount = 0 Then
            MessageBox.Show(Me, "当前表格中没有任何数据！",
                            "提示",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            Return
        End If
        ' Both options start checked, and the dialog may change them before OK.
        Dim replaceForm = New RaldaZa.NetExtension.SpecialForm.ReplaceForm With {
            .CaseSensitive = True,
            .MatchWholeWord = True
        }

        If replaceForm.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If

        Dim replaceObj As DevExpress.XtraGrid.Columns.GridColumn
        Dim isReplaceSucceed = False
        ' IsRegexCheck picks the regex column as the one to search; otherwise the format column is
        ' searched.
        If replaceForm.IsRegexCheck Then
            replaceObj = gdcRegexEditItemExpression
        Else : replaceObj = gdcRegexEditItemAttribute
        End If

        ' Numbers 0 to RowCount-1 are used as row handles, so every row is visited, not just the
        ' selected ones.
        For i = 0 To gvwRegexEdit.RowCount - 1
            Dim expressionCellValue = gvwRegexEdit.GetRowCellValue(i, replaceObj)

            If expressionCellValue Is Nothing Then
                Continue For
            End If
            Dim expressionText = expressionCellValue.ToString()
            Dim isContais = StringOperate.Contais(expressionText, replaceForm.SearchString, replaceForm.CaseSensitive)
            If Not isContais Then Continue For

            ' Whole word here means the cell text must be exactly as long as the search string, so
            ' with the containment test only a cell equal to it passes. For example, a search for
            ' "ab" skips a cell holding "abc" but not one holding "ab", or "AB" when case is
            ' ignored.
            Dim isFindMatchWholeWord = replaceForm.MatchWholeWord AndAlso Not (expressionText.Length = replaceForm.SearchString.Length)
            If isFindMatchWholeWord Then Continue For

            ' The case-insensitive path escapes the search text so it is matched literally, and
            ' uses an evaluator so a "$" in the replacement is not read as a substitution.
            Dim result = If(replaceForm.CaseSensitive,
                            expressionText.Replace(replaceForm.SearchString, replaceForm.ReplaceString),
                            Regex.Replace(expressionText, Regex.Escape(replaceForm.SearchString), Function(m) replaceForm.ReplaceString, RegexOptions.IgnoreCase))
            ' The empty value is not written; the loop stops here.
            If result = vbNullString Then
                ' VB string comparison treats vbNullString as "", so this fires whenever the
                ' replacement would leave the cell empty.
                MessageBox.Show(Me, "替换字符串不可为空!",
                            "提示",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Exclamation)
                Exit For
            End If
            gvwRegexEdit.SetRowCellValue(i, replaceObj, result)
            isReplaceSucceed = True
            ' The cell is read back after writing, and if the grid holds anything other than
            ' result, the loop stops at that row and later rows are not replaced.
            If result <> gvwRegexEdit.GetRowCellValue(i, replaceObj).ToString Then
                Exit For
            End If
        Next
        ' This appears only when no row was written, including when the first matching row
        ' produced an empty result.
        If Not isReplaceSucceed Then
            MessageBox.Show(Me, "查找字符串输入的文本没有找到对应的内容或替换项选择错误，请检查!",
                            "替换失败",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Re-runs the node selection so the grid is rebuilt with or without the non-empty filter;
    ''' nothing happens when no node is selected.
    ''' </summary>
    Private Sub barCheckNotEmptyValue_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles barCheckNotEmptyValue.CheckedChanged
        If tvwRegexEditList.SelectedNode Is Nothing Then Return
        tvwRegexEditList_AfterSelect(tvwRegexEditList, New TreeViewEventArgs(tvwRegexEditList.SelectedNode))
    End Sub

    Private Function GetFillResult(goalRegexEdit As String, goalItemProperty As String, selectedRowHandles As Integer(),
                                   Optional ByRef isFiledProperty As Boolean = False) As List(Of String)
        Dim fillFaildKey = New List(Of String)
        For Each rowHands In selectedRowHandles
            Dim data = CType(gvwRegexEdit.GetRow(rowHands), QuotaItemDataView)
            Dim validMessage As String = Nothing
            ' A new Regex is built for each row and checked by that row's QuotaItemData. A pattern
            ' that passes is written to the expression cell, and one that fails adds the row's
            ' item code to the list.
            If (Not String.IsNullOrEmpty(goalRegexEdit)) AndAlso (data.QuotaItemData.ValidRegexItemName(New Regex(goalRegexEdit), validMessage)) Then
                gvwRegexEdit.SetRowCellValue(rowHands, gdcRegexEditItemExpression, goalRegexEdit)
            ElseIf (Not String.IsNullOrEmpty(goalRegexEdit)) Then
                fillFaildKey.Add(gvwRegexEdit.GetRowCellDisplayText(rowHands, gdcRegexEditItemCode))
            End If
            validMessage = Nothing
            ' On the first rejected format the flag is set and goalItemProperty is cleared, so
            ' later rows skip the format, while rows before it keep the value already written.
            ' With rows A, B and C where B rejects it, only A gets the format.
            If (Not String.IsNullOrEmpty(goalItemProperty)) AndAlso (data.QuotaItemData.ValidReplaceFormat(goalItemProperty, validMessage)) Then
                gvwRegexEdit.SetRowCellValue(rowHands, gdcRegexEditItemAttribute, goalItemProperty)
            ElseIf (Not String.IsNullOrEmpty(goalItemProperty)) Then
                isFiledProperty = True
                goalItemProperty = Nothing
            End If
        Next
        ' The list is empty when the regex was blank or every row accepted it.
        Return fillFaildKey
    End Function

    Private Sub gvwRegexEdit_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwRegexEdit.CustomDrawRowIndicator
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then '如果从查询列表中删了一行，也会指定一个不存在的行进行绘制，因此要检查存在
            ' Draws a 1-based row number, so handle 0 shows as "1".
            e.Info.DisplayText = (e.RowHandle + 1).ToString
        End If
    End Sub

    Private Sub gvwRegexEdit_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles gvwRegexEdit.PopupMenuShowing
        If e.HitInfo.InDataRow Then
            ' The context menu opens only for clicks on data rows, at the current mouse position.
            pmCondition.ShowPopup(MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Shared by all instances, this counts forms of this class that have loaded and not yet
    ''' closed.
    ''' </summary>
    Private Shared reNewFrom As Integer = 0
    Private Sub ItemNameRegexEditForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The first form takes the counter from 0 to 1. A second one takes it to 2 and closes
        ' itself, its Closing sees a value other than 1 and skips the save prompt, and FormClosed
        ' brings the counter back to 1.
        If reNewFrom > 0 Then
            reNewFrom += 1
            Me.Close()
        Else
            reNewFrom += 1
        End If

        ' The grid starts with every quota item from the view until a node is chosen.
        BillQuotaManager.LoadQuotaList(tvwRegexEditList)
        gcRegexEditItem.DataSource = billQuotaManagerView.QuotaItem
    End Sub
    Private Sub ItemNameRegexEditForm_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Yes commits the view, No closes without committing, and Cancel keeps the form open.
        If reNewFrom = 1 Then
            Select Case MessageBox.Show(Me, "是否保存当前更改！", "提示", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                Case DialogResult.Yes
                    billQuotaManagerView.Commit()
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' F9, F10 and F11 insert a bracket pair in place of any selection, then move the caret back
    ''' one place so it sits between the brackets.
    ''' </summary>
    Private Sub riCboReplaceAttribute_KeyDown(sender As Object, e As KeyEventArgs) Handles riCboReplaceAttribute.KeyDown
        Dim txt = CType(sender, TextEdit)
        Select Case e.KeyCode
            Case Keys.F9
                txt.SelectedText = "()"
                txt.SelectionStart -= 1
            Case Keys.F10
                txt.SelectedText = "[]"
                txt.SelectionStart -= 1
            Case Keys.F11
                txt.SelectedText = "{}"
                txt.SelectionStart -= 1
        End Select
    End Sub

    Private Sub riCboReplaceAttribute_KeyPress(sender As Object, e As KeyPressEventArgs) Handles riCboReplaceAttribute.KeyPress
        Dim txt = CType(sender, TextEdit)
        Select Case e.KeyChar
            ' Opening brackets, including the full-width 【 and （, become a half-width pair with
            ' the caret inside. Setting Handled stops the typed character from also being
            ' inserted.
            Case "["c, "【"c
                txt.SelectedText = "[]"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "{"c
                txt.SelectedText = "{}"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "("c, "（"c
                txt.SelectedText = "()"
                txt.SelectionStart -= 1
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Both are set once in the constructor. The grid rows come from the view, and Commit is called
    ''' on it only from the closing prompt.
    ''' </summary>
    Private ReadOnly _billQuotaManager As BillQuotaManager
    Private ReadOnly billQuotaManagerView As BillQuotaManagerView

    Private Sub tvwRegexEditList_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwRegexEditList.AfterSelect
        Dim current = e.Node ''点击的节点
        Dim levelID As String = "" ''当前节点的子项的LevelID
        ' Walks from the clicked node up to the root, putting each node's Name and a comma in
        ' front. For nodes 01 > 02 > 03 with 03 clicked, levelID becomes "01,02,03,".
        Do
            levelID = current.Name & "," & levelID
            If current.Parent Is Nothing Then Exit Do
            current = current.Parent
        Loop

        Dim data = billQuotaManagerView.GetQuotaItemByLevelID(levelID)
        If data IsNot Nothing Then
            Dim result = New List(Of QuotaItemDataView)
            ' With the filter on, rows whose regex and format are both empty are dropped, and a
            ' row with either value set is kept.
            If barCheckNotEmptyValue.Checked Then
                For Each view In data
                    If String.IsNullOrEmpty(view.RegexItemName) AndAlso String.IsNullOrEmpty(view.ReplaceFormat) Then
                        Continue For
                    Else : result.Add(view)
                    End If
                Next
            Else : result.AddRange(data)
            End If
            gcRegexEditItem.DataSource = result
        Else
            ' When the view returns Nothing for the path, the grid is bound to Nothing and shows
            ' no rows.
            gcRegexEditItem.DataSource = data
        End If

    End Sub

    Private Sub txtSearch_EditValueChanged(sender As Object, e As EventArgs) Handles txtSearch.EditValueChanged
        ' A search that is empty or only spaces returns to the selected node's rows. Any other
        ' text binds the grid to QueryQuotaItem's results, whatever node is selected.
        Dim searchString = txtSearch.Text.Trim
        If searchString = "" Then
            If tvwRegexEditList.SelectedNode Is Nothing Then Return
            tvwRegexEditList_AfterSelect(tvwRegexEditList, New TreeViewEventArgs(tvwRegexEditList.SelectedNode))
        Else
            gcRegexEditItem.DataSource = billQuotaManagerView.QueryQuotaItem(searchString)
        End If
    End Sub

    Private Sub ItemNameRegexEditForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs for every closed instance, including a duplicate closed during Load.
        reNewFrom -= 1
    End Sub


End Class
