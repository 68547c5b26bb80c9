' Turns a ComboBox into a floating editor for chosen cells of a DataGridView. SetGrid hooks the
' grid's key-down, cell-enter and begin-edit events, and SetColVal picks which whole columns or
' single cells the editor serves. When such a cell starts editing, the grid's own edit is
' cancelled and the combo is laid over the cell. SetItemsVal fills its list, and the key that
' started the edit seeds its text. On leaving, Validating asks CheckVal and reverts the text if it
' is rejected; Validated writes the text back to the cell and hides the combo.
Option Strict On
Option Explicit On

Public Class WGridComboBox
    Inherits System.Windows.Forms.ComboBox

    ''' <summary>
    ''' With map type 2 this returns the unshifted character for a virtual-key code, or 0 when the
    ''' key has none.
    ''' </summary>
    Public Declare Function MapVirtualKey Lib "user32" Alias "MapVirtualKeyA" (ByVal wCode As Integer, ByVal wMapType As Integer) As Integer
    '记录当前编辑的列号
    Public curCol As Integer
    '记录当前编辑的行号
    Public curRow As Integer

    Private grid As DataGridView
    Private oldCellVal As String

    ''' <summary>
    ''' Keys are column indexes as strings, such as "0"; only the keys are ever tested.
    ''' </summary>
    Private colNeed As Collection   '保存该控件应用的整列
    ''' <summary>
    ''' Keys are "col.row" strings; the stored value is empty and is never read.
    ''' </summary>
    Private cellNeed As Collection  '保存该控件应用的具体单元格

    Private preKey As Integer
    Dim isKeyDown As Boolean

    Public Event SetItemsVal(ByVal row As Integer, ByVal col As Integer)
    Public Event CheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)

    ' 设置被修改的表格（*必须*在赋值表格之前调用）
    Public Sub SetGrid(ByRef srcGrid As DataGridView)
        Me.FlatStyle = FlatStyle.Flat

        grid = srcGrid

        AddHandler grid.CellBeginEdit, AddressOf CellBeginEdit

        AddHandler grid.PreviewKeyDown, AddressOf GridPreviewKeyDown

        AddHandler grid.CellEnter, AddressOf CellEnter
    End Sub
    ' 设置指定值（列或单元格）
    Public Sub SetColVal(ByVal colVal As String)
        '    单元如下形式字符串，每个单元用";"分开，如 0.*;1.2
        '    1.2表示第一列第二行
        '    0.*表示第一列全体
        '    一般不会组合使用

        Dim aLine() As String
        Dim aCol() As String

        Dim i As Integer

        colNeed.Clear()
        cellNeed.Clear()

        aLine = colVal.Split(";"c)

        For i = 0 To aLine.Length - 1
            aCol = aLine(i).Split("."c)
            ' Each entry needs a "." or aCol(1) throws, and a repeated key makes Collection.Add
            ' throw; "0.*;1.2" puts "0" in colNeed and "1.2" in cellNeed.
            If aCol(1) = "*" Then
                colNeed.Add(aCol(0), aCol(0))
            Else
                cellNeed.Add("", aLine(i))
            End If
        Next
    End Sub
    ' 记录按下的键（对于英语等转a－Z，对于中俄等转实际值）
    Private Sub GridPreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        preKey = MapVirtualKey(CInt(e.KeyCode), 2)

        ' For A–Z the case follows Caps Lock and Shift together: Keys.A (65) with neither gives
        ' 65-65+97 = 97 ("a"), and with only one of them it stays KeyValue 65 ("A").
        If e.KeyCode >= 65 And e.KeyCode <= 90 Then
            If Control.IsKeyLocked(Keys.CapsLock) Then
                If e.Shift Then
                    preKey = CInt(e.KeyCode) - 65 + 97
                Else
                    preKey = e.KeyValue
                End If
            Else
                If Not e.Shift Then
                    preKey = CInt(e.KeyCode) - 65 + 97
                Else
                    preKey = e.KeyValue
                End If
            End If
        End If
    End Sub
    '当进入新格子的时候，初始化记录按下的键的变量，因为它适用于第一次按键
    Private Sub CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Stops a key pressed in a previous cell from seeding the text of this one.
        preKey = 0
    End Sub

    '只有进入在集合中的列才绑定该控件
    '单元格格式 0.*;1.2
    '0.* 表示列为0 所有行均可
    '1.2 表示 第2列与第3行的交叉点
    '之间用";"分隔

    '当开始编辑已经进入的单元格的时候，把它置于第一个项目
    Private Sub CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        If colNeed.Contains(CStr(e.ColumnIndex)) Or cellNeed.Contains(e.ColumnIndex & "." & e.RowIndex) Then
            curRow = e.RowIndex
            curCol = e.ColumnIndex

            ' The display rectangle is relative to the grid, so adding grid.Left/Top only lines up
            ' when the combo shares the grid's parent.
            Dim r As System.Drawing.Rectangle = grid.GetCellDisplayRectangle(grid.CurrentCell.ColumnIndex, grid.CurrentRow.Index, False)

            Left = r.Left + grid.Left
            Width = r.Width
            Top = r.Top + grid.Top
            Height = r.Height

            oldCellVal = CStr(grid.CurrentCell.Value)

            Items.Clear()

            RaiseEvent SetItemsVal(curRow, curCol)

            If preKey = 0 Then
                Text = CStr(grid.CurrentCell.Value)
            Else
                ' Seeds the text with the typed character once; clearing preKey keeps later edits
                ' from reusing it.
                Text = Chr(preKey)
                preKey = 0
                If Text = "" Then
                    Text = CStr(grid.CurrentCell.Value)
                End If
            End If

            '严禁出现ESC、RETURN等
            e.Cancel = True

            ' With the grid's edit cancelled, this combo is the only editor; the caret goes after
            ' the seeded character.
            Show()
            Focus()
            SelectionStart = 2
            isKeyDown = True
        End If
    End Sub

    '只有在进入编辑模式才有效
    Private Sub WGridComboBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If Me.Visible Then
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                Text = oldCellVal
                grid.Focus()
            ElseIf e.KeyCode = Keys.Enter Then
                ' After a rejected value isKeyDown is False, so the first Enter only re-arms it
                ' and a second Enter leaves.
                If isKeyDown Then
                    grid.Focus()
                Else
                    isKeyDown = True
                End If
            End If
        End If
    End Sub

    '离开控件的时候执行，这时候将内容写入grid
    Private Sub WGridComboBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
        ' Mono validates every child of a closing form, also this editor while no cell has opened (shown) it.
        If Not Visible Then Exit Sub
        ' Writes to the cell saved at begin-edit, not to the grid's current cell.
        grid.Rows(curRow).Cells(curCol).Value = Text
        Hide()
    End Sub

    '离开控件的时候执行，返回Cancel为追加的成员，表示是否构成合法数值
    Private Sub WGridComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' Handlers can set cancel through ByRef; if they do, focus stays here and the text goes
        ' back to the cell's stored value.
        RaiseEvent CheckVal(curRow, curCol, Text, e.Cancel)

        If e.Cancel Then
            isKeyDown = False
            Text = CStr(grid.Rows(curRow).Cells(curCol).Value)
        End If
    End Sub


    ' 建立实例
    Public Sub New()
        MyBase.New()

        '保存需要绑定控件的列（整列），保存0 1 2这样的列数
        colNeed = New Collection
        '保存控件具体的作用单元，保存如0.2 3.6等数据
        cellNeed = New Collection

        preKey = 0

        ' Starts True so the first Enter in an edit returns focus to the grid.
        isKeyDown = True

        Me.Hide()
    End Sub
End Class
