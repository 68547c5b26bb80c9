' Wires the cell, key, row-add and drop-down events of six DataGridViews (down, up, left and right
' edges, plus the length and angle grids) to re-number axes and redraw the picture. In each row,
' column 1 holds a length, column 2 holds a count, and columns 3 and 4 hold a start and an end
' axis label. On Enter, a drop-down pick or a finished edit, the first row's start label is split
' by GetPreValue into prefix and initial-value fields on AxesOrder. The matching AxesOrder routine
' then runs, and on success GeneralPic or GeneralPicAcr draws; IsOK records the outcome. Up and
' down share one set of AxesOrder fields and are always reordered as a pair, as are left and
' right, and CellEnter keeps the prior cell value in CellValue so a rejected edit can be put back.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class CreateAxesForm
    Inherits Form

#Region "窗体事件"
    ''' <summary>
    ''' Keeps the length grid numbered after rows are added: the row second from the end gets a
    ''' count of 1, and column 0 of every row before the final one gets its position plus one.
    ''' </summary>
    Private Sub grdLength_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdLength.RowsAdded
        ' Leaving at once while no cell is current means the indexes Count - 2 below are not
        ' written in that state.
        If grdLength.CurrentRow Is Nothing Then
            Return
        End If
        '将空行第三列设置为1
        grdLength.Rows(grdLength.Rows.Count - 2).Cells(2).Value = 1
        ' The loop stops at Count - 2, so the final row keeps an empty number; with four rows,
        ' rows 0 to 2 get 1, 2 and 3.
        For i = 0 To grdLength.Rows.Count - 2
            grdLength.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Same numbering as the length grid, applied to the angle grid.
    ''' </summary>
    Private Sub grdAngle_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdAngle.RowsAdded
        If grdAngle.CurrentRow Is Nothing Then
            Return
        End If
        '将空行第三列设置为1
        grdAngle.Rows(grdAngle.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdAngle.Rows.Count - 2
            grdAngle.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' The shared ComboDefValue drop-down is hidden whenever the current cell moves in any of the
    ''' five grids that can host it.
    ''' </summary>
    Private Sub grdDown_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdDown.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub

    Private Sub grdUp_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdUp.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    Private Sub grdLeft_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdLeft.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    Private Sub grdRight_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdRight.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub

    Private Sub grdLength_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdLength.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    ''' <summary>
    ''' The angle grid has its own drop-down, ComboDefValue1, so that one is hidden here instead.
    ''' </summary>
    Private Sub grdAngle_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles grdAngle.CurrentCellChanged
        ComboDefValue1.Visible = False
    End Sub
#End Region

