' A dialog for editing catalogue column headers in a DevExpress grid, along with the font, text
' size, column height and rows-per-page settings. The caller fills dataList, colHeight,
' oldfontstyle and beforeValue before the form loads. Load binds the list to the grid, clamps the
' height and fills the font controls. The move, add and delete buttons reorder rows only by
' rewriting each row's OrderId and then refreshing the grid. Apply and Confirm copy the controls
' and grid rows into the single fontstyle object and hand it to SheetCatalogue. Confirm also
' closes the dialog with OK.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid.Views.Grid
Imports NewUserControlProjectLorleRel
Public Class HeaderSet
    ''' <summary>
    ''' The caller's header list, bound as the grid's data source at load. The handlers below read
    ''' the list back through GridView1.DataSource, so they edit these same row objects.
    ''' </summary>
    Public dataList As List(Of HeaderClass)
    ''' <summary>
    ''' colHeight arrives as text and is parsed with CDbl at load. fontstyle is created once and
    ''' refilled by every Apply or Confirm, so SheetCatalogue ends up holding this form's object.
    ''' oldfontstyle holds the earlier settings and may be Nothing.
    ''' </summary>
    Public colHeight As String, fontstyle As New FontStyle(), oldfontstyle As FontStyle
    ''' <summary>
    ''' Value a row's title falls back to when it duplicates another row. Nothing in this class
    ''' assigns it.
    ''' </summary>
    Public beforeValue As String
#Region "窗体加载"
    Private Sub HeaderSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DevOperatingClass.SetGridViewAppearance(GridView1)
        '禁用多选
        GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.None

        GridControl1.DataSource = dataList

        Dim min = 37.0
        Dim max = 59400.0
        ' Heights below 37.5 are replaced with 100, and heights above 59400 are capped at 59400.
        ' For example, 20 becomes 100 and 70000 becomes 59400.
        If CDbl(colHeight) < min + 0.5 Then
            colHeight = 100
        ElseIf CDbl(colHeight) > max Then
            colHeight = 59400
        End If
        ColumnHeight.Text = colHeight

        '初始化文字输入框
        SetFontCombobox()
    End Sub


    '设置文字样式下拉框
    Private Sub SetFontCombobox()
        Dim fc As Text.InstalledFontCollection = New Text.InstalledFontCollection
        Dim fontList() As FontFamily = fc.Families
        '第一种 获取当前系统安装的字体集合
        For Each font As FontFamily In fontList
            FontStyleCom.Properties.Items.Add(font.Name)
        Next

        ' Saved settings count only when MaxRow differs from its default. Otherwise the font falls
        ' back to 仿宋 if it is installed, and to the first installed family if not.
        If oldfontstyle IsNot Nothing AndAlso oldfontstyle.MaxRow <> Nothing Then
            FontStyleCom.Text = oldfontstyle.textStyle
        Else
            If FontStyleCom.Properties.Items.Contains("仿宋") Then
                FontStyleCom.Text = "仿宋"
            Else
                FontStyleCom.SelectedIndex = 0
                FontStyleCom.Text = FontStyleCom.SelectedText
            End If

        End If

        '文字大小
        If oldfontstyle IsNot Nothing Then
            If oldfontstyle.MaxRow <> Nothing Then
                ' Saved text sizes are clamped to 0.25–386 before display.
                If oldfontstyle.textSize < 0.25 Then
                    oldfontstyle.textSize = 0.25
                ElseIf oldfontstyle.textSize > 386 Then
                    oldfontstyle.textSize = 386
                End If
                TextSize.Text = oldfontstyle.textSize
                MaxRow.Text = oldfontstyle.MaxRow
            End If
        Else
            TextSize.Text = 1

        End If

    End Sub

    '上下移动操作
    Private Sub UpBtn_Click(sender As Object, e As EventArgs) Handles UpBtn.Click
        '选择的行
        Dim rows = GridView1.GetSelectedRows()
        '选择数据源
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        ' Each selected row swaps OrderId with the row just above it. The whole loop stops at the
        ' first row that has no row above or that shares its neighbour's OrderId.
        For i As Integer = 0 To rows.Count - 1
            Dim rowHandle = rows(i)
            If GridView1.IsGroupRow(rowHandle) Then Continue For
            Dim row As HeaderClass = GridView1.GetRow(rowHandle)
            Dim beforeRow As HeaderClass = GridView1.GetRow(rowHandle - 1)
            If beforeRow Is Nothing Then Exit Sub
            If row.OrderId = beforeRow.OrderId Then Exit Sub
            Dim temp = row.OrderId
            row.OrderId = beforeRow.OrderId
            beforeRow.OrderId = temp
            GridControl1.RefreshDataSource()
        Next
    End Sub
    Private Sub DownBtn_Click(sender As Object, e As EventArgs) Handles DownBtn.Click
        Dim rows = GridView1.GetSelectedRows()
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        ' Mirrors the Up handler, walking the selection from last to first and swapping each row
        ' with the one below it. It stops at the last row or at an equal OrderId.
        For i As Integer = rows.Count - 1 To 0 Step -1
            Dim rowHandle = rows(i)
            If GridView1.IsGroupRow(rowHandle) Then Continue For
            Dim row As HeaderClass = GridView1.GetRow(rowHandle)
            Dim afterRow As HeaderClass = GridView1.GetRow(rowHandle + 1)
            If afterRow Is Nothing Then Exit Sub
            If row.OrderId = afterRow.OrderId Then Exit Sub
            Dim temp = row.OrderId
            row.OrderId = afterRow.OrderId
            afterRow.OrderId = temp
            GridControl1.RefreshDataSource()
        Next

    End Sub
    '删除
    Private Sub delBtn_Click(sender As Object, e As EventArgs) Handles delBtn.Click
        GridView1.DeleteSelectedRows()
        ' After deletion, the row that now has focus is selected, so a selection remains for the
        ' next action.
        GridView1.SelectRow(GridView1.GetRowHandle(GridView1.GetFocusedDataSourceRowIndex))
    End Sub
    '新增
    Private Sub newBtn_Click(sender As Object, e As EventArgs) Handles newBtn.Click
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        ' The new row gets OrderId one above the largest in use (1 when empty), width 1000 and ratio 0.7.
        Dim newId = 1
        ' GetMajorMaxOrMin(False) returns the list index of the largest OrderId. For example, with
        ' ids 2, 5 and 3 it returns index 1, so the new row gets 6.
        If dataList.Count > 0 Then newId = dataList(GetMajorMaxOrMin(False)).OrderId + 1
        Dim header = New HeaderClass(newId, "", "", 1000, 0.7)
        dataList.Add(header)
        GridControl1.RefreshDataSource()
        ' Clears the old selection so that only the new row, at the end of the list, is selected
        ' and focused.
        Dim selectedRows = GridView1.GetSelectedRows()
        For Each selectedHandle In selectedRows
            GridView1.UnselectRow(selectedHandle)
        Next
        GridView1.SelectRow(dataList.Count - 1)
        GridView1.FocusedRowHandle = dataList.Count - 1
    End Sub
#End Region

#Region "置顶底"
    '置顶
    Private Sub upTop_Click(sender As Object, e As EventArgs) Handles upTop.Click
        Dim rows = GridView1.GetSelectedRows()
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        For i As Integer = 0 To rows.Count - 1
            Dim rowHandle = rows(i)
            Dim row As HeaderClass = GridView1.GetRow(rowHandle)
            ' GetMajorMaxOrMin(True) gives the index of the smallest OrderId, and each selected
            ' row is set one below it. Because the minimum is looked up again on every pass, ids 1
            ' to 4 with rows 3 and 4 selected become 0 and -1.
            Dim handle = GridView1.GetRowHandle(GetMajorMaxOrMin(True))
            Dim lastRow As HeaderClass = GridView1.GetRow(handle)
            Dim temp = row.OrderId
            row.OrderId = lastRow.OrderId - 1
            GridControl1.RefreshDataSource()
        Next
    End Sub
    '置底
    Private Sub downBottom_Click(sender As Object, e As EventArgs) Handles downBottom.Click
        Dim rows = GridView1.GetSelectedRows()
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        For i As Integer = 0 To rows.Count - 1
            Dim rowHandle = rows(i)
            Dim row As HeaderClass = GridView1.GetRow(rowHandle)

            ' Moves each selected row one past the current largest OrderId. For example, with a
            ' maximum of 4, the first selected row becomes 5 and the next becomes 6.
            Dim handle = GridView1.GetRowHandle(GetMajorMaxOrMin(False))
            Dim lastRow As HeaderClass = GridView1.GetRow(handle)
            Dim temp = row.OrderId
            row.OrderId = lastRow.OrderId + 1
            GridControl1.RefreshDataSource()
        Next
    End Sub
    '获取最大最小的索引
    Private Function GetMajorMaxOrMin(isMAX As Boolean)
        Dim maxOrMin As Integer = 0
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        Dim temp As Double = Double.MinValue
        Dim tmepMin As Double = Double.MaxValue
        For i As Integer = 0 To dataList.Count - 1

            If dataList(i).OrderId < tmepMin AndAlso isMAX Then
                tmepMin = dataList(i).OrderId
                maxOrMin = i
            End If
            If dataList(i).OrderId > temp And isMAX = False Then
                temp = dataList(i).OrderId
                maxOrMin = i
            End If
        Next
        Return maxOrMin
    End Function

#End Region

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        Me.Close()
    End Sub
    '点选框变化
    Private Sub ComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox.SelectedValueChanged
        Dim info = CType(sender, DevExpress.XtraEditors.ComboBoxEdit).Text

        Dim focusRow As HeaderClass = GridView1.GetFocusedRow
        Dim dataList As List(Of HeaderClass) = GridView1.DataSource
        ' Rows with the focused row's OrderId are skipped. When any other row already shows the
        ' chosen title, that other row's TitleMessage is reset to beforeValue.
        For Each dim1 In dataList
            If dim1.OrderId = focusRow.OrderId Then Continue For
            If dim1.TitleMessage = info Then
                MsgBox("图框信息不能重复添加", MsgBoxStyle.Information, "提示")
                dim1.TitleMessage = beforeValue
            End If
        Next
        GridControl1.RefreshDataSource()
    End Sub
    '点击
    Private Sub ComboBox_MouseDown(sender As Object, e As MouseEventArgs) Handles ComboBox.MouseDown
        Dim strmsg = CType(sender, DevExpress.XtraEditors.ComboBoxEdit).Text

    End Sub

    '应用按钮
    Private Sub Apply_Click(sender As Object, e As EventArgs) Handles Apply.Click
        fontstyle.textStyle = FontStyleCom.Text
        fontstyle.textSize = TextSize.Text
        fontstyle.columnHeight = ColumnHeight.Text
        fontstyle.MaxRow = MaxRow.Text
        ' Collects every grid row by handle, in the grid's current display order, and applies them
        ' to the owner's grid right away, so the owner must be a SheetCatalogue.
        Dim rows = GridView1.RowCount()
        Dim dataList As New List(Of HeaderClass)
        For i = 0 To rows - 1
            dataList.Add(GridView1.GetRow(i))
        Next
        fontstyle.listHeader = dataList
        Dim firstform = CType(Owner, SheetCatalogue)
        CataLogue.ApplyToGridControl(fontstyle.listHeader, firstform.SheetGrid, firstform.sheetData, True)
        SheetCatalogue.fontstyle = fontstyle
    End Sub
    '确定按钮
    Private Sub Confirm_Click(sender As Object, e As EventArgs) Handles Confirm.Click
        fontstyle.textStyle = FontStyleCom.Text
        fontstyle.textSize = TextSize.Text
        fontstyle.columnHeight = ColumnHeight.Text
        fontstyle.MaxRow = MaxRow.Text
        Dim rows = GridView1.RowCount()
        Dim dataList As New List(Of HeaderClass)
        For i = 0 To rows - 1
            ' Unlike Apply, rows with an empty CataHeader are dropped from the result that is
            ' handed back.
            If CType(GridView1.GetRow(i), HeaderClass).CataHeader = "" Then Continue For
            dataList.Add(GridView1.GetRow(i))
        Next
        Dim firstform = CType(Owner, SheetCatalogue)
        fontstyle.listHeader = dataList
        SheetCatalogue.fontstyle = fontstyle
        Me.DialogResult = DialogResult.OK
    End Sub

#Region "验证输入"
    '列高度
    Private Sub ColumnHeight_Validating(sender As Object, e As CancelEventArgs) Handles ColumnHeight.Validating
        Dim str = CType(sender, DevExpress.XtraEditors.TextEdit).Text
        If Not IsNumeric(str) Then
            Tips(sender)
            Exit Sub
        End If
        Dim min = 37
        Dim max = 59400.0
        ' Accepted heights run from 37.5 to 59400, matching the clamp used at load. e.Cancel is
        ' never set, so Tips replaces a bad value with 1000 instead of keeping focus in the box.
        If CDbl(str) < min + 0.5 Or CDbl(str) > max Then
            Tips(sender)
        End If

    End Sub
    '每页最大行数
    Private Sub MaxRow_Validating(sender As Object, e As CancelEventArgs) Handles MaxRow.Validating
        ' The pattern admits only positive whole numbers without a leading zero. For example, 12
        ' passes, while 012 and 2.0 fail and reset the box to 20.
        Dim pattern As String = "^[1-9]\d*$"
        Dim regex As Regex = New Regex(pattern)

        Dim str = CType(sender, DevExpress.XtraEditors.TextEdit).Text
        If Not IsNumeric(str) Then
            Tips(sender)
            Exit Sub
        End If
        If Not regex.IsMatch(str) Then
            Tips(sender)
        End If
    End Sub
    '提示
    Private Sub Tips(sender As Object, Optional ByVal colh As Double = 0)
        If CType(sender, DevExpress.XtraEditors.TextEdit).Name = "TextSize" Then
            If colh = 0.0 Then
                Exit Sub
            End If
            MsgBox("文字大小应为0.25-" & 386 & "的正数", MsgBoxStyle.Information, "提示")
            CType(sender, DevExpress.XtraEditors.TextEdit).Text = 0.25
        ElseIf CType(sender, DevExpress.XtraEditors.TextEdit).Name = "ColumnHeight" Then
            MsgBox("请输入合适的列高", MsgBoxStyle.Information, "提示")
            CType(sender, DevExpress.XtraEditors.TextEdit).Text = 1000
        Else
            MsgBox("请输入非0正整数", MsgBoxStyle.Information, "提示")
            CType(sender, DevExpress.XtraEditors.TextEdit).Text = 20
        End If
    End Sub

    'textsize只能是数字
    Private Sub TextSize_KeyDown(sender As Object, e As KeyEventArgs) Handles TextSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim str = CType(sender, DevExpress.XtraEditors.TextEdit).Text
            If Not IsNumeric(str) Then
                Tips(sender, 386)
                Exit Sub
            End If
            ' Accepts sizes from 0.2356 to 385.974, so 0.24 is kept while 0.2 is reset to 0.25.
            ' This runs when Enter is pressed, and Validating repeats the check when focus leaves.
            If CDbl(str) < 0.2356 OrElse CDbl(str) > 385.974 Then
                Tips(sender, 386)
            End If
        End If
    End Sub


    '列宽、宽度比例
    ''' <summary>
    ''' 数值只能为大于0的正数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' Columns are recognised by caption. A width ratio must satisfy 0 < value ≤ 1, and
        ' anything else is reset to 0.7.
        If e.Column.Caption = "宽度比例" Then
            If IsNumeric(e.Value) = False Then
                MsgBox("请输入大于0且小于等于1的数", MsgBoxStyle.Information, "提示")
                GridView1.SetRowCellValue(e.RowHandle, e.Column, "0.7")
            Else
                If e.Value < 0 OrElse e.Value > 1 OrElse e.Value = 0 Then
                    MsgBox("请输入大于0且小于等于1的数", MsgBoxStyle.Information, "提示")
                    GridView1.SetRowCellValue(e.RowHandle, e.Column, "0.7")
                End If
            End If

        ElseIf e.Column.Caption = "列宽(mm)" Then
            ' The two lists are parallel, so a rejected width falls back to the default for the
            ' focused row's header. For example, 图纸名称 gives index 3, which resets to 9450, and an
            ' unknown header stays at index 0, which gives 800.
            Dim defaultheaderList = New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图幅", "版本", "版本日期", "备注"}
            Dim defaultWidthList = New List(Of String) From {"800", "2850", "2850", "9450", "1200", "1000", "1500", "2600"}
            Dim index = 0
            Dim focusRow As HeaderClass = GridView1.GetFocusedRow
            For i = 0 To defaultheaderList.Count - 1
                If defaultheaderList(i) = focusRow.CataHeader Then
                    index = i
                End If
            Next
            If IsNumeric(e.Value) = False Then

                MsgBox("请输入大于0的正数", MsgBoxStyle.Information, "提示")
                GridView1.SetRowCellValue(e.RowHandle, e.Column, (defaultWidthList(index)))
            Else
                If e.Value < 0 OrElse e.Value = 0 Then

                    MsgBox("请输入大于0的正数", MsgBoxStyle.Information, "提示")
                    GridView1.SetRowCellValue(e.RowHandle, e.Column, (defaultWidthList(index)))
                End If
            End If

        End If
    End Sub

    '序号不允许编辑图框信息
    Private Sub ComboBox_QueryPopUp(sender As Object, e As CancelEventArgs) Handles ComboBox.QueryPopUp
        Dim focusRow As HeaderClass = GridView1.GetFocusedRow
        ' The dropdown never opens on the 序号 row, so its header information cannot be changed
        ' through the combo box.
        If focusRow.CataHeader = "序号" Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TextSize_Validating_1(sender As Object, e As CancelEventArgs) Handles TextSize.Validating
        Dim str = CType(sender, DevExpress.XtraEditors.TextEdit).Text
        If Not IsNumeric(str) Then
            Tips(sender, 386)
            Exit Sub
        End If
        If (CDbl(str) < 0.2356 OrElse CDbl(str) > 385.974) Then
            Tips(sender, 386)
        End If
    End Sub
#End Region


End Class
