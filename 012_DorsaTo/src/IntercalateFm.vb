Public Class IntercalateFm
    ''' <summary>
    ''' The caller reads this list back; a successful OK click appends one range to it.
    ''' </summary>
    Public DataClassTableData As New List(Of DataClass)

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim max As Double = 0
        Dim min As Double = 0


        ' An empty box counts as 0, so leaving both empty gives the range 0 to 0.
        If textMin.Text <> "" Then
            min = CDbl(textMin.Text)
        End If
        If textMax.Text <> "" Then
            max = CDbl(textMax.Text)
        End If
        ' Equal ends pass this check; only a minimum above the maximum is refused.
        If min > max Then
            MsgBox("最小值应小于最大值！", ,"提示")
        Else
            ' A new range is rejected when either of its ends falls inside an existing range,
            ' or an existing end lies between its ends; the first match stops the click and
            ' nothing is added.
            For Each temp In DataClassTableData
                If max > temp.HeightMin AndAlso max <= temp.HeightMax Then
                    MsgBox("数值范围与其他净高范围冲突，请重新设置！", , "提示")
                    Exit Sub
                ElseIf min > temp.HeightMin AndAlso min <= temp.HeightMax Then
                    MsgBox("数值范围与其他净高范围冲突，请重新设置！", , "提示")
                    Exit Sub
                ElseIf min < temp.HeightMin AndAlso temp.HeightMin <= max Then
                    MsgBox("数值范围与其他净高范围冲突，请重新设置！", , "提示")
                    Exit Sub
                ElseIf min < temp.HeightMax AndAlso temp.HeightMax <= max Then
                    MsgBox("数值范围与其他净高范围冲突，请重新设置！", , "提示")
                    Exit Sub
                End If
            Next
            ' Color.FromArgb with one argument reads it as a packed ARGB integer.
            Dim rnd As New Random
            DataClassTableData.Add(New DataClass(min, max, Color.FromArgb(rnd.Next(0, 100000)), "实体填充"))
            ' The caller relies on OK to know a range was appended to DataClassTableData.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub textMin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textMin.KeyPress
        Dim key = AscW(e.KeyChar)

        ' Only digits, Backspace and '.' get past this filter; every other key is swallowed.
        If (key < 48 OrElse key > 57) AndAlso (key <> 8 AndAlso key <> 46) Then
            ' No key is 48 > key > 57
            '  8 is the Backspace key
            ' 46 is the . key
            e.Handled = True ' Don't allow
        End If

        If key = 46 Then ' If user presses .

            If textMin.Text.Length <= 0 Then
                e.Handled = True ' Don't allow . at beginning
                Exit Sub
            End If

            Dim canParse As Boolean = False
            Dim isParsedAlready = False
            Dim current As Single
            Dim current2 As Single

            ' Check if the current value is already parsable. If so...
            isParsedAlready = Single.TryParse(textMin.Text, current2)
            ' Check if this value + the new character is parsable.
            ' If parsing the new character presents canParse
            ' returning false, exit.
            canParse = _
            Single.TryParse( _
            String.Concat(textMin.Text, e.KeyChar.ToString), current)

            ' A second '.' is blocked because "1.5" parses but "1.5." does not; "12" plus '.'
            ' gives "12.", which parses and is allowed.
            If canParse = False Then
                If isParsedAlready = True Then
                    e.Handled = True ' Don't allow
                Else
                    e.Handled = False ' Allow
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This mirrors textMin_KeyPress, so keep the two handlers in step.
    ''' </summary>
    Private Sub textMax_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textMax.KeyPress
        Dim key = AscW(e.KeyChar)

        If (key < 48 OrElse key > 57) AndAlso (key <> 8 AndAlso key <> 46) Then
            ' No key is 48 > key > 57
            '  8 is the Backspace key
            ' 46 is the . key
            e.Handled = True ' Don't allow
        End If

        If key = 46 Then ' If user presses .

            If textMax.Text.Length <= 0 Then
                e.Handled = True ' Don't allow . at beginning
                Exit Sub
            End If

            Dim canParse As Boolean = False
            Dim isParsedAlready = False
            Dim current As Single
            Dim current2 As Single

            ' Check if the current value is already parsable. If so...
            isParsedAlready = Single.TryParse(textMax.Text, current2)
            ' Check if this value + the new character is parsable.
            ' If parsing the new character presents canParse
            ' returning false, exit.
            canParse = _
            Single.TryParse( _
            String.Concat(textMax.Text, e.KeyChar.ToString), current)

            If canParse = False Then
                If isParsedAlready = True Then
                    e.Handled = True ' Don't allow
                Else
                    e.Handled = False ' Allow
                End If
            End If
        End If
    End Sub
End Class
