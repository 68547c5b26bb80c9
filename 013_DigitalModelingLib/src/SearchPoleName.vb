' Provides a find dialog that searches cell text in a host grid that is either a WinForms
' DataGridView or a DevExpress GridView, filling a drop-down with the grid's distinct cell values.
' The host assigns gridViewControl and then Init detects the grid kind, stores it in type and
' loads the drop-down list. Each button press sets searchInt and raises serchHintEvent, whose
' handler sends the request to SetDataGridView or SetGridView. Those methods record each hit in
' dataGridCellList, so repeated "find next" presses walk forward through the matches. When no
' further match remains, they offer to clear that record and start again from the top.
Imports System.Text.RegularExpressions
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid

Public Class SearchPoleName
    Public Event serchHintEvent As SerHintDelegate '定义要通过委托传递参数的事件
    Public Delegate Sub SerHintDelegate() '定义委托参数
    ''' <summary>
    ''' Besides the values in its comment, SetGridView and SetDataGridView treat 4 as a fuzzy filter
    ''' of the drop-down, and only 1 and 2 make Serch_MainHintEvent reload the drop-down list.
    ''' </summary>
    Public searchInt As Integer = 0 '1为向下搜索，2向上搜索，3查找下一个

    ''' <summary>
    ''' Untyped, so the host may assign either grid kind. Init recognises only DataGridView and
    ''' GridView, and for anything else type stays 0 and every search does nothing.
    ''' </summary>
    Public gridViewControl

    Dim type As Integer = 0 '1为DataGridView控件，2为GridView控件
    Dim dataGridView As DataGridView
    Dim gridControl As GridView

    ''' <summary>
    ''' Distinct non-empty cell texts, in first-seen order, as returned by GetCellValues.
    ''' </summary>
    Dim listValue As New List(Of String) '单元格数据集

    ''' <summary>
    ''' Holds the matches already visited. For type 1 these are DataGridViewCell objects, and for
    ''' type 2 they are "row|column" strings such as "2|0".
    ''' </summary>
    Dim dataGridCellList As New List(Of Object) '查找所有单元格值

    ''' <summary>
    ''' While False, reaching the last match asks before wrapping to the top.
    ''' </summary>
    Dim NoDialog As Boolean = False

    Private ReadOnly regexChar As Regex = New Regex("^[^\|]+$")


    Private Sub btnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindNext.Click
        searchInt = 3
        RaiseEvent serchHintEvent()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub SearchAndReplaceForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' The table windows of 069 (as SearchAndReplaceForm) hand in their grid and call it before Show; Load calls it
    ''' too, and a window already set up (type set) is left as it is.
    ''' </summary>
    Public Sub Init()
        ' The type check makes repeated calls harmless, so the event handler is attached and the
        ' list is filled only once.
        If gridViewControl Is Nothing OrElse type <> 0 Then
            Return
        End If

        AddHandler serchHintEvent, AddressOf Serch_MainHintEvent
        AddSearchData()
        combContent.Focus()

        If TypeOf gridViewControl Is DataGridView Then
            dataGridView = gridViewControl
            type = 1
        ElseIf TypeOf gridViewControl Is GridView Then
            gridControl = gridViewControl
            type = 2
        Else
            Return
        End If

        ' This runs only after type is set, because GetCellValues picks its loop from type and
        ' returns an empty list while type is 0.
        listValue = GetCellValues()
        combContent.Properties.Items.AddRange(listValue.ToArray)
    End Sub

    ''' <summary>
    ''' 初始化查找下拉框
    ''' </summary>
    Private Sub AddSearchData()

        '禁用SearchControl的默认清除按钮
        combContent.Properties.FilterCondition = FilterCondition.Contains
        combContent.Properties.ShowClearButton = False
        combContent.Properties.ShowDropDown = ShowDropDown.SingleClick
        combContent.Properties.AllowRemoveMRUItems = False
        combContent.Properties.ShowSearchButton = True
        combContent.Properties.DropDownRows = 12
        combContent.Properties.NullValuePrompt = "只允许输入一个数据项"
        '将下拉框样式设置为可编辑
        combContent.Properties.TextEditStyle = TextEditStyles.Standard

    End Sub

    ''' <summary>
    ''' 获取杆塔名称集合
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCellValues() As List(Of String)
        Dim value As New List(Of String)
        If type = 1 Then
            For i As Integer = 0 To dataGridView.RowCount - 1
                For j As Integer = 0 To dataGridView.ColumnCount - 1
                    ' Only text and combo-box columns that are not read-only are collected,
                    ' matching the cells that SetDataGridView searches.
                    If ((TypeOf dataGridView.Columns(j) Is DataGridViewTextBoxColumn) OrElse (TypeOf dataGridView.Columns(j) Is DataGridViewComboBoxColumn)) = False Then
                        Continue For
                    End If
                    If dataGridView.Columns(j).ReadOnly Then
                        Continue For
                    End If
                    If dataGridView.Rows(i).Cells(j).Value Is Nothing OrElse
                        String.IsNullOrEmpty(dataGridView.Rows(i).Cells(j).Value.ToString) Then
                        Continue For
                    End If
                    ' Duplicates are dropped, so rows "A", "B", "A" give the list ["A", "B"].
                    If Not value.Contains(dataGridView.Rows(i).Cells(j).Value.ToString) Then
                        value.Add(dataGridView.Rows(i).Cells(j).Value.ToString())
                    End If
                Next
            Next
        ElseIf type = 2 Then
            For i As Integer = 0 To gridControl.RowCount - 1
                ' Only the first column of the GridView is read, so the other columns never appear
                ' in the list.
                Dim j As Integer = 0

                If gridControl.GetRowCellValue(i, gridControl.Columns(j)) Is Nothing OrElse
                    String.IsNullOrEmpty(gridControl.GetRowCellValue(i, gridControl.Columns(j)).ToString) Then
                    Continue For
                End If

                If Not value.Contains(gridControl.GetRowCellValue(i, gridControl.Columns(j)).ToString) Then
                    value.Add(gridControl.GetRowCellValue(i, gridControl.Columns(j)).ToString)
                End If

            Next
        End If
        Return value
    End Function

    ''' <summary>
    ''' 执行委托
    ''' </summary>
    Private Sub Serch_MainHintEvent()

        If type = 1 Then
            SetDataGridView()
        ElseIf type = 2 Then
            SetGridView()
        End If

        ' After a down or up search the drop-down is rebuilt, so it reflects edits made in the
        ' grid since Init.
        If searchInt = 1 OrElse searchInt = 2 Then
            listValue = GetCellValues()
            combContent.Properties.Items.Clear()
            combContent.Properties.Items.AddRange(listValue.ToArray)
        End If
    End Sub

    Private Sub SetGridView()
        If searchInt = 3 Then
            Label3.Text = ""
            Dim itemValue As String
            Try
                itemValue = combContent.Text
            Catch ex As Exception
                Label3.Text = "参数错误"
                Label3.ForeColor = Color.Red
                Return
            End Try

            'GridView给行列控件
            For i As Integer = 0 To gridControl.RowCount - 1
                Dim j As Integer = 0
                ' Null cells are skipped, but an empty string can still match empty search text.
                If gridControl.GetRowCellValue(i, gridControl.Columns(j)) Is Nothing Then Continue For
                Dim cellvalue As String = gridControl.GetRowCellValue(i, gridControl.Columns(j)).ToString

                If combContent.Text = cellvalue Then

                    ' A hit already recorded is passed over. With "0|0" stored and rows 0 and 2
                    ' both matching, this press selects row 2 and stores "2|0".
                    If dataGridCellList.Contains(i.ToString + "|" + j.ToString) Then
                        Continue For
                    End If

                    dataGridCellList.Add(i.ToString + "|" + j.ToString)

                    gridControl.Focus()  ' 设置焦点(很重要，要不然焦点会停留在私有属性窗体上）
                    gridControl.FocusedRowHandle = i
                    gridControl.FocusedColumn = gridControl.Columns(j)
                    ' Selects just the one matched cell so that it is highlighted as well as
                    ' focused.
                    gridControl.SelectCells(i, gridControl.Columns(j), i, gridControl.Columns(j))

                    AnalogButton.AnalogButton.SetOk()

                    Return
                End If
            Next

            ' An empty record here means the text matched no cell at all since the last wrap, so
            ' the error label is shown instead of the wrap prompt.
            If dataGridCellList.Count = 0 Then
                Label3.Text = "参数错误"
                Label3.ForeColor = Color.Red
            ElseIf dataGridCellList.Count > 0 Then
                If Not NoDialog Then
                    Dim prompt As MsgBoxResult = MsgBox("全部搜索完毕,是否从头再搜？", MsgBoxStyle.YesNo)

                    If (prompt = MsgBoxResult.Yes) Then
                        NoDialog = False
                    Else
                        Return
                    End If
                End If
                dataGridCellList.Clear()
                ' After clearing the record, re-entering the handler searches from row 0 again, so
                ' the first match is selected once more.
                Serch_MainHintEvent()
            End If

        ElseIf searchInt = 4 Then
            FuzzyQuery()
        End If

        ' This also runs after the wrap branch has already recursed, so the grid may be refreshed
        ' twice.
        gridControl.RefreshData()

    End Sub

    ''' <summary>
    ''' 给表格赋值
    ''' </summary>
    Private Sub SetDataGridView()

        If searchInt = 3 Then
            Label3.Text = ""
            Dim itemValue As String
            Try
                itemValue = combContent.Text
            Catch ex As Exception
                Label3.Text = "参数错误"
                Label3.ForeColor = Color.Red
                Return
            End Try

            For i As Integer = 0 To dataGridView.RowCount - 1
                For j As Integer = 0 To dataGridView.ColumnCount - 1
                    If ((TypeOf dataGridView.Columns(j) Is DataGridViewTextBoxColumn) OrElse (TypeOf dataGridView.Columns(j) Is DataGridViewComboBoxColumn)) = False Then
                        Continue For
                    End If
                    If dataGridView.Columns(j).ReadOnly Then
                        Continue For
                    End If
                    If dataGridView.Rows(i).Cells(j).Value Is Nothing Then
                        Continue For
                    End If
                    ' The match is by cell object identity, so a cell stays marked as visited
                    ' until the record is cleared.
                    If dataGridCellList.Contains(dataGridView.Rows(i).Cells(j)) Then
                        Continue For
                    End If

                    If combContent.Text = dataGridView.Rows(i).Cells(j).Value.ToString() Then
                        ' Making the match the current cell moves the selection to it and scrolls
                        ' the grid so it is visible.
                        dataGridView.CurrentCell = dataGridView.Rows(i).Cells(j)
                        dataGridCellList.Add(dataGridView.Rows(i).Cells(j))

                        Return
                    End If
                Next
            Next

            ' As in SetGridView, an empty record means no cell matched and a non-empty one means
            ' every match has been visited.
            If dataGridCellList.Count = 0 Then
                Label3.Text = "参数错误"
                Label3.ForeColor = Color.Red
            Else
                If Not NoDialog Then
                    Dim prompt As MsgBoxResult = MsgBox("全部搜索完毕,是否从头再搜？", MsgBoxStyle.YesNo)

                    If (prompt = MsgBoxResult.Yes) Then
                        NoDialog = False
                    Else
                        Return
                    End If
                End If
                dataGridCellList.Clear()
                Serch_MainHintEvent()
            End If

        ElseIf searchInt = 4 Then
            FuzzyQuery()
        End If

        ' Runs after any search mode, including modes 1 and 2, which change nothing here.
        dataGridView.Refresh()

    End Sub


    Public Sub FuzzyQuery()
        ' Fills the drop-down with only the collected values that contain the trimmed input, using
        ' a case-sensitive substring test.
        combContent.Properties.Items.Clear()

        listValue = GetCellValues()

        Dim findValue As New List(Of String)

        Dim inputValueTrim As String

        ' For example, input " N1 " becomes "N1", which keeps "N1" and "N12" but drops "n1". Empty
        ' input keeps every value, because every string contains "".
        For Each value As String In listValue
            Try
                '此处写需要捕获错误的程序
                Dim text As String = combContent.Text
                If text Is Nothing Then Continue For
                ' Re-read and trimmed on each pass, so the result depends only on the text at the
                ' time of the call.
                inputValueTrim = text.Trim()
                If value.Contains(inputValueTrim) Then
                    findValue.Add(value)
                End If
            Catch ex As Exception
            End Try
        Next
        combContent.Properties.Items.AddRange(findValue.ToArray)
    End Sub
End Class
