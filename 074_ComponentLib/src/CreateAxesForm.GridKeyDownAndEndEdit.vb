' Handles Enter, cell-entry, end-of-edit and combo-choice events for six label grids. Each event
' parses the first row's column 3 label into a prefix and start value kept on AxesOrder, then asks
' AxesOrder to order the grids. Up and down share UDPreValue/UDInitValue and left and right share
' LRPreValue/LRInitValue, so each handler parses its own grid first and falls back to the partner
' grid's first label when the start value comes back empty; length and angle have no partner. A
' successful order redraws with GeneralPic or GeneralPicAcr and sets IsOK True, a failed one sets
' IsOK False, and a failed parse exits leaving IsOK unchanged. CellEnter must run before
' CellEndEdit, because it saves the prior cell value into CellValue, which end-of-edit handlers
' write back on rejected input.
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' On Enter, appends a row when the caret is on the row before the last, then orders the
    ''' up/down pair; other keys are ignored. UD_AxesOrder receives grdDown then grdUp, the same
    ''' argument order grdUp's handler uses.
    ''' </summary>
    Private Sub grdDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdDown.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter on the last row does nothing: no row is appended and no ordering runs.
            If (Me.grdDown.CurrentRow.Index = (Me.grdDown.Rows.Count - 1)) Then Exit Sub

            ' Example with zero-based columns: three filled rows plus the last row give Count 4,
            ' so Enter on index 2 appends a row of "", the current column 1 value, 1, and the
            ' current row's column 4 value in column 3, chaining one row's column 4 into the next
            ' row's column 3 as CellEndEdit's manual path also does.
            If (Me.grdDown.CurrentRow.Index = (Me.grdDown.Rows.Count - 2)) Then
                Me.grdDown.Rows.Add("", Me.grdDown.CurrentRow.Cells(1).Value, 1, Me.grdDown.CurrentRow.Cells(4).Value)
            End If
            ' Keeps the current cell on the row and column where Enter was pressed, after any row
            ' was appended.
            Me.grdDown.CurrentCell = Me.grdDown.Rows(grdDown.CurrentRow.Index).Cells(grdDown.CurrentCell.ColumnIndex)

            ' Row 0 column 3 is parsed into the shared UDPreValue/UDInitValue; a False result,
            ' from a second separator or an unsupported format, stops here with IsOK untouched.
            If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            ' An empty start value means grdDown's first label was Nothing or blank, so grdUp's
            ' first label supplies prefix and start instead; when that label is Nothing too,
            ' GetPreValue leaves the prefix as the first call set it.
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            End If

            ' IsOK reflects only the outcome of this ordering step, not the row append above.
            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same Enter flow as grdDown's, for the left/right pair: grdRight's first label is parsed into
    ''' LRPreValue/LRInitValue, grdLeft's is the fallback, and LR_AxesOrder takes grdLeft first.
    ''' </summary>
    Private Sub grdRight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdRight.KeyDown
        If e.KeyCode = Keys.Enter Then
            If (Me.grdRight.CurrentRow.Index = (Me.grdRight.Rows.Count - 1)) Then Exit Sub

            If (Me.grdRight.CurrentRow.Index = (Me.grdRight.Rows.Count - 2)) Then
                Me.grdRight.Rows.Add("", Me.grdRight.CurrentRow.Cells(1).Value, 1, Me.grdRight.CurrentRow.Cells(4).Value)
            End If
            Me.grdRight.CurrentCell = Me.grdRight.Rows(grdRight.CurrentRow.Index).Cells(grdRight.CurrentCell.ColumnIndex)

            If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            ' Fallback to grdLeft's first label when grdRight's yields no start value.
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            End If

            If AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of grdRight's handler with the parse order swapped; LR_AxesOrder still receives
    ''' grdLeft before grdRight.
    ''' </summary>
    Private Sub grdLeft_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdLeft.KeyDown
        If e.KeyCode = Keys.Enter Then
            If (Me.grdLeft.CurrentRow.Index = (Me.grdLeft.Rows.Count - 1)) Then Exit Sub

            If (Me.grdLeft.CurrentRow.Index = (Me.grdLeft.Rows.Count - 2)) Then
                Me.grdLeft.Rows.Add("", Me.grdLeft.CurrentRow.Cells(1).Value, 1, Me.grdLeft.CurrentRow.Cells(4).Value)
            End If
            Me.grdLeft.CurrentCell = Me.grdLeft.Rows(grdLeft.CurrentRow.Index).Cells(grdLeft.CurrentCell.ColumnIndex)

            If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            End If

            If AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter flow for the length grid, which has no partner: an empty start value goes on to
    ''' LengthAxesOrder as is, and success redraws through GeneralPicAcr instead of GeneralPic.
    ''' </summary>
    Private Sub grdLength_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdLength.KeyDown
        If e.KeyCode = Keys.Enter Then
            If (Me.grdLength.CurrentRow.Index = (Me.grdLength.Rows.Count - 1)) Then Exit Sub

            If (Me.grdLength.CurrentRow.Index = (Me.grdLength.Rows.Count - 2)) Then
                Me.grdLength.Rows.Add("", Me.grdLength.CurrentRow.Cells(1).Value, 1, Me.grdLength.CurrentRow.Cells(4).Value)
            End If
            Me.grdLength.CurrentCell = Me.grdLength.Rows(grdLength.CurrentRow.Index).Cells(grdLength.CurrentCell.ColumnIndex)

            If GetPreValue(Me.grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) = False Then Exit Sub

            If AxesOrder.LengthAxesOrder(Me.grdLength) = True Then
                Call GeneralPicAcr()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same single-grid flow as grdLength, using the AngPreValue/AngInitValue pair and
    ''' AngleAxesOrder.
    ''' </summary>
    Private Sub grdAngle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdAngle.KeyDown
        If e.KeyCode = Keys.Enter Then
            If (Me.grdAngle.CurrentRow.Index = (Me.grdAngle.Rows.Count - 1)) Then Exit Sub

            If (Me.grdAngle.CurrentRow.Index = (Me.grdAngle.Rows.Count - 2)) Then
                Me.grdAngle.Rows.Add("", Me.grdAngle.CurrentRow.Cells(1).Value, 1, Me.grdAngle.CurrentRow.Cells(4).Value)
            End If
            Me.grdAngle.CurrentCell = Me.grdAngle.Rows(grdAngle.CurrentRow.Index).Cells(grdAngle.CurrentCell.ColumnIndex)

            If GetPreValue(Me.grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) = False Then Exit Sub

            If AxesOrder.AngleAxesOrder(Me.grdAngle) = True Then
                Call GeneralPicAcr()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of grdDown's Enter handler: grdUp's own first label is tried before grdDown's, while
    ''' UD_AxesOrder still gets grdDown then grdUp.
    ''' </summary>
    Private Sub grdUp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdUp.KeyDown
        If e.KeyCode = Keys.Enter Then
            If (Me.grdUp.CurrentRow.Index = (Me.grdUp.Rows.Count - 1)) Then Exit Sub

            If (Me.grdUp.CurrentRow.Index = (Me.grdUp.Rows.Count - 2)) Then
                Me.grdUp.Rows.Add("", Me.grdUp.CurrentRow.Cells(1).Value, 1, Me.grdUp.CurrentRow.Cells(4).Value)
            End If
            Me.grdUp.CurrentCell = Me.grdUp.Rows(grdUp.CurrentRow.Index).Cells(grdUp.CurrentCell.ColumnIndex)

            If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            End If

            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a choice from the shared combo to column 1 of whichever grid hosts it, found through
    ''' its Parent, then orders that grid's pair as Enter does. A Parent matching none of the five
    ''' grids tested leaves everything unchanged; grdAngle is served by ComboDefValue1.
    ''' </summary>
    Private Sub ComboDefValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDefValue.SelectedIndexChanged
        If ComboDefValue.Parent Is Me.grdDown Then
            ' Choosing an empty entry while on the last row is ignored, so no blank row gets
            ' appended.
            If (Me.grdDown.CurrentRow.Index = (Me.grdDown.Rows.Count - 1)) And ComboDefValue.Text = "" Then Exit Sub
            ' On the last row the choice is written, a row holding it with 1 in column 2 is
            ' appended, and column 1 of the current row is cleared again, leaving the last row
            ' blank for the next pick; on other rows the choice simply replaces column 1.
            If (Me.grdDown.CurrentRow.Index = (Me.grdDown.Rows.Count - 1)) Then
                Me.grdDown.CurrentRow.Cells(1).Value = ComboDefValue.Text
                Me.grdDown.Rows.Add("", ComboDefValue.Text, 1)
                Me.grdDown.CurrentRow.Cells(1).Value = ""
            Else
                Me.grdDown.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If

            ' As with Enter, the shared prefix and start value are read again from the first
            ' labels before ordering, and a failed parse exits with no reorder.
            If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            End If
            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If

        ElseIf ComboDefValue.Parent Is Me.grdUp Then

            ' Same steps for grdUp, whose own first label is parsed before grdDown's.
            If (Me.grdUp.CurrentRow.Index = (Me.grdUp.Rows.Count - 1)) And ComboDefValue.Text = "" Then Exit Sub
            If (Me.grdUp.CurrentRow.Index = (Me.grdUp.Rows.Count - 1)) Then
                Me.grdUp.CurrentRow.Cells(1).Value = ComboDefValue.Text
                Me.grdUp.Rows.Add("", ComboDefValue.Text, 1)
                Me.grdUp.CurrentRow.Cells(1).Value = ""
            Else
                Me.grdUp.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If

            If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Exit Sub
            End If

            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If

        ElseIf ComboDefValue.Parent Is Me.grdLeft Then

            ' Same steps for grdLeft, with grdRight's first label as the fallback and LR_AxesOrder
            ' ordering the pair.
            If (Me.grdLeft.CurrentRow.Index = (Me.grdLeft.Rows.Count - 1)) And ComboDefValue.Text = "" Then Exit Sub
            If (Me.grdLeft.CurrentRow.Index = (Me.grdLeft.Rows.Count - 1)) Then
                Me.grdLeft.CurrentRow.Cells(1).Value = ComboDefValue.Text
                Me.grdLeft.Rows.Add("", ComboDefValue.Text, 1)
                Me.grdLeft.CurrentRow.Cells(1).Value = ""
            Else
                Me.grdLeft.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If

            If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            End If

            If AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If

        ElseIf ComboDefValue.Parent Is Me.grdRight Then

            ' Same steps for grdRight, parsing its own first label before grdLeft's.
            If (Me.grdRight.CurrentRow.Index = (Me.grdRight.Rows.Count - 1)) And ComboDefValue.Text = "" Then Exit Sub
            If (Me.grdRight.CurrentRow.Index = (Me.grdRight.Rows.Count - 1)) Then
                Me.grdRight.CurrentRow.Cells(1).Value = ComboDefValue.Text
                Me.grdRight.Rows.Add("", ComboDefValue.Text, 1)
                Me.grdRight.CurrentRow.Cells(1).Value = ""
            Else
                Me.grdRight.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If

            If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Exit Sub
            End If

            If AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight) = True Then
                Call GeneralPic()
                IsOK = True
            Else
                IsOK = False
            End If

        ElseIf ComboDefValue.Parent Is Me.grdLength Then

            ' The length grid has no partner, so there is no fallback parse, and success redraws
            ' through GeneralPicAcr.
            If (Me.grdLength.CurrentRow.Index = (Me.grdLength.Rows.Count - 1)) And ComboDefValue.Text = "" Then Exit Sub
            If (Me.grdLength.CurrentRow.Index = (Me.grdLength.Rows.Count - 1)) Then
                Me.grdLength.CurrentRow.Cells(1).Value = ComboDefValue.Text
                Me.grdLength.Rows.Add("", ComboDefValue.Text, 1)
                Me.grdLength.CurrentRow.Cells(1).Value = ""
            Else
                Me.grdLength.CurrentRow.Cells(1).Value = ComboDefValue.Text
            End If

            If GetPreValue(Me.grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) = False Then Exit Sub

            If AxesOrder.LengthAxesOrder(Me.grdLength) = True Then
                Call GeneralPicAcr()
                IsOK = True
            Else
                IsOK = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Counterpart of ComboDefValue for grdAngle alone, with no Parent test: the choice goes to
    ''' column 1 of grdAngle's current row, then AngleAxesOrder orders it and GeneralPicAcr redraws.
    ''' </summary>
    Private Sub ComboDefValue1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDefValue1.SelectedIndexChanged
        If (Me.grdAngle.CurrentRow.Index = (Me.grdAngle.Rows.Count - 1)) And ComboDefValue1.Text = "" Then Exit Sub
        If (Me.grdAngle.CurrentRow.Index = (Me.grdAngle.Rows.Count - 1)) Then
            Me.grdAngle.CurrentRow.Cells(1).Value = ComboDefValue1.Text
            Me.grdAngle.Rows.Add("", ComboDefValue1.Text, 1)
            Me.grdAngle.CurrentRow.Cells(1).Value = ""
        Else
            Me.grdAngle.CurrentRow.Cells(1).Value = ComboDefValue1.Text
        End If

        If GetPreValue(Me.grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) = False Then Exit Sub

        If AxesOrder.AngleAxesOrder(Me.grdAngle) = True Then
            Call GeneralPicAcr()
            IsOK = True
        Else
            IsOK = False
        End If
    End Sub


    ''' <summary>
    ''' Saves the entered cell's value into CellValue, the one slot that CellEndEdit writes back on
    ''' rejection; all six grids share it, so it holds whichever cell was entered most recently.
    ''' </summary>
    Private Sub grdLeft_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLeft.CellEnter
        CellValue = Me.grdLeft.CurrentCell.Value
    End Sub

    Private Sub grdRight_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdRight.CellEnter
        CellValue = Me.grdRight.CurrentCell.Value
    End Sub

    Private Sub grdAngle_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdAngle.CellEnter
        CellValue = Me.grdAngle.CurrentCell.Value
    End Sub

    Private Sub grdLength_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLength.CellEnter
        CellValue = Me.grdLength.CurrentCell.Value
    End Sub

    Private Sub grdUp_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUp.CellEnter
        CellValue = Me.grdUp.CurrentCell.Value
    End Sub

    ''' <summary>
    ''' Needed for grdDown_CellEndEdit, which restores this value on invalid input or a failed
    ''' parse.
    ''' </summary>
    Private Sub grdDown_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDown.CellEnter
        CellValue = Me.grdDown.CurrentCell.Value
    End Sub

    ''' <summary>
    ''' Splits a label into a prefix (PreValue) and a start value (InitValue), both ByRef so results
    ''' land straight in the AxesOrder fields passed in; returns True when the label is usable.
    ''' </summary>
    Function GetPreValue(ByVal Value As String, ByRef PreValue As String, ByRef InitValue As String) As Boolean
        ' Nothing clears only the start value; the prefix keeps whatever it held, so a prefix
        ' parsed earlier survives.
        If Value Is Nothing Then
            InitValue = ""
            Return True
        End If

        Dim PresetValue As String = ""
        ' Example: "A/3" gives "A/" and "3"; "A-1/2" also lands here because '/' is tested first,
        ' giving "A-1/" and "2"; "A/3/4" and "A/1-2" return False since the remainder holds
        ' another separator.
        If Value.Contains("/") Then
            PresetValue = Value.Substring(0, (Value.IndexOf("/"c) + 1))
            If PresetValue = "" Then Return False
            Dim InitialValue As String = Value.Substring(Value.IndexOf("/"c) + 1)
            If InitialValue.Contains("/") Or InitialValue.Contains("-") Then
                Return False
            End If
            PreValue = PresetValue
            ' The prefix ends with the only '/' and the checked remainder has none, so Replace
            ' strips just the leading prefix and InitValue equals the remainder.
            InitValue = Value.Replace(PreValue, "")
            Return True

        ElseIf Value.Contains("-") Then
            ' Example: "1-5" gives prefix "1-" and start "5"; "1-5-7" returns False because the
            ' remainder "5-7" still contains '-'.
            PresetValue = Value.Substring(0, (Value.IndexOf("-"c) + 1))
            If PresetValue = "" Then Return False
            Dim InitialValue As String = Value.Substring(Value.IndexOf("-"c) + 1)
            If InitialValue.Contains("/") Or InitialValue.Contains("-") Then
                Return False
            End If
            PreValue = PresetValue
            InitValue = Value.Replace(PreValue, "")
            Return True

        ElseIf IsNumeric(Value) Or Value.Length = 1 Then

            ' Example: "12" or "B" give an empty prefix and the whole label as start value; an
            ' empty label fails both tests here and reaches the next branch.
            PreValue = ""
            InitValue = Value
            Return True

        ElseIf Value = "" Then
            ' Clearing the start value here is what makes callers go on to the partner grid's
            ' first label.
            PreValue = ""
            InitValue = ""
            Return True

        ElseIf Value.Length = 2 Then
            ' Example: a two-character non-numeric label "AB" becomes prefix "A" and start "B".
            PreValue = Value.Substring(0, 1)
            InitValue = Value.Substring(1, (Value.Length - 1))
            Return True
        Else
            ' Longer labels with no separator that are not numeric, such as "ABC", show the
            ' message and fall out with the Boolean default False, so callers exit as on any other
            ' parse failure.
            MsgBox("格式不支持！")
        End If

    End Function

    ''' <summary>
    ''' Validates the edit, then either lets UD_AxesOrder order both grids when LineAutoOrder is
    ''' checked, or keeps the manual numbering and checks it through UnOrderUD and IsSameAxesNum.
    ''' Rejected column 1 or 2 input and failed parses restore the saved CellValue.
    ''' </summary>
    Private Sub grdUp_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUp.CellEndEdit
        ' Columns 1 and 2 must be numeric and non-zero after CInt, which rounds: "0.4" becomes 0
        ' and is rejected, "0.6" becomes 1 and is accepted.
        If (Me.grdUp.CurrentCell.ColumnIndex = 1) Or (Me.grdUp.CurrentCell.ColumnIndex = 2) Then
            If Not IsNumeric(Me.grdUp.CurrentCell.Value) Then
                MsgBox("输入不合法")
                Me.grdUp.CurrentCell.Value = CellValue
                Exit Sub
            ElseIf CInt(Me.grdUp.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                Me.grdUp.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        If Me.LineAutoOrder.Checked = True Then

            ' On a failed parse the edited cell is put back to CellValue before leaving, which the
            ' Enter and combo paths do not do.
            If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdUp.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdUp.CurrentCell.Value = CellValue : Exit Sub
            End If

            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                ' Only the prefix is cleared after the redraw, so a later parse of a Nothing
                ' label, which leaves the prefix alone, sees an empty prefix rather than this one;
                ' UDInitValue is kept.
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else

            ' Manual numbering: except on the last two rows, the edited row's column 4 is copied
            ' into the next row's column 3. Example: with Count 5, editing index 1 sets row 2's
            ' column 3, while editing index 3 (Count - 2) copies nothing.
            If (Me.grdUp.CurrentRow.Index < (Me.grdUp.Rows.Count - 2)) Then
                Me.grdUp.Rows(Me.grdUp.CurrentRow.Index + 1).Cells(3).Value = Me.grdUp.CurrentRow.Cells(4).Value '直接改轴号
            End If

            If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdUp.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdUp.CurrentCell.Value = CellValue : Exit Sub
            End If

            ' UnOrderUD stands in for UD_AxesOrder on this path, and its True result must also
            ' pass IsSameAxesNum over AxesOrder.Down and AxesOrder.Up; if that check fails the
            ' handler leaves with no redraw, IsOK untouched and the edit kept.
            If AxesOrder.UnOrderUD(Me.grdDown, Me.grdUp) = True Then

                If AxesOrder.IsSameAxesNum(AxesOrder.Down, AxesOrder.Up) = False Then Exit Sub

                Call GeneralPic()
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same validation and two ordering paths as grdUp_CellEndEdit, with grdDown's first label
    ''' parsed before grdUp's.
    ''' </summary>
    Private Sub grdDown_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDown.CellEndEdit
        If (Me.grdDown.CurrentCell.ColumnIndex = 1) Or (Me.grdDown.CurrentCell.ColumnIndex = 2) Then
            If Not IsNumeric(Me.grdDown.CurrentCell.Value) Then
                MsgBox("输入不合法")
                Me.grdDown.CurrentCell.Value = CellValue
                Exit Sub
            ElseIf CInt(Me.grdDown.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                Me.grdDown.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        If Me.LineAutoOrder.Checked = True Then
            If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdDown.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdDown.CurrentCell.Value = CellValue : Exit Sub
            End If

            If AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp) = True Then
                Call GeneralPic()
                AxesOrder.UDPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else

            ' Same next-row chaining as grdUp's manual path: column 4 of the edited row feeds
            ' column 3 of the row below.
            If (Me.grdDown.CurrentRow.Index < (Me.grdDown.Rows.Count - 2)) Then
                Me.grdDown.Rows(Me.grdDown.CurrentRow.Index + 1).Cells(3).Value = Me.grdDown.CurrentRow.Cells(4).Value '直接改轴号
            End If

            If GetPreValue(Me.grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdDown.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.UDInitValue = "" Then
                If GetPreValue(Me.grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) = False Then Me.grdDown.CurrentCell.Value = CellValue : Exit Sub
            End If

            If AxesOrder.UnOrderUD(Me.grdDown, Me.grdUp) = True Then
                If AxesOrder.IsSameAxesNum(AxesOrder.Down, AxesOrder.Up) = False Then Exit Sub

                Call GeneralPic()
                AxesOrder.UDPreValue = ""
                ' This path also clears UDInitValue after redrawing, which grdUp's manual path
                ' does not.
                AxesOrder.UDInitValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the left/right pair: LR_AxesOrder when LineAutoOrder is checked, otherwise
    ''' UnOrderLR followed by IsSameAxesNum over AxesLeft and AxesRight, with grdLeft's first label
    ''' as the fallback.
    ''' </summary>
    Private Sub grdRight_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdRight.CellEndEdit
        If (Me.grdRight.CurrentCell.ColumnIndex = 1) Or (Me.grdRight.CurrentCell.ColumnIndex = 2) Then
            If Not IsNumeric(Me.grdRight.CurrentCell.Value) Then
                MsgBox("输入不合法")
                Me.grdRight.CurrentCell.Value = CellValue
                Exit Sub
            ElseIf CInt(Me.grdRight.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                Me.grdRight.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        If Me.LineAutoOrder.Checked = True Then
            If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Me.grdRight.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Me.grdRight.CurrentCell.Value = CellValue : Exit Sub
            End If

            If AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight) = True Then
                Call GeneralPic()
                ' Only LRPreValue is cleared after a successful redraw; LRInitValue keeps the
                ' parsed start value.
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If

        Else

            ' Copies the edited row's column 4 into the next row's column 3 unless the edited row
            ' is one of the last two.
            If (Me.grdRight.CurrentRow.Index < (Me.grdRight.Rows.Count - 2)) Then
                Me.grdRight.Rows(Me.grdRight.CurrentRow.Index + 1).Cells(3).Value = Me.grdRight.CurrentRow.Cells(4).Value '直接改轴号
            End If

            If GetPreValue(Me.grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Me.grdRight.CurrentCell.Value = CellValue : Exit Sub
            If AxesOrder.LRInitValue = "" Then
                If GetPreValue(Me.grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) = False Then Me.grdRight.CurrentCell.Value = CellValue : Exit Sub
            End If

            If AxesOrder.UnOrderLR(Me.grdLeft, Me.grdRight) = True Then
                ' A False check exits without redrawing, without restoring CellValue and without
                ' touching IsOK.
                If AxesOrder.IsSameAxesNum(AxesOrder.AxesLeft, AxesOrder.AxesRight) = False Then Exit Sub

                Call GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True

            Else
                IsOK = False
            End If
        End If
    End Sub
End Class