#Region "选中行的时候新产生一列数值"
    ''' <summary>
    ''' On Enter, this extends the down grid if needed, parses the starting label and reorders the
    ''' up/down pair; nothing happens while the final row is current.
    ''' </summary>
    Private Sub grdDown_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdDown.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdDown.CurrentRow.Index = grdDown.Rows.Count - 1 Then
                ' On the last filled row, a row is appended that copies this row's length, has
                ' count 1, and takes this row's column 4 end label as its start label, so
                ' numbering continues from where the row ended.
                If grdDown.CurrentRow.Index = grdDown.Rows.Count - 2 Then
                    grdDown.Rows.Add("", grdDown.CurrentRow.Cells(1).Value, 1, grdDown.CurrentRow.Cells(4).Value)
                End If
                grdDown.CurrentCell = grdDown.Rows(grdDown.CurrentRow.Index).Cells(grdDown.CurrentCell.ColumnIndex)
                '检测输入合法性
                If GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then '模拟手动输入轴号,不填从上面填充
                    ' An empty start label on the down side falls back to the up grid's first
                    ' label, so either edge can carry the starting number; a failed parse there
                    ' ends the handler with IsOK unchanged.
                    If AxesOrder.UDInitValue = "" Then
                        If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then Return
                    End If
                    '排轴号
                    If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                        ' The picture is redrawn only when ordering succeeds; IsOK keeps whether
                        ' the latest reorder worked.
                        GeneralPic()
                        IsOK = True '可进行其他操作（删除、移动轴线等）
                    Else
                        IsOK = False
                    End If
                Else
                    ' A label that cannot be parsed ends the handler without reordering, and IsOK
                    ' keeps its earlier value.
                    Return
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the down grid's Enter handling for the left/right pair, using the LR fields and
    ''' LR_AxesOrder(grdLeft, grdRight), and falls back to the left grid's first label.
    ''' </summary>
    Private Sub grdRight_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdRight.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdRight.CurrentRow.Index = grdRight.Rows.Count - 1 Then
                If grdRight.CurrentRow.Index = grdRight.Rows.Count - 2 Then
                    grdRight.Rows.Add("", grdRight.CurrentRow.Cells(1).Value, 1, grdRight.CurrentRow.Cells(4).Value)
                End If
                grdRight.CurrentCell = grdRight.Rows(grdRight.CurrentRow.Index).Cells(grdRight.CurrentCell.ColumnIndex)
                '检测输入合法性
                If GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    If AxesOrder.LRInitValue = "" Then
                        If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then Return
                    End If
                    If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                        GeneralPic()
                        IsOK = True '可进行其他操作（删除、移动轴线等）
                    Else
                        IsOK = False
                    End If
                Else
                    Return
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the right grid's handler, but the fallback label comes from the right grid.
    ''' </summary>
    Private Sub grdLeft_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdLeft.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 1 Then
                If grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 2 Then
                    grdLeft.Rows.Add("", grdLeft.CurrentRow.Cells(1).Value, 1, grdLeft.CurrentRow.Cells(4).Value)
                End If
                grdLeft.CurrentCell = grdLeft.Rows(grdLeft.CurrentRow.Index).Cells(grdLeft.CurrentCell.ColumnIndex)
                '检测输入合法性
                If GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    If AxesOrder.LRInitValue = "" Then
                        If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then Return
                    End If
                    If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                        GeneralPic()
                        IsOK = True '可进行其他操作（删除、移动轴线等）
                    Else
                        IsOK = False
                    End If
                Else
                    Return
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The length grid has no partner grid: a Nothing or empty first label still parses as True
    ''' with an empty initial value, and a successful LengthAxesOrder is drawn with GeneralPicAcr.
    ''' </summary>
    Private Sub grdLength_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdLength.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdLength.CurrentRow.Index = grdLength.Rows.Count - 1 Then
                If grdLength.CurrentRow.Index = grdLength.Rows.Count - 2 Then
                    grdLength.Rows.Add("", grdLength.CurrentRow.Cells(1).Value, 1, grdLength.CurrentRow.Cells(4).Value)
                End If
                grdLength.CurrentCell = grdLength.Rows(grdLength.CurrentRow.Index).Cells(grdLength.CurrentCell.ColumnIndex)
                '检测输入合法性
                If GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then
                    If AxesOrder.LengthAxesOrder(grdLength) Then
                        GeneralPicAcr()
                        IsOK = True
                    Else
                        IsOK = False
                    End If
                Else
                    Return
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Angle-grid counterpart of the length handler, using the Ang fields and AngleAxesOrder.
    ''' </summary>
    Private Sub grdAngle_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdAngle.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdAngle.CurrentRow.Index = grdAngle.Rows.Count - 1 Then
                If grdAngle.CurrentRow.Index = grdAngle.Rows.Count - 2 Then
                    grdAngle.Rows.Add("", grdAngle.CurrentRow.Cells(1).Value, 1, grdAngle.CurrentRow.Cells(4).Value)
                End If
                grdAngle.CurrentCell = grdAngle.Rows(grdAngle.CurrentRow.Index).Cells(grdAngle.CurrentCell.ColumnIndex)
                If GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then
                    If AxesOrder.AngleAxesOrder(grdAngle) Then
                        GeneralPicAcr()
                        IsOK = True
                    Else
                        IsOK = False
                    End If
                Else
                    Return
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the down grid's Enter handler with the roles swapped; an empty start label here
    ''' falls back to the down grid.
    ''' </summary>
    Private Sub grdUp_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grdUp.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            If Not grdUp.CurrentRow.Index = grdUp.Rows.Count - 1 Then
                If grdUp.CurrentRow.Index = grdUp.Rows.Count - 2 Then
                    grdUp.Rows.Add("", grdUp.CurrentRow.Cells(1).Value, 1, grdUp.CurrentRow.Cells(4).Value)
                End If
                grdUp.CurrentCell = grdUp.Rows(grdUp.CurrentRow.Index).Cells(grdUp.CurrentCell.ColumnIndex)
                If GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    If AxesOrder.UDInitValue = "" Then
                        If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then Return
                    End If
                    If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                        GeneralPic()
                        IsOK = True
                    Else
                        IsOK = False
                    End If
                Else
                    Return
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The one ComboDefValue control is reused across five grids, and its Parent decides which grid
    ''' gets the picked text in column 1. The first label is not parsed again here, so ordering uses
    ''' whatever prefix and initial value AxesOrder already holds from an earlier parse.
    ''' </summary>
    Private Sub ComboDefValue_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboDefValue.SelectedIndexChanged
        If ComboDefValue.Parent Is grdDown Then
            ' Picking empty text while the final row is current does nothing, so no blank row is
            ' added.
            If grdDown.CurrentRow.Index = grdDown.Rows.Count - 1 And ComboDefValue.Text = "" Then
                Return
            End If
            ' On the final row, the text is written to column 1, a row is appended with that text
            ' and count 1, and then column 1 of the row that is current after the add is cleared.
            If grdDown.CurrentRow.Index = grdDown.Rows.Count - 1 Then
                grdDown.CurrentRow.Cells(1).Value = ComboDefValue.Text
                grdDown.Rows.Add("", ComboDefValue.Text, 1)
                grdDown.CurrentRow.Cells(1).Value = ""
            Else
                ' Any other row just takes the picked text as its column 1 value.
                grdDown.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If
            ' The down and up grids are reordered together whichever one received the pick.
            If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        ElseIf ComboDefValue.Parent Is grdUp Then
            If grdUp.CurrentRow.Index = grdUp.Rows.Count - 1 And ComboDefValue.Text = "" Then
                Return
            End If
            If grdUp.CurrentRow.Index = grdUp.Rows.Count - 1 Then
                grdUp.CurrentRow.Cells(1).Value = ComboDefValue.Text
                grdUp.Rows.Add("", ComboDefValue.Text, 1)
                grdUp.CurrentRow.Cells(1).Value = ""
            Else
                grdUp.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If
            If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        ElseIf ComboDefValue.Parent Is grdLeft Then
            If grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 1 And ComboDefValue.Text = "" Then
                Return
            End If
            If grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 1 Then
                grdLeft.CurrentRow.Cells(1).Value = ComboDefValue.Text
                grdLeft.Rows.Add("", ComboDefValue.Text, 1)
                grdLeft.CurrentRow.Cells(1).Value = ""
            Else
                grdLeft.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If
            If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        ElseIf ComboDefValue.Parent Is grdRight Then
            If grdRight.CurrentRow.Index = grdRight.Rows.Count - 1 And ComboDefValue.Text = "" Then
                Return
            End If
            If grdRight.CurrentRow.Index = grdRight.Rows.Count - 1 Then
                grdRight.CurrentRow.Cells(1).Value = ComboDefValue.Text
                grdRight.Rows.Add("", ComboDefValue.Text, 1)
                grdRight.CurrentRow.Cells(1).Value = ""
            Else
                grdRight.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If
            If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        ElseIf ComboDefValue.Parent Is grdLength Then
            If grdLength.CurrentRow.Index = grdLength.Rows.Count - 1 And ComboDefValue.Text = "" Then
                Return
            End If
            If grdLength.CurrentRow.Index = grdLength.Rows.Count - 1 Then
                grdLength.CurrentRow.Cells(1).Value = ComboDefValue.Text
                grdLength.Rows.Add("", ComboDefValue.Text, 1)
                grdLength.CurrentRow.Cells(1).Value = ""
            Else
                grdLength.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If
            If AxesOrder.LengthAxesOrder(grdLength) Then
                GeneralPicAcr()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the drop-down hides it, just as moving the current cell does.
    ''' </summary>
    Private Sub ComboDefValue_Leave(sender As Object, e As System.EventArgs) Handles ComboDefValue.Leave
        ComboDefValue.Visible = False
    End Sub
    ''' <summary>
    ''' Angle-grid version of the ComboDefValue steps, with ComboDefValue1 always tied to grdAngle.
    ''' </summary>
    Private Sub ComboDefValue1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboDefValue1.SelectedIndexChanged
        If grdAngle.CurrentRow.Index = grdAngle.Rows.Count - 1 And ComboDefValue1.Text = "" Then
            Return
        End If
        If grdAngle.CurrentRow.Index = grdAngle.Rows.Count - 1 Then
            grdAngle.CurrentRow.Cells(1).Value = ComboDefValue1.Text
            grdAngle.Rows.Add("", ComboDefValue1.Text, 1)
            grdAngle.CurrentRow.Cells(1).Value = ""
        Else
            grdAngle.CurrentRow.Cells(1).Value = ComboDefValue1.Text
        End If
        If AxesOrder.AngleAxesOrder(grdAngle) Then
            GeneralPicAcr()
            IsOK = True
        Else
            IsOK = False
        End If
    End Sub

#Region "记录编辑轴号前的数值，方便判断修改"
    '记录编辑轴号前的数值，方便判断修改
    Private Sub grdLeft_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLeft.CellEnter
        ' One CellValue field is shared by all six grids, so entering any cell overwrites it. The
        ' up and down CellEndEdit handlers write it back when an edit is rejected.
        CellValue = grdLeft.CurrentCell.Value
    End Sub
    Private Sub grdRight_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdRight.CellEnter
        CellValue = grdRight.CurrentCell.Value
    End Sub
    Private Sub grdAngle_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdAngle.CellEnter
        CellValue = grdAngle.CurrentCell.Value
    End Sub
    Private Sub grdLength_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLength.CellEnter
        CellValue = grdLength.CurrentCell.Value
    End Sub
    Private Sub grdUp_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUp.CellEnter
        CellValue = grdUp.CurrentCell.Value
    End Sub
    Private Sub grdDown_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDown.CellEnter
        CellValue = grdDown.CurrentCell.Value
    End Sub
#End Region

    '分解轴号值，确定首值和尾值
    Public Function GetPreValue(Value As String, ByRef PreValue As String, ByRef InitValue As String) As Boolean
        ' A Nothing label clears only InitValue and leaves PreValue as it was; callers treat the
        ' empty initial value as a cue to parse the partner grid.
        If Value Is Nothing Then
            InitValue = ""
            Return True
        End If
        Dim prefix As String = ""
        ' A "/" wins over "-": the prefix is everything up to and including the first "/". For
        ' example, "1/A" gives "1/" and "A", and "A-1/2" gives "A-1/" and "2".
        If Value.Contains("/") Then
            prefix = Value.Substring(0, Value.IndexOf("/"c) + 1)
            If prefix = "" Then
                Return False
            End If
            Dim rest As String = Value.Substring(Value.IndexOf("/"c) + 1)
            ' Another "/" or "-" after the first slash fails without a message, as "1/A/B" does.
            If rest.Contains("/") Or rest.Contains("-") Then
                Return False
            End If

            PreValue = prefix
            ' The prefix ends with the only "/" in the label, so Replace removes just that leading
            ' part and leaves the text after the slash.
            InitValue = Value.Replace(PreValue, "")
            Return True
        ElseIf Value.Contains("-") Then
            prefix = Value.Substring(0, Value.IndexOf("-"c) + 1)
            If prefix = "" Then
                Return False
            End If
            Dim rest As String = Value.Substring(Value.IndexOf("-"c) + 1)
            If rest.Contains("/") Or rest.Contains("-") Then
                Return False
            End If
            PreValue = prefix
            InitValue = Value.Replace(PreValue, "")
            Return True
        Else
            ' With no separator, a numeric or one-character label becomes the whole initial value
            ' with an empty prefix. "12" gives "" and "12", and "A" gives "" and "A".
            If IsNumeric(Value) = True Or Value.Length = 1 Then
                PreValue = ""
                InitValue = Value
                Return True
            ElseIf Value = "" Then
                PreValue = ""
                InitValue = ""
                Return True
            ElseIf Value.Length = 2 Then
                PreValue = Value.Substring(0, 1)
                InitValue = Value.Substring(1, Value.Length - 1)
                Return True
            Else
                ' Longer labels without a separator, such as "ABC", are the only case that shows a
                ' message before returning False.
                MsgBox("格式不支持！")
                Return False
            End If
        End If
    End Function

#Region "边线长度修改， 判断是否位等差序列"
    ''' <summary>
    ''' After an up-grid edit, this checks the length and count, fills a missing length, then
    ''' reorders automatically or keeps the typed labels, depending on LineAutoOrder.
    ''' </summary>
    Private Sub grdUp_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUp.CellEndEdit
        ' Only column 1 (length) and column 2 (count) are checked; edits to the label columns go
        ' straight to reordering.
        If grdUp.CurrentCell.ColumnIndex = 1 Or grdUp.CurrentCell.ColumnIndex = 2 Then
            Dim Str As String = ""
            ' The spacing's range test and the count's length test come before every CInt, so
            ' entries too large for it are rejected before conversion.
            If Not IsNumeric(grdUp.CurrentCell.Value) Then
                Str = "输入不合法"
            ElseIf grdUp.CurrentCell.ColumnIndex = 1 AndAlso Math.Abs(CDbl(grdUp.CurrentCell.Value)) > 9144000 Then
                Str = "请输入±9144000间的数字！"
            ElseIf grdUp.CurrentCell.ColumnIndex <> 1 AndAlso grdUp.CurrentCell.Value.ToString.Length > 6 Then
                Str = "超出运算范围"
            ElseIf CInt(grdUp.CurrentCell.Value) = 0 Then
                Str = "输入不合法"
            ElseIf grdUp.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdUp.CurrentCell.Value) > 100 OrElse CInt(grdUp.CurrentCell.Value) <= 0) Then
                Str = "请输入1到100间的数字！"
            End If
            ' After the message, a cell with no earlier value gets a default of "3000" for length
            ' or "1" for count, and processing goes on with it. A cell with an earlier value gets
            ' that value back, and the handler returns without reordering.
            If Str <> "" Then
                MsgBox(Str, , "提示")
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdUp.CurrentCell.ColumnIndex = 1 Then
                        grdUp.CurrentCell.Value = "3000"
                    ElseIf grdUp.CurrentCell.ColumnIndex = 2 Then
                        grdUp.CurrentCell.Value = "1"
                    End If
                Else
                    grdUp.CurrentCell.Value = CellValue
                    Return
                End If
            End If
        End If

        ' If a column other than length was edited on a numbered row whose length is still
        ' Nothing, the length is copied from the row above, or set to "3000" on row 0.
        If grdUp.CurrentCell.ColumnIndex <> 1 Then
            If Not grdUp.Rows(grdUp.CurrentCell.RowIndex).Cells(0).Value Is Nothing Then
                If grdUp.Rows(grdUp.CurrentCell.RowIndex).Cells(1).Value Is Nothing Then
                    If grdUp.CurrentCell.RowIndex > 0 Then
                        grdUp.Rows(grdUp.CurrentCell.RowIndex).Cells(1).Value = grdUp.Rows(grdUp.CurrentCell.RowIndex - 1).Cells(1).Value
                    Else
                        grdUp.Rows(grdUp.CurrentCell.RowIndex).Cells(1).Value = "3000"
                    End If
                End If
            End If
        End If

        ' Automatic ordering regenerates the labels through UD_AxesOrder, while the manual path
        ' keeps the typed labels and hands them to UnOrderUD.
        If LineAutoOrder.Checked Then
            ' A start label that cannot be parsed undoes the edit by writing CellValue back.
            If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                grdUp.CurrentCell.Value = CellValue
                Return
            End If
            If AxesOrder.UDInitValue = "" Then
                If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    grdUp.CurrentCell.Value = CellValue
                    Return
                End If
            End If

            If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                GeneralPic()
                ' GetPreValue leaves PreValue untouched for a Nothing label, so clearing it after
                ' drawing stops this prefix from carrying into the next reorder.
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            ' When the next row is still a filled row (index below Count - 2), its start label is
            ' set to this row's end label, chaining the typed numbering; the last filled row has
            ' no such successor.
            If grdUp.CurrentRow.Index < grdUp.Rows.Count - 2 Then
                grdUp.Rows(grdUp.CurrentRow.Index + 1).Cells(3).Value = grdUp.CurrentRow.Cells(4).Value
            End If

            If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                grdUp.CurrentCell.Value = CellValue
                Return
            End If

            If AxesOrder.UDInitValue = "" Then
                If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    grdUp.CurrentCell.Value = CellValue
                    Return
                End If
            End If

            ' After UnOrderUD, a mismatch reported by IsSameAxesNum for AxesOrder.Down and
            ' AxesOrder.Up ends the handler without drawing, leaving IsOK as it was.
            If AxesOrder.UnOrderUD(grdDown, grdUp) Then
                If AxesOrder.IsSameAxesNum(AxesOrder.Down, AxesOrder.Up) = False Then
                    Return
                End If
                GeneralPic()
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the up grid's CellEndEdit with the grids swapped; a blank start label here falls
    ''' back to the up grid.
    ''' </summary>
    Private Sub grdDown_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDown.CellEndEdit
        If grdDown.CurrentCell.ColumnIndex = 1 Or grdDown.CurrentCell.ColumnIndex = 2 Then
            Dim Str As String = ""
            If Not IsNumeric(grdDown.CurrentCell.Value) Then
                Str = "输入不合法"
            ElseIf grdDown.CurrentCell.ColumnIndex = 1 AndAlso Math.Abs(CDbl(grdDown.CurrentCell.Value)) > 9144000 Then
                Str = "请输入±9144000间的数字！"
            ElseIf grdDown.CurrentCell.ColumnIndex <> 1 AndAlso grdDown.CurrentCell.Value.ToString.Length > 6 Then
                Str = "超出运算范围"
            ElseIf CInt(grdDown.CurrentCell.Value) = 0 Then
                Str = "输入不合法"
            ElseIf grdDown.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdDown.CurrentCell.Value) > 100 OrElse CInt(grdDown.CurrentCell.Value) <= 0) Then
                Str = "请输入1到100间的数字！"
            End If
            If Str <> "" Then
                MsgBox(Str, , "提示")
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdDown.CurrentCell.ColumnIndex = 1 Then
                        grdDown.CurrentCell.Value = "3000"
                    ElseIf grdDown.CurrentCell.ColumnIndex = 2 Then
                        grdDown.CurrentCell.Value = "1"
                    End If
                Else
                    grdDown.CurrentCell.Value = CellValue
                    Return
                End If
            End If
        End If

        If grdDown.CurrentCell.ColumnIndex <> 1 Then
            If Not grdDown.Rows(grdDown.CurrentCell.RowIndex).Cells(0).Value Is Nothing Then
                If grdDown.Rows(grdDown.CurrentCell.RowIndex).Cells(1).Value Is Nothing Then
                    If grdDown.CurrentCell.RowIndex > 0 Then
                        grdDown.Rows(grdDown.CurrentCell.RowIndex).Cells(1).Value = grdDown.Rows(grdDown.CurrentCell.RowIndex - 1).Cells(1).Value
                    Else
                        grdDown.Rows(grdDown.CurrentCell.RowIndex).Cells(1).Value = "3000"
                    End If
                End If
            End If
        End If

        ' Same automatic ordering as the up grid, reading the down grid's first label first.
        If LineAutoOrder.Checked Then
            If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                grdDown.CurrentCell.Value = CellValue
                Return
            End If
            If AxesOrder.UDInitValue = "" Then
                If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    grdDown.CurrentCell.Value = CellValue
                    Return
                End If
            End If

            If AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                GeneralPic()
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            ' Same chaining of a row's end label into the next row's start label for the down
            ' grid.
            If grdDown.CurrentRow.Index < grdDown.Rows.Count - 2 Then
                grdDown.Rows(grdDown.CurrentRow.Index + 1).Cells(3).Value = grdDown.CurrentRow.Cells(4).Value
            End If

            If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                grdDown.CurrentCell.Value = CellValue
                Return
            End If

            If AxesOrder.UDInitValue = "" Then
                If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    grdDown.CurrentCell.Value = CellValue
                    Return
                End If
            End If

            If AxesOrder.UnOrderUD(grdDown, grdUp) Then
                If AxesOrder.IsSameAxesNum(AxesOrder.Down, AxesOrder.Up) = False Then
                    Return
                End If
                GeneralPic()
                AxesOrder.UDPreValue = ""
                ' Unlike the up grid's handler, the manual path here also clears UDInitValue after
                ' drawing.
                AxesOrder.UDInitValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub
#End Region

End Class
