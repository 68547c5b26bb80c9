''' <summary>
''' Generates axis labels for grids of bays and hands each row's first and last label back to the
''' owning CreateAxesForm through FillLGrd. The left/right grids are numbered as a pair, and so are
''' the down/up grids. Each pair is walked by cumulative spacing (column 1) and axis count (column
''' 2), so axes at one position on both sides share a label and labels follow position order. Angle
''' and length grids are numbered alone, and the UnOrder methods instead build labels from each
''' row's own start and end text in columns 3 and 4. Results live in the public ArrayLists, with the
''' Fx lists holding a parallel labelling chosen by the form's radio buttons. Progress lives in the
''' private row, count, position and PubCount fields, which the Init routines reset before the LR,
''' UD and UnOrder passes.
''' </summary>
Public Class AxesOrderClass
    ''' <summary>
    ''' Label lists for the left and right grids. InitLRCase leaves one start entry in each and
    ''' later steps append one entry per numbered axis, so index 0 is the start label and the last
    ''' index the most recent label.
    ''' </summary>
    Public AxesLeft As New ArrayList
    ''' <summary>
    ''' Receives GetLRValue's second output, such as "-A1". The row-closing code reads the Fx lists
    ''' instead of AxesLeft and AxesRight when the form's RadioFX is checked.
    ''' </summary>
    Public FxAxesLeft As New ArrayList
    Public AxesRight As New ArrayList
    Public FxAxesRight As New ArrayList

    ''' <summary>
    ''' Down and up lists follow the same scheme through InitUDCase and GetDUValue. UnOrderUD fills
    ''' only Down and Up, so FxDown and FxUp keep just their start entry there.
    ''' </summary>
    Public Down As New ArrayList
    Public FxDown As New ArrayList
    Public Up As New ArrayList
    Public FxUp As New ArrayList

    ''' <summary>
    ''' Owning form whose check boxes, radio buttons, grids and FillLGrd are used by AngleAxesOrder,
    ''' LengthAxesOrder and the row-closing helpers. It must be assigned before those run.
    ''' </summary>
    Public Af As CreateAxesForm
    ''' <summary>
    ''' Prefix joined to every generated left/right label. LRInitValue is the start label;
    ''' InitLRCase replaces an empty one with "A" and derives PubCount from it.
    ''' </summary>
    Public LRPreValue As String = ""
    Public LRInitValue As String = ""   '左右中开始
    ''' <summary>
    ''' InitUDCase replaces an empty UDInitValue with "1".
    ''' </summary>
    Public UDPreValue As String = ""
    Public UDInitValue As String = ""   '上下中开始
    ''' <summary>
    ''' AngInitValue and LenInitValue only shape the start entry written by their Init routine.
    ''' AngleAxesOrder and LengthAxesOrder always start from "A" and "1".
    ''' </summary>
    Public AngPreValue As String = ""   '角度前缀
    Public AngInitValue As String = ""  '角度中起始值
    Public LenPreValue As String = ""   '长度前缀
    Public LenInitValue As String = ""  '长度中起始值

    ''' <summary>
    ''' Index of the grid row being numbered on each side. Only the matching CurRowEnd routine
    ''' advances it, and a value past RowCount - 2 means that side is finished.
    ''' </summary>
    Private LeftRow As Integer = 0

    Private RightRow As Integer = 0

    ''' <summary>
    ''' Character code of the most recently issued label. The LR and UD passes share it, and each
    ''' Init routine reloads it. It is incremented before a new label, and GetLRValue or GetDUValue
    ''' turns the code into text.
    ''' </summary>
    Private PubCount As Integer = 0

    ''' <summary>
    ''' Number of axes already labelled in the current row, compared against column 2 to decide when
    ''' the row closes. It returns to zero only when a row is closed.
    ''' </summary>
    Private LeftCount As Integer = 0
    Private RightCount As Integer = 0

    ''' <summary>
    ''' Running positions, that is, the sums of column 1 spacings. When one side overshoots the
    ''' other, that side's addition is taken back, so both sides advance through axis positions in
    ''' increasing order.
    ''' </summary>
    Private TempLeft As Integer = 0
    Private TempRight As Integer = 0

    ''' <summary>
    ''' Same roles as LeftRow and RightRow, for the down and up grids.
    ''' </summary>
    Private DownRow As Integer = 0
    Private UpRow As Integer = 0

    ''' <summary>
    ''' Same roles as LeftCount and RightCount, for the down and up grids.
    ''' </summary>
    Private UpCount As Integer = 0
    Private DownCount As Integer = 0

    ''' <summary>
    ''' Running positions for the down and up grids, kept like TempLeft and TempRight.
    ''' </summary>
    Private TempDown As Single = 0
    Private TempUp As Single = 0

    ''' <summary>
    ''' Filled by AngleAxesOrder or UnOrderAngle. UnOrderAngle adds only to AxesAngle.
    ''' </summary>
    Public AxesAngle As New ArrayList
    Public FxAxesAngle As New ArrayList

    ''' <summary>
    ''' Filled by LengthAxesOrder or UnOrderLength. UnOrderLength adds only to AxesLength.
    ''' </summary>
    Public AxesLength As New ArrayList
    Public FxAxesLength As New ArrayList

    '角度轴号排序
    Public Function AngleAxesOrder(ByVal grdAngle As DataGridView) As Boolean
        ' With one row or fewer there is no data row, since the final grid row is never processed,
        ' so the method returns at once. The lists are appended to without clearing, so element 0
        ' is the "A" entry added below only when both lists were empty on entry.
        If grdAngle.Rows.Count <= 1 Then Return True

        Dim TmpC As Integer = Asc("A")
        Dim AxesCount As Integer = 0

        ' AxesAngle gets the prefix plus "A", while FxAxesAngle gets a bare "A".
        Me.AxesAngle.Add(AngPreValue & "A")
        Me.FxAxesAngle.Add("A")

        ' Column 2 is the number of axes a row adds after its start. With an empty prefix and a
        ' first-row count of 3, AxesAngle becomes A, B, C, D and FxAxesAngle becomes A, -A1, -A2,
        ' -A3. TmpC and AxesCount carry across rows, so the next row continues at E and -A4.
        ' Letters come from raw character codes, so they do not stop at Z.
        For i As Integer = 0 To grdAngle.Rows.Count - 2
            For j As Integer = 0 To CInt(grdAngle.Rows(i).Cells(2).Value) - 1
                TmpC = TmpC + 1
                AxesCount = AxesCount + 1
                Me.AxesAngle.Add(AngPreValue & Chr(TmpC))
                Me.FxAxesAngle.Add("-" & "A" & AxesCount)
            Next
            Dim Pre As String = ""
            Dim Nex As String = ""

            ' ArcRadioFx picks the list. The start label is element 0 for the first row, otherwise
            ' the column 4 text of the previous row in the form's grdAngle. The end label is the
            ' last label appended so far.
            If Me.Af.ArcRadioFx.Checked Then
                If i = 0 Then
                    Pre = Me.FxAxesAngle(0)
                Else
                    Pre = Af.grdAngle.Rows(i - 1).Cells(4).Value
                End If
                Nex = Me.FxAxesAngle(Me.FxAxesAngle.Count - 1)
            Else
                If i = 0 Then
                    Pre = Me.AxesAngle(0)
                Else
                    Pre = Af.grdAngle.Rows(i - 1).Cells(4).Value
                End If
                Nex = Me.AxesAngle(Me.AxesAngle.Count - 1)
            End If
            ' FillLGrd is given the form's grdAngle, not the grdAngle parameter.
            Me.Af.FillLGrd(Af.grdAngle, i, Pre, Nex)
        Next
        Return True
    End Function

    '长度轴号排序
    Public Function LengthAxesOrder(ByVal grdLength As DataGridView) As Boolean
        ' Same walk as AngleAxesOrder with numbers. The start entry is "1", AxesCount counts up
        ' from 2 and FxAxesCount counts down from -1. A first-row count of 2 adds 2 and 3 to
        ' AxesLength and -1 and -2 to FxAxesLength, so the row spans 1 to 3, or 1 to -2 in the Fx
        ' labelling.
        If grdLength.Rows.Count <= 1 Then Return True

        Dim AxesCount As Integer = 1
        Dim FxAxesCount As Integer = 0

        Me.AxesLength.Add(LenPreValue & "1")
        Me.FxAxesLength.Add("1")

        For i As Integer = 0 To grdLength.Rows.Count - 2
            For j As Integer = 0 To CInt(grdLength.Rows(i).Cells(2).Value) - 1
                AxesCount = AxesCount + 1
                FxAxesCount = FxAxesCount - 1
                Me.AxesLength.Add(LenPreValue & AxesCount)
                Me.FxAxesLength.Add(CStr(FxAxesCount))
            Next
            Dim Pre As String = ""
            Dim Nex As String = ""

            ' ArcRadioFx also selects the list here, and the previous row's end comes from the
            ' form's grdLength.
            If Me.Af.ArcRadioFx.Checked Then
                If i = 0 Then
                    Pre = Me.FxAxesLength(0)
                Else
                    Pre = Af.grdLength.Rows(i - 1).Cells(4).Value
                End If
                Nex = Me.FxAxesLength(Me.FxAxesLength.Count - 1)
            Else
                If i = 0 Then
                    Pre = Me.AxesLength(0)
                Else
                    Pre = Af.grdLength.Rows(i - 1).Cells(4).Value
                End If
                Nex = Me.AxesLength(Me.AxesLength.Count - 1)
            End If
            Me.Af.FillLGrd(Af.grdLength, i, Pre, Nex)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Resets both angle lists to one start entry. An empty AngInitValue gives an entry of the
    ''' prefix alone and sets AngInitValue to "A" for later reads. Otherwise both lists, the Fx list
    ''' included, start with the prefix plus the start value.
    ''' </summary>
    Private Sub InitAngleCase()
        If AngInitValue = "" Then
            Me.AngInitValue = "A"
            Me.AxesAngle.Clear()
            Me.AxesAngle.Add(AngPreValue & "")
            Me.FxAxesAngle.Clear()
            Me.FxAxesAngle.Add(AngPreValue & "")
        Else
            Me.AxesAngle.Clear()
            Me.AxesAngle.Add(AngPreValue & AngInitValue)
            Me.FxAxesAngle.Clear()
            Me.FxAxesAngle.Add(AngPreValue & AngInitValue)
        End If
    End Sub

    ''' <summary>
    ''' Same reset for the length lists, with "1" as the default start.
    ''' </summary>
    Private Sub InitLenghCase()
        If LenInitValue = "" Then
            Me.LenInitValue = "1"
            Me.AxesLength.Clear()
            Me.AxesLength.Add(LenPreValue & "")
            Me.FxAxesLength.Clear()
            Me.FxAxesLength.Add(LenPreValue & "")
        Else
            Me.AxesLength.Clear()
            Me.AxesLength.Add(LenPreValue & LenInitValue)
            Me.FxAxesLength.Clear()
            Me.FxAxesLength.Add(LenPreValue & LenInitValue)
        End If
    End Sub

    ''' <summary>
    ''' Puts the same start entry into all four left/right lists and zeroes the row and position
    ''' fields. LeftCount and RightCount are left untouched; they return to zero as each row is
    ''' closed.
    ''' </summary>
    Private Sub InitLRCase()
        If LRInitValue = "" Then
            Me.LRInitValue = "A"
            Me.AxesLeft.Clear()
            Me.AxesLeft.Add(LRPreValue & "")
            Me.FxAxesLeft.Clear()
            Me.FxAxesLeft.Add(LRPreValue & "")

            Me.AxesRight.Clear()
            Me.AxesRight.Add(LRPreValue & "")
            Me.FxAxesRight.Clear()
            Me.FxAxesRight.Add(LRPreValue & "")
        Else
            Me.AxesLeft.Clear()
            Me.AxesLeft.Add(LRPreValue & LRInitValue)
            Me.FxAxesLeft.Clear()
            Me.FxAxesLeft.Add(LRPreValue & LRInitValue)

            Me.AxesRight.Clear()
            Me.AxesRight.Add(LRPreValue & LRInitValue)
            Me.FxAxesRight.Clear()
            Me.FxAxesRight.Add(LRPreValue & LRInitValue)
        End If
        ' A numeric start n gives Asc("0") + n; for example "3" gives 51. A letter start gives its
        ' first character's code, so "A" gives 65 and the first label issued after incrementing is
        ' "B". An empty start has already become "A" at this point.
        Me.PubCount = If(IsNumeric(LRInitValue), Asc("0") + CInt(LRInitValue), Asc(LRInitValue))
        Me.LeftRow = 0
        Me.RightRow = 0
        Me.TempLeft = 0
        Me.TempRight = 0
    End Sub

    ''' <summary>
    ''' Same reset for the down/up lists. An empty start becomes "1", giving PubCount 49, so the
    ''' first generated label is "2".
    ''' </summary>
    Private Sub InitUDCase()
        If UDInitValue = "" Then
            Me.UDInitValue = "1"
            Me.Down.Clear()
            Me.Down.Add(UDPreValue & "")
            Me.FxDown.Clear()
            Me.FxDown.Add(UDPreValue & "")

            Me.Up.Clear()
            Me.Up.Add(UDPreValue & "")
            Me.FxUp.Clear()
            Me.FxUp.Add(UDPreValue & "")
        Else
            Me.Down.Clear()
            Me.Down.Add(UDPreValue & UDInitValue)
            Me.FxDown.Clear()
            Me.FxDown.Add(UDPreValue & UDInitValue)

            Me.Up.Clear()
            Me.Up.Add(UDPreValue & UDInitValue)
            Me.FxUp.Clear()
            Me.FxUp.Add(UDPreValue & UDInitValue)
        End If
        Me.PubCount = If(IsNumeric(UDInitValue), Asc("0") + CInt(UDInitValue), Asc(UDInitValue))
        Me.DownRow = 0
        Me.UpRow = 0
        Me.TempDown = 0
        Me.TempUp = 0
    End Sub

    '左右排序
    Public Function LR_AxesOrder(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView) As Boolean

        ' Walks both grids by position and gives each new position one label, shared when both
        ' sides have an axis there. Example with start "A": left row spacing 3000 count 2, right
        ' row spacing 6000 count 1. The first step compares 3000 with 6000, so RightMaxLeft takes
        ' back the right step and labels the left axis "B". The second step compares 6000 with
        ' 6000, so LREqual gives both sides "C". The left ends A, B, C and the right ends A, C.
        Call InitLRCase()

        ' Runs while either side still has a data row.
        While Me.LeftRow <= grdLeft.RowCount - 2 Or Me.RightRow <= grdRight.RowCount - 2

            While LeftCount < CInt(grdLeft.Rows(Me.LeftRow).Cells(2).Value) Or RightCount < CInt(grdRight.Rows(Me.RightRow).Cells(2).Value)

                ' When both sides are active, each advances by its row spacing and the positions
                ' are compared; the larger side has its step taken back.
                If Me.LeftRow <= grdLeft.RowCount - 2 And Me.RightRow <= grdRight.RowCount - 2 Then
                    Me.TempLeft = Me.TempLeft + CInt(grdLeft.Rows(Me.LeftRow).Cells(1).Value)
                    Me.TempRight = Me.TempRight + CInt(grdRight.Rows(Me.RightRow).Cells(1).Value)
                    If Me.TempLeft > Me.TempRight Then
                        Me.LeftMaxRight(grdLeft, grdRight)
                    ElseIf Me.TempLeft < Me.TempRight Then
                        Me.RightMaxLeft(grdLeft, grdRight)
                    Else
                        Call LREqual(grdLeft, grdRight)
                    End If
                ElseIf Me.LeftRow <= grdLeft.RowCount - 2 Then
                    Call RightRowEnd(grdLeft, grdRight)
                Else
                    Call LeftRowEnd(grdLeft, grdRight)
                End If
            End While
            ' The helpers usually close rows themselves. These checks close any row whose count is
            ' already met when the inner loop stops, so the outer loop moves to the next row.
            If Me.LeftRow <= grdLeft.RowCount - 2 AndAlso Me.LeftCount >= CInt(grdLeft.Rows(Me.LeftRow).Cells(2).Value) Then
                Call LeftCurRowEnd()
            End If
            If Me.RightRow <= grdRight.RowCount - 2 AndAlso Me.RightCount >= CInt(grdRight.Rows(Me.RightRow).Cells(2).Value) Then
                Call RightCurRowEnd()
            End If
        End While
        Return True
    End Function
    '上下排序
    Public Function UD_AxesOrder(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView) As Boolean
        ' Same paired walk as LR_AxesOrder over the down and up grids, using the UD fields,
        ' GetDUValue and the UD helpers. InitUDCase reloads the PubCount it shares with the
        ' left/right pass.
        Call Me.InitUDCase()

        While Me.DownRow <= grdDown.RowCount - 2 Or Me.UpRow <= grdUp.RowCount - 2

            While Me.DownCount < CInt(grdDown.Rows(Me.DownRow).Cells(2).Value) Or UpCount < CInt(grdUp.Rows(Me.UpRow).Cells(2).Value)

                If Me.DownRow <= grdDown.RowCount - 2 And Me.UpRow <= grdUp.RowCount - 2 Then
                    Me.TempDown = Me.TempDown + CInt(grdDown.Rows(Me.DownRow).Cells(1).Value)
                    Me.TempUp = Me.TempUp + CInt(grdUp.Rows(Me.UpRow).Cells(1).Value)
                    If Me.TempDown > Me.TempUp Then
                        Me.DownMaxUp(grdDown, grdUp)
                    ElseIf Me.TempDown < Me.TempUp Then
                        Me.UpMaxDown(grdDown, grdUp)
                    Else
                        Call Me.DownUpEqual(grdDown, grdUp)
                    End If
                ElseIf Me.DownRow <= grdDown.RowCount - 2 Then
                    Call Me.UpRowEnd(grdDown, grdUp)
                Else
                    Call Me.DownRowEnd(grdDown, grdUp)
                End If
            End While
            If Me.DownRow <= grdDown.RowCount - 2 AndAlso Me.DownCount >= CInt(grdDown.Rows(Me.DownRow).Cells(2).Value) Then
                Call DownCurRowEnd()
            End If
            If Me.UpRow <= grdUp.RowCount - 2 AndAlso Me.UpCount >= CInt(grdUp.Rows(Me.UpRow).Cells(2).Value) Then
                Call UpCurRowEnd()
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' Closes the current right row. When the form's LineAutoOrder is checked, the row's start and
    ''' end labels are written through FillLGrd. The row index still advances and RightCount returns
    ''' to zero when nothing is written.
    ''' </summary>
    Private Sub RightCurRowEnd()
        If Me.Af.LineAutoOrder.Checked Then
            Dim NPre_Num As String = ""
            Dim NLast_Num As String = ""
            ' RadioFX picks the list. The start label is element 0 for the first row, otherwise
            ' the column 4 text of the previous row in the form's grdRight. The end label is the
            ' last one appended, which belongs to the axis that completed this row.
            If Me.Af.RadioFX.Checked Then
                If Me.RightRow = 0 Then
                    NPre_Num = FxAxesRight(0)
                Else
                    NPre_Num = Me.Af.grdRight.Rows(Me.RightRow - 1).Cells(4).Value
                End If
                NLast_Num = FxAxesRight(Me.FxAxesRight.Count - 1)
            Else
                If Me.RightRow = 0 Then
                    NPre_Num = AxesRight(0)
                Else
                    NPre_Num = Me.Af.grdRight.Rows(Me.RightRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.AxesRight(Me.AxesRight.Count - 1)
            End If
            Call Me.Af.FillLGrd(Af.grdRight, Me.RightRow, NPre_Num, NLast_Num)
        End If
        Me.RightRow = Me.RightRow + 1
        Me.RightCount = 0
    End Sub

    ''' <summary>
    ''' Mirror of RightCurRowEnd for the left side and the form's grdLeft.
    ''' </summary>
    Private Sub LeftCurRowEnd()
        If Me.Af.LineAutoOrder.Checked Then
            Dim NPre_Num As String = ""
            Dim NLast_Num As String = ""

            If Me.Af.RadioFX.Checked Then
                If Me.LeftRow = 0 Then
                    NPre_Num = Me.FxAxesLeft(0)
                Else
                    NPre_Num = Me.Af.grdLeft.Rows(Me.LeftRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.FxAxesLeft(Me.FxAxesLeft.Count - 1)
            Else
                If Me.LeftRow = 0 Then
                    NPre_Num = Me.AxesLeft(0)
                Else
                    NPre_Num = Me.Af.grdLeft.Rows(Me.LeftRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.AxesLeft(Me.AxesLeft.Count - 1)
            End If
            Call Me.Af.FillLGrd(Af.grdLeft, Me.LeftRow, NPre_Num, NLast_Num)
        End If
        Me.LeftRow = Me.LeftRow + 1
        Me.LeftCount = 0
    End Sub

    ''' <summary>
    ''' Turns a code into a display label and an Fx label. LRInitValue chooses the scheme: numbers
    ''' when it is numeric, capitals when its first code is below 97, lower case otherwise.
    ''' </summary>
    Private Sub GetLRValue(ByVal pubcount As Integer, ByRef value As String, ByRef fxvalue As String)
        value = ""
        fxvalue = ""
        If Not IsNumeric(Me.LRInitValue) Then   '非纯数字
            If Asc(Me.LRInitValue) < 97 Then    '大写字母
                If pubcount <= 87 Then
                    If pubcount >= 73 And pubcount < 78 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 78 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                Else
                    value = "A" & pubcount - 87
                End If
                fxvalue = "-" & "A" & pubcount - 65
            Else    '小写字母
                If pubcount <= 119 Then
                    If pubcount >= 105 And pubcount < 110 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 110 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                Else
                    value = "a" & pubcount - 119
                End If
                fxvalue = "-" & "a" & pubcount - 97
            End If
        Else    '纯数字
            ' For a numeric start, pubcount begins at the code of "0" plus the start value.
            ' With a start of "1", the first generated code 50 gives "2"
            ' and "-1".
            value = pubcount - 57 + 9
            ' Subtraction binds tighter than &, so the number is formed first. The Fx label is one
            ' less than value, with a minus sign: value 5 gives "-4".
            fxvalue = "-" & pubcount - 57 + 8
        End If
    End Sub

    '左右中相等
    Private Sub LREqual(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' Both sides stand at the same position, so one new label goes into all four lists. Each
        ' row then closes if its count is met, so either row, both or neither may close here.
        Me.RightCount = Me.RightCount + 1
        Me.LeftCount = Me.LeftCount + 1
        Me.PubCount = Me.PubCount + 1

        Dim value As String = ""
        Dim Fxvalue As String = ""

        Call GetLRValue(Me.PubCount, value, Fxvalue)

        Me.AxesRight.Add(Me.LRPreValue & value)
        Me.FxAxesRight.Add(Fxvalue)
        Me.AxesLeft.Add(Me.LRPreValue & value)
        Me.FxAxesLeft.Add(Fxvalue)

        If Me.LeftCount >= CInt(grdLeft.Rows(Me.LeftRow).Cells(2).Value) Then
            Call LeftCurRowEnd()
        End If
        If Me.RightCount >= CInt(grdRight.Rows(Me.RightRow).Cells(2).Value) Then
            Call RightCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Runs once the right grid has no rows left and labels the remaining axes of the current left
    ''' row, adding one spacing per axis. Where the left position equals the right's final position,
    ''' PubCount is not incremented and the label last issued is repeated. The left row closes
    ''' afterwards if it is still a data row.
    ''' </summary>
    Public Sub RightRowEnd(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)

        While Me.LeftCount < CInt(grdLeft.Rows(Me.LeftRow).Cells(2).Value)
            Me.TempLeft += CInt(grdLeft.Rows(Me.LeftRow).Cells(1).Value)
            Me.LeftCount = Me.LeftCount + 1
            If Me.TempRight <> Me.TempLeft Then
                Me.PubCount = Me.PubCount + 1

                Dim LValue As String = ""
                Dim LFxValue As String = ""
                Call GetLRValue(Me.PubCount, LValue, LFxValue)

                Me.AxesLeft.Add(Me.LRPreValue & LValue)
                Me.FxAxesLeft.Add(LFxValue)
            Else
                Dim LValue As String = ""
                Dim LFxValue As String = ""
                Call GetLRValue(Me.PubCount, LValue, LFxValue)

                Me.AxesLeft.Add(Me.LRPreValue & LValue)
                Me.FxAxesLeft.Add(LFxValue)
            End If
        End While
        If Me.LeftRow <= grdLeft.RowCount - 2 Then
            Call LeftCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of RightRowEnd: runs once the left grid has no rows left and labels the rest of the
    ''' current right row.
    ''' </summary>
    Public Sub LeftRowEnd(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)

        While Me.RightCount < CInt(grdRight.Rows(Me.RightRow).Cells(2).Value)
            Me.TempRight = Me.TempRight + CInt(grdRight.Rows(Me.RightRow).Cells(1).Value)
            Me.RightCount = Me.RightCount + 1
            If Me.TempLeft <> Me.TempRight Then

                Me.PubCount = Me.PubCount + 1
                Dim RValue As String = ""
                Dim RFxValue As String = ""
                Call GetLRValue(Me.PubCount, RValue, RFxValue)

                Me.AxesRight.Add(Me.LRPreValue & RValue)
                Me.FxAxesRight.Add(RFxValue)
            Else
                Dim RValue As String = ""
                Dim RFxValue As String = ""
                Call GetLRValue(Me.PubCount, RValue, RFxValue)

                Me.AxesRight.Add(Me.LRPreValue & RValue)
                Me.FxAxesRight.Add(RFxValue)
            End If
        End While
        If Me.RightRow <= grdRight.RowCount - 2 Then
            Call RightCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' The left step overshot the right, so the right axis comes first. The left addition is taken
    ''' back and only the right side is labelled. If the positions then match, the right axis sits
    ''' where the left side already stands, and the label last issued is reused instead of a new
    ''' one.
    ''' </summary>
    Private Sub LeftMaxRight(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        Me.TempLeft = Me.TempLeft - CInt(grdLeft.Rows(Me.LeftRow).Cells(1).Value)
        Me.RightCount = Me.RightCount + 1
        If Me.TempLeft <> Me.TempRight Then
            Me.PubCount = Me.PubCount + 1
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetLRValue(Me.PubCount, Value, Fxvalue)

            Me.AxesRight.Add(Me.LRPreValue & Value)
            Me.FxAxesRight.Add(Fxvalue)
        Else
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetLRValue(Me.PubCount, Value, Fxvalue)

            Me.AxesRight.Add(Me.LRPreValue & Value)
            Me.FxAxesRight.Add(Fxvalue)
        End If
        If Me.RightCount >= CInt(grdRight.Rows(Me.RightRow).Cells(2).Value) Then
            Call RightCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LeftMaxRight: the right step overshot, so it is taken back and only the left side
    ''' is labelled.
    ''' </summary>
    Private Sub RightMaxLeft(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        Me.TempRight = Me.TempRight - CInt(grdRight.Rows(Me.RightRow).Cells(1).Value)
        Me.LeftCount = Me.LeftCount + 1
        If Me.TempLeft <> Me.TempRight Then
            Me.PubCount = Me.PubCount + 1

            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetLRValue(Me.PubCount, Value, Fxvalue)

            Me.AxesLeft.Add(Me.LRPreValue & Value)
            Me.FxAxesLeft.Add(Fxvalue)
        Else
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetLRValue(Me.PubCount, Value, Fxvalue)

            Me.AxesLeft.Add(Me.LRPreValue & Value)
            Me.FxAxesLeft.Add(Fxvalue)
        End If
        If Me.LeftCount >= CInt(grdLeft.Rows(Me.LeftRow).Cells(2).Value) Then
            Call LeftCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of RightCurRowEnd for the down grid, using the form's grdDown and RadioFX.
    ''' </summary>
    Private Sub DownCurRowEnd()
        If Me.Af.LineAutoOrder.Checked Then
            Dim NPre_Num As String = ""
            Dim NLast_Num As String = ""
            If Me.Af.RadioFX.Checked Then
                If Me.DownRow = 0 Then
                    NPre_Num = Me.FxDown(0)
                Else
                    NPre_Num = Me.Af.grdDown.Rows(Me.DownRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.FxDown(Me.FxDown.Count - 1)
            Else
                If Me.DownRow = 0 Then
                    NPre_Num = Me.Down(0)
                Else
                    NPre_Num = Me.Af.grdDown.Rows(Me.DownRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.Down(Me.Down.Count - 1)
            End If
            Call Me.Af.FillLGrd(Af.grdDown, Me.DownRow, NPre_Num, NLast_Num)
        End If
        Me.DownRow = Me.DownRow + 1
        Me.DownCount = 0
    End Sub

    ''' <summary>
    ''' Mirror of RightCurRowEnd for the up grid, using the form's grdUp.
    ''' </summary>
    Private Sub UpCurRowEnd()
        If Me.Af.LineAutoOrder.Checked Then
            Dim NPre_Num As String = ""
            Dim NLast_Num As String = ""
            If Me.Af.RadioFX.Checked Then
                If Me.UpRow = 0 Then
                    NPre_Num = Me.FxUp(0)
                Else
                    NPre_Num = Me.Af.grdUp.Rows(Me.UpRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.FxUp(Me.FxUp.Count - 1)
            Else
                If Me.UpRow = 0 Then
                    NPre_Num = Me.Up(0)
                Else
                    NPre_Num = Me.Af.grdUp.Rows(Me.UpRow - 1).Cells(4).Value
                End If
                NLast_Num = Me.Up(Me.Up.Count - 1)
            End If
            Call Me.Af.FillLGrd(Af.grdUp, Me.UpRow, NPre_Num, NLast_Num)
        End If
        Me.UpRow = Me.UpRow + 1
        Me.UpCount = 0
    End Sub

    ''' <summary>
    ''' Same mapping as GetLRValue, keyed on UDInitValue. With a numeric start, code 52 gives "4"
    ''' and "-3".
    ''' </summary>
    Private Sub GetDUValue(ByVal pubcount As Integer, ByRef value As String, ByRef fxvalue As String)
        If Not IsNumeric(Me.UDInitValue) Then
            value = ""
            fxvalue = ""
            If Asc(Me.UDInitValue) < 97 Then
                If pubcount <= 87 Then
                    If pubcount >= 73 And pubcount < 78 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 78 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                Else
                    value = "A" & pubcount - 87
                End If
                fxvalue = "-" & "A" & pubcount - 65
            Else
                If pubcount <= 119 Then
                    If pubcount >= 105 And pubcount < 110 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 110 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                Else
                    value = "a" & pubcount - 119
                End If
                fxvalue = "-" & "a" & pubcount - 97
            End If
        Else
            value = pubcount - 57 + 9
            fxvalue = "-" & pubcount - 57 + 8
        End If
    End Sub

    '上下相等
    Private Sub DownUpEqual(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Mirror of LREqual: one shared label goes into all four down/up lists, then each row
        ' closes if its count is met.
        Me.DownCount = Me.DownCount + 1
        Me.UpCount = Me.UpCount + 1
        Me.PubCount = Me.PubCount + 1

        Dim value As String = ""
        Dim Fxvalue As String = ""
        Call GetDUValue(Me.PubCount, value, Fxvalue)

        Me.Up.Add(Me.UDPreValue & value)
        Me.FxUp.Add(Fxvalue)
        Me.Down.Add(Me.UDPreValue & value)
        Me.FxDown.Add(Fxvalue)
        If Me.DownCount >= CInt(grdDown.Rows(Me.DownRow).Cells(2).Value) Then
            Call DownCurRowEnd()
        End If
        If Me.UpCount >= CInt(grdUp.Rows(Me.UpRow).Cells(2).Value) Then
            Call UpCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Runs once the down grid has no rows left and labels the rest of the current up row,
    ''' repeating the label last issued where the positions coincide.
    ''' </summary>
    Private Sub DownRowEnd(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)

        While Me.UpCount < CInt(grdUp.Rows(Me.UpRow).Cells(2).Value)
            Me.TempUp = Me.TempUp + CInt(grdUp.Rows(Me.UpRow).Cells(1).Value)
            Me.UpCount = Me.UpCount + 1
            If Me.TempDown <> Me.TempUp Then
                Me.PubCount = Me.PubCount + 1
                Dim Value As String = ""
                Dim Fxvalue As String = ""
                Call GetDUValue(Me.PubCount, Value, Fxvalue)

                Me.Up.Add(Me.UDPreValue & Value)
                Me.FxUp.Add(Fxvalue)
            Else
                Dim Value As String = ""
                Dim Fxvalue As String = ""
                Call GetDUValue(Me.PubCount, Value, Fxvalue)

                Me.Up.Add(Me.UDPreValue & Value)
                Me.FxUp.Add(Fxvalue)
            End If
        End While
        If Me.UpRow <= grdUp.RowCount - 2 Then
            Call UpCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' Runs once the up grid has no rows left and labels the rest of the current down row in the
    ''' same way.
    ''' </summary>
    Private Sub UpRowEnd(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)

        While Me.DownCount < CInt(grdDown.Rows(Me.DownRow).Cells(2).Value)
            Me.TempDown = Me.TempDown + CInt(grdDown.Rows(Me.DownRow).Cells(1).Value)
            Me.DownCount = Me.DownCount + 1
            If Me.TempDown <> Me.TempUp Then
                Me.PubCount = Me.PubCount + 1

                Dim Value As String = ""
                Dim Fxvalue As String = ""
                Call GetDUValue(Me.PubCount, Value, Fxvalue)

                Me.Down.Add(Me.UDPreValue & Value)
                Me.FxDown.Add(Fxvalue)
            Else
                Dim Value As String = ""
                Dim Fxvalue As String = ""
                Call GetDUValue(Me.PubCount, Value, Fxvalue)

                Me.Down.Add(Me.UDPreValue & Value)
                Me.FxDown.Add(Fxvalue)
            End If

        End While
        If Me.DownRow <= grdDown.RowCount - 2 Then
            Call DownCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' The down step overshot, so it is taken back and only the up side is labelled, as in
    ''' LeftMaxRight.
    ''' </summary>
    Private Sub DownMaxUp(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        Me.TempDown = Me.TempDown - CInt(grdDown.Rows(Me.DownRow).Cells(1).Value)
        Me.UpCount = Me.UpCount + 1
        If Me.TempDown <> Me.TempUp Then

            Me.PubCount = Me.PubCount + 1
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetDUValue(Me.PubCount, Value, Fxvalue)

            Me.Up.Add(Me.UDPreValue & Value)
            Me.FxUp.Add(Fxvalue)
        Else
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetDUValue(Me.PubCount, Value, Fxvalue)

            Me.Up.Add(Me.UDPreValue & Value)
            Me.FxUp.Add(Fxvalue)

        End If
        If Me.UpCount >= CInt(grdUp.Rows(Me.UpRow).Cells(2).Value) Then
            Call UpCurRowEnd()
        End If
    End Sub

    ''' <summary>
    ''' The up step overshot, so it is taken back and only the down side is labelled.
    ''' </summary>
    Private Sub UpMaxDown(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        Me.TempUp = Me.TempUp - CInt(grdUp.Rows(Me.UpRow).Cells(1).Value)
        Me.DownCount = Me.DownCount + 1
        If Me.TempDown <> Me.TempUp Then
            Me.PubCount = Me.PubCount + 1
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetDUValue(Me.PubCount, Value, Fxvalue)

            Me.Down.Add(Me.UDPreValue & Value)
            Me.FxDown.Add(Fxvalue)
        Else
            Dim Value As String = ""
            Dim Fxvalue As String = ""
            Call GetDUValue(Me.PubCount, Value, Fxvalue)

            Me.Down.Add(Me.UDPreValue & Value)
            Me.FxDown.Add(Fxvalue)
        End If
        If Me.DownCount >= CInt(grdDown.Rows(Me.DownRow).Cells(2).Value) Then
            Call DownCurRowEnd()
        End If
    End Sub

    '上下不排列
    Public Function UnOrderUD(ByVal grddow As DataGridView, ByVal grdUp As DataGridView) As Boolean
        ' Labels come from each row's own start and end text, not from positions. And evaluates
        ' both operands, so the up grid is processed even when the down grid fails. The result is
        ' True only when both succeed.
        Call Me.InitUDCase()
        If Me.UnOrder(grddow, Down, True) = True And Me.UnOrder(grdUp, Me.Up, True) = True Then Return True
        Return False
    End Function
    '左右不排列
    Public Function UnOrderLR(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView) As Boolean
        ' Left and right use UnOrder's letter branch, and the Fx lists keep only their start
        ' entry.
        Call Me.InitLRCase()
        If Me.UnOrder(grdLeft, Me.AxesLeft, False) = True And Me.UnOrder(grdRight, Me.AxesRight, False) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' For each data row, blank cells 3 and 4 become empty strings and CreateAxesForm.GetPreValue
    ''' splits column 3 into Value and FxValue. Column 0 then gets the 1-based row number, and
    ''' column 2 minus one interior labels are appended, followed by the column 4 text as the row's
    ''' end. The start label is not appended, so rows chain through the previous row's end. A False
    ''' from GetPreValue stops at that row, with earlier rows already written.
    ''' </summary>
    Private Function UnOrder(ByVal grd As DataGridView, ByRef Axes As ArrayList, ByVal IsDownUP As Boolean) As Boolean

        Dim Value As String = ""
        Dim FxValue As String = ""

        For j As Integer = 0 To grd.RowCount - 2

            If grd.Rows(j).Cells(3).Value Is Nothing Then
                grd.Rows(j).Cells(3).Value = ""
            End If
            If grd.Rows(j).Cells(4).Value Is Nothing Then
                grd.Rows(j).Cells(4).Value = ""
            End If

            If Not CreateAxesForm.GetPreValue(CStr(grd.Rows(j).Cells(3).Value), Value, FxValue) Then
                Return False
            End If
            grd.Rows(j).Cells(0).Value = j + 1
            Dim k As Integer = 0
            ' k is the code just before the first interior label: Value "X", FxValue "C" and count
            ' 3 append "XD" and "XE", then the column 4 text. An empty FxValue gives k = 64, so
            ' interior labels start at "A". Only the first character of FxValue counts.
            If IsDownUP = False Then
                If FxValue = "" Then
                    k = Asc("A") - 1
                Else
                    k = Asc(FxValue)
                End If
                For n As Integer = 1 To CInt(grd.Rows(j).Cells(2).Value) - 1
                    Axes.Add(Value & Chr(k + n))
                Next
            Else
                ' FxValue must convert with CInt. k + n is summed before &, so FxValue "5" with
                ' count 3 appends Value6 and Value7. An empty FxValue starts the interior numbers
                ' at 1.
                If FxValue = "" Then
                    k = 0
                Else
                    k = CInt(FxValue)
                End If
                For n As Integer = 1 To CInt(grd.Rows(j).Cells(2).Value) - 1
                    Axes.Add(Value & k + n)
                Next
            End If
            Axes.Add(CStr(grd.Rows(j).Cells(4).Value))
        Next
        Return True
    End Function

    '判断轴号是否相同
    Public Function IsSameAxesNum(ByVal AxesNums1 As ArrayList, ByVal AxesNums2 As ArrayList) As Boolean
        ' Returns False when any label from index 1 on appears in both lists, and True otherwise.
        ' Index 0, the start label, is left out of this cross check, so two lists that both start
        ' at "A" pass. A missing or one-entry list has only a start label, so the other list is
        ' checked alone for repeats, and two such lists pass outright.
        If AxesNums1 Is Nothing OrElse AxesNums1.Count = 1 Then
            If AxesNums2 Is Nothing OrElse AxesNums2.Count = 1 Then
                Return True
            End If
        End If
        If AxesNums1 Is Nothing OrElse AxesNums1.Count = 1 Then
            Return IsSameAxesNum(AxesNums2)
        End If
        If AxesNums2 Is Nothing OrElse AxesNums2.Count = 1 Then
            Return IsSameAxesNum(AxesNums1)
        End If
        For i As Integer = 1 To AxesNums1.Count - 1
            For j As Integer = 1 To AxesNums2.Count - 1
                If CStr(AxesNums1(i)) = CStr(AxesNums2(j)) Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    '判断轴号是否相同
    Public Function IsSameAxesNum(ByVal AxesNums As ArrayList) As Boolean
        ' Compares every pair of labels by string value, start label included. A Nothing or empty
        ' list returns True, and the first repeat found returns False.
        If AxesNums Is Nothing Then Return True
        For i As Integer = 0 To AxesNums.Count - 2
            For j As Integer = i + 1 To AxesNums.Count - 1
                If CStr(AxesNums(i)) = CStr(AxesNums(j)) Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    '角度不排列
    Public Function UnOrderAngle(ByVal grd As DataGridView) As Boolean
        ' Unlike UnOrder, a missing or empty start or end cell fails the call instead of being
        ' blanked. Only AxesAngle is filled. Rows before a failing row have already been
        ' renumbered and appended.
        Call Me.InitAngleCase()

        Dim Value As String = ""
        Dim FxValue As String = ""

        For J As Integer = 0 To grd.RowCount - 2

            If grd.Rows(J).Cells(3).Value Is Nothing Or grd.Rows(J).Cells(4).Value Is Nothing Then
                Return False
            End If
            If CStr(grd.Rows(J).Cells(3).Value) = "" Or CStr(grd.Rows(J).Cells(4).Value) = "" Then
                Return False
            End If

            If Not CreateAxesForm.GetPreValue(CStr(grd.Rows(J).Cells(3).Value), Value, FxValue) Then
                Return False
            End If
            grd.Rows(J).Cells(0).Value = J + 1
            For k As Integer = 1 To CInt(grd.Rows(J).Cells(2).Value) - 1
                ' A numeric start suffix is summed with k before concatenation, so suffix "2"
                ' with k = 1 appends Value & "3". A letter suffix steps by character code.
                If IsNumeric(FxValue) Then
                    Me.AxesAngle.Add(Value & CInt(FxValue) + k)
                Else
                    Me.AxesAngle.Add(Value & Chr(Asc(FxValue) + k))
                End If
            Next
            Me.AxesAngle.Add(CStr(grd.Rows(J).Cells(4).Value))
        Next
        Return True
    End Function

    '长度不排列
    Public Function UnOrderLength(ByVal grd As DataGridView) As Boolean
        ' Same checks as UnOrderAngle, but interior labels are always numeric. FxValue must
        ' convert with CInt, and a non-numeric or empty FxValue raises InvalidCastException
        ' instead of returning False. FxValue "2" with count 3 appends Value3 and Value4 before
        ' the column 4 text.
        Call Me.InitLenghCase()

        Dim Value As String = ""
        Dim FxValue As String = ""

        For J As Integer = 0 To grd.RowCount - 2

            If grd.Rows(J).Cells(3).Value Is Nothing Or grd.Rows(J).Cells(4).Value Is Nothing Then
                Return False
            End If
            If CStr(grd.Rows(J).Cells(3).Value) = "" Or CStr(grd.Rows(J).Cells(4).Value) = "" Then
                Return False
            End If

            If Not CreateAxesForm.GetPreValue(CStr(grd.Rows(J).Cells(3).Value), Value, FxValue) Then
                Return False
            End If
            grd.Rows(J).Cells(0).Value = J + 1
            For k As Integer = 1 To CInt(grd.Rows(J).Cells(2).Value) - 1
                Me.AxesLength.Add(Value & CInt(FxValue) + k)
            Next
            Me.AxesLength.Add(CStr(grd.Rows(J).Cells(4).Value))
        Next
        Return True
    End Function

End Class
