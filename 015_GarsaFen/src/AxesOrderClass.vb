' Generates axis labels for the grid-building form Af in four families: left with right and down
' with up (each pair walked together), plus angle and radial length for arc grids, and a manual
' mode that expands start and end labels typed into the grids. Each pass reads spacing (column 1)
' and axis count (column 2) from DataGridView rows and appends one label per axis to a public
' ArrayList. Entry 0 of that list is a seed set by an Init routine, and a parallel Fx list holds
' alternate labels. When a row finishes, its first and last labels go to Af.FillLGrd. The prefix
' and start fields are read by the Init routines at the start of each pass, so they must be set
' before it; IsSameAxesNum then checks finished lists for repeated labels.
Imports System.Windows.Forms

Public Class AxesOrderClass
    ''' <summary>
    ''' Left-side labels. Entry 0 is the seed written by InitLRCase, and each axis placed on the
    ''' left appends one more; FxAxesLeft grows alongside with the alternate labels, and the other
    ''' side lists follow the same pattern.
    ''' </summary>
    Public AxesLeft As New ArrayList
    Public FxAxesLeft As New ArrayList
    Public LeftValue As New ArrayList
    Public AxesRight As New ArrayList
    Public FxAxesRight As New ArrayList
    Public RightValue As New ArrayList
    Public Down As New ArrayList
    Public FxDown As New ArrayList
    Public DownValue As New ArrayList
    Public Up As New ArrayList
    Public FxUp As New ArrayList
    Public UpValue As New ArrayList
    Public AxesAngle As New ArrayList
    Public FxAxesAngle As New ArrayList
    Public AngleValue As New ArrayList
    Public AxesLength As New ArrayList
    Public FxAxesLength As New ArrayList
    Public RadialLength As New ArrayList
    Public IsZX As Boolean = True
    Public IsLine As Boolean = True
    Public Af As CreateAxesForm
    ''' <summary>
    ''' Prefix and start label for each family. The Init routines copy them into the seed entries
    ''' and replace an empty start with "A" (left/right, angle) or "1" (down/up, length).
    ''' </summary>
    Public LRPreValue As String = ""
    Public LRInitValue As String = ""
    Public UDPreValue As String = ""
    Public UDInitValue As String = ""
    Public AngPreValue As String = ""
    Public AngInitValue As String = ""
    Public LenPreValue As String = ""
    Public LenInitValue As String = ""
    ''' <summary>
    ''' Row cursors and per-row placed counts for the paired passes; a CurRowEnd routine advances a
    ''' cursor and zeroes its count.
    ''' </summary>
    Dim LeftRow As Integer = 0
    Dim RightRow As Integer = 0
    ''' <summary>
    ''' Label counter shared by the left/right and down/up passes. It holds a character code for
    ''' letter starts, or Asc("0") plus the number for numeric starts. InitLRCase and InitUDCase
    ''' each reseed it, so the two passes must not run interleaved.
    ''' </summary>
    Dim PubCount As Integer = 0
    Dim LeftCount As Integer = 0
    Dim RightCount As Integer = 0
    ''' <summary>
    ''' Running distance of each side's last placed axis, summed from column 1 spacings; comparing
    ''' the two decides which side receives the next axis.
    ''' </summary>
    Dim TempLeft As Integer = 0
    Dim TempRight As Integer = 0
    Dim DownRow As Integer = 0
    Dim UpRow As Integer = 0
    Dim UpCount As Integer = 0
    Dim DownCount As Integer = 0
    Dim TempDown As Single = 0
    Dim TempUp As Single = 0
    Public InsertX As Double = 0
    Public InsertY As Double = 0
    Public InsertIndex As Integer = 1
    Public ZHAngle As Double
    Public RotateAngle As Double
    '半径
    Public StartRadius As Double
    '角度
    Public StartAngle As Double
    Public Bleft As Boolean = True
    Public Bright As Boolean = True
    Public Bup As Boolean = True
    Public Bdown As Boolean = True
    Public Blength As Boolean = True
    Public Bangle As Boolean = True
    Public Bstart As Boolean = True
    '角度轴线
    Public Function AngleAxesOrder(ByVal grdAngle As DataGridView) As Boolean
        ' Labels continue from AngInitValue, unprefixed. Asc runs before the numeric test, so the
        ' start must not be empty; InitAngleCase ensures that. A letter start moves one character
        ' code per axis with no letters skipped, so start "A" and count 3 give B, C, D, while the
        ' alternate list gets "-A1", "-A2", "-A3" and keeps counting across rows.
        InitAngleCase()
        ' Only rows 0 to RowCount-2 are read and the last row is left out, so a grid holding just
        ' that row yields nothing beyond the seed.
        If grdAngle.Rows.Count > 1 Then
            Dim strvalue As String = "1"
            If Me.AxesAngle.Count > 0 Then
                strvalue = Me.AngInitValue
            End If
            Dim isinteger As Boolean = True
            isinteger = IsNumeric(strvalue)
            Dim valueone As Integer = Asc(strvalue)
            If isinteger = True Then
                ' For a numeric start the Integer is reassigned from the string, so start "3"
                ' yields 4, 5, and so on rather than character codes.
                valueone = strvalue
            End If
            Dim fxnumber As Integer = 0
            For i As Integer = 0 To grdAngle.Rows.Count - 2
                ' Column 2 is the row's axis count; a blank count converts to 0 and adds no
                ' labels.
                For j As Integer = 0 To CInt(grdAngle.Rows(i).Cells(2).Value) - 1
                    valueone = valueone + 1
                    fxnumber = fxnumber + 1
                    If isinteger = True Then
                        Me.AxesAngle.Add(Me.AngPreValue & valueone)
                    Else
                        Me.AxesAngle.Add(Me.AngPreValue & Chr(valueone))
                    End If
                    Me.FxAxesAngle.Add("-A" & fxnumber)
                Next
                Dim value As String = ""
                Dim fxvalue As String = ""
                ' ArcRadioFx picks which list feeds the grid. The first row begins at the seed
                ' entry, later rows begin at the previous row's column 4 end label, and every row
                ' ends at the newest label. Labels are read from and written to Af.grdAngle, while
                ' counts come from the grid passed in.
                If Me.Af.ArcRadioFx.Checked = True Then
                    If i = 0 Then
                        value = Me.FxAxesAngle(0)
                    Else
                        value = Me.Af.grdAngle.Rows(i - 1).Cells(4).Value
                    End If
                    fxvalue = Me.FxAxesAngle(Me.FxAxesAngle.Count - 1)
                Else
                    If i = 0 Then
                        value = Me.AxesAngle(0)
                    Else
                        value = Me.Af.grdAngle.Rows(i - 1).Cells(4).Value
                    End If
                    fxvalue = Me.AxesAngle(Me.AxesAngle.Count - 1)
                End If
                Af.FillLGrd(Af.grdAngle, i, value, fxvalue)
            Next
        End If
        Return True
    End Function
    '径向轴线
    Public Function LengthAxesOrder(ByVal grdLength As DataGridView) As Boolean
        ' Same walk as AngleAxesOrder with a default start of "1", but the alternates are plain
        ' negative numbers. With an empty prefix, a first row of count 2 adds main labels "2", "3"
        ' and alternates "-1", "-2".
        InitLenghCase()
        If grdLength.Rows.Count > 1 Then
            Dim strvalue As String = "1"
            If Me.AxesLength.Count > 0 Then
                strvalue = Me.LenInitValue
            End If
            Dim isinteger As Boolean = True
            isinteger = IsNumeric(strvalue)
            Dim valueone As Integer = Asc(strvalue)
            If isinteger = True Then
                valueone = strvalue
            End If
            Dim fxnumber As Integer = 0
            For i As Integer = 0 To grdLength.Rows.Count - 2
                For j As Integer = 0 To CInt(grdLength.Rows(i).Cells(2).Value) - 1
                    valueone = valueone + 1
                    fxnumber = fxnumber - 1
                    If isinteger = True Then
                        Me.AxesLength.Add(Me.LenPreValue & valueone)
                    Else
                        Me.AxesLength.Add(Me.LenPreValue & Chr(valueone))
                    End If
                    Me.FxAxesLength.Add(CStr(fxnumber))
                Next
                Dim value As String = ""
                Dim fxvalue As String = ""
                If Me.Af.ArcRadioFx.Checked = True Then
                    If i = 0 Then
                        value = Me.FxAxesLength(0)
                    Else
                        value = Me.Af.grdLength.Rows(i - 1).Cells(4).Value
                    End If
                    fxvalue = Me.FxAxesLength(Me.FxAxesLength.Count - 1)
                Else
                    If i = 0 Then
                        value = Me.AxesLength(0)
                    Else
                        value = Me.Af.grdLength.Rows(i - 1).Cells(4).Value
                    End If
                    fxvalue = Me.AxesLength(Me.AxesLength.Count - 1)
                End If
                Af.FillLGrd(Af.grdLength, i, value, fxvalue)
            Next
        End If
        Return True
    End Function
    '角度轴线初始化
    Private Sub InitAngleCase()
        ' Rebuilds both angle lists to a single seed of prefix plus start, so each pass starts
        ' over rather than appending to the previous run; the Fx seed is the main label, not an
        ' alternate.
        If Me.AngInitValue = "" Then
            Me.AngInitValue = "A"
            Me.AxesAngle.Clear()
            Me.AxesAngle.Add(Me.AngPreValue & Me.AngInitValue)
            Me.FxAxesAngle.Clear()
            Me.FxAxesAngle.Add(Me.AngPreValue & Me.AngInitValue)
        Else
            Me.AxesAngle.Clear()
            Me.AxesAngle.Add(Me.AngPreValue & Me.AngInitValue)
            Me.FxAxesAngle.Clear()
            Me.FxAxesAngle.Add(Me.AngPreValue & Me.AngInitValue)
        End If
    End Sub
    '径向轴线初始化
    Private Sub InitLenghCase()
        ' Same reset for the radial lists, defaulting an empty start to "1".
        If Me.LenInitValue = "" Then
            Me.LenInitValue = "1"
            Me.AxesLength.Clear()
            Me.AxesLength.Add(Me.LenPreValue & Me.LenInitValue)
            Me.FxAxesLength.Clear()
            Me.FxAxesLength.Add(Me.LenPreValue & Me.LenInitValue)
        Else
            Me.AxesLength.Clear()
            Me.AxesLength.Add(Me.LenPreValue & Me.LenInitValue)
            Me.FxAxesLength.Clear()
            Me.FxAxesLength.Add(Me.LenPreValue & Me.LenInitValue)
        End If
    End Sub
    '左右轴线初始化
    Private Sub InitLRCase()
        ' An empty start becomes "A", but the four seeds then hold only the prefix; otherwise each
        ' seed is prefix plus start. These seeds are what the CurRowEnd routines hand to the grid
        ' as the first row's begin label.
        If Me.LRInitValue = "" Then
            Me.LRInitValue = "A"
            Me.AxesLeft.Clear()
            Me.AxesLeft.Add(Me.LRPreValue & "")
            Me.FxAxesLeft.Clear()
            Me.FxAxesLeft.Add(Me.LRPreValue & "")
            Me.AxesRight.Clear()
            Me.AxesRight.Add(Me.LRPreValue & "")
            Me.FxAxesRight.Clear()
            Me.FxAxesRight.Add(Me.LRPreValue & "")
        Else
            Me.AxesLeft.Clear()
            Me.AxesLeft.Add(Me.LRPreValue & Me.LRInitValue)
            Me.FxAxesLeft.Clear()
            Me.FxAxesLeft.Add(Me.LRPreValue & Me.LRInitValue)
            Me.AxesRight.Clear()
            Me.AxesRight.Add(Me.LRPreValue & Me.LRInitValue)
            Me.FxAxesRight.Clear()
            Me.FxAxesRight.Add(Me.LRPreValue & Me.LRInitValue)
        End If
        ' Only the first character of a letter start counts. Start "A" gives 65 and start "3"
        ' gives 51, so after one increment the first label drawn is "B" or "4".
        PubCount = If(IsNumeric(Me.LRInitValue), Asc("0") + CInt(Me.LRInitValue), Asc(Me.LRInitValue))
        ' Cursors and distances restart here, but LeftCount and RightCount are zeroed only by the
        ' CurRowEnd routines.
        LeftRow = 0
        RightRow = 0
        TempLeft = 0
        TempRight = 0
    End Sub
    '上下轴线初始化
    Private Sub InitUDCase()
        ' Same reset for down/up, with "1" as the default start; an empty start leaves prefix-only
        ' seeds.
        If Me.UDInitValue = "" Then
            Me.UDInitValue = "1"
            Me.Down.Clear()
            Me.Down.Add(Me.UDPreValue & "")
            Me.FxDown.Clear()
            Me.FxDown.Add(Me.UDPreValue & "")
            Me.Up.Clear()
            Me.Up.Add(Me.UDPreValue & "")
            Me.FxUp.Clear()
            Me.FxUp.Add(Me.UDPreValue & "")
        Else
            Me.Down.Clear()
            Me.Down.Add(Me.UDPreValue & Me.UDInitValue)
            Me.FxDown.Clear()
            Me.FxDown.Add(Me.UDPreValue & Me.UDInitValue)
            Me.Up.Clear()
            Me.Up.Add(Me.UDPreValue & Me.UDInitValue)
            Me.FxUp.Clear()
            Me.FxUp.Add(Me.UDPreValue & Me.UDInitValue)
        End If
        PubCount = If(IsNumeric(Me.UDInitValue), Asc("0") + CInt(Me.UDInitValue), Asc(Me.UDInitValue))
        DownRow = 0
        UpRow = 0
        TempDown = 0
        TempUp = 0
    End Sub
    ''' <summary>
    ''' Labels the left and right grids together. Each inner step advances whichever side is behind
    ''' in running distance, so axes at the same distance on both sides share one label and the rest
    ''' get fresh labels from PubCount. Rows finish through LeftCurRowEnd and RightCurRowEnd, which
    ''' also move the cursors.
    ''' </summary>
    Public Function LR_AxesOrder(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView) As Boolean
        InitLRCase()
        While LeftRow <= grdLeft.RowCount - 2 Or RightRow <= grdRight.RowCount - 2
            ' Runs while either side's current row still needs axes. A side past its last data row
            ' points at the grid's final row, and this test relies on that row's count cell being
            ' Nothing to treat the side as finished.
            While Not (grdLeft.Rows(LeftRow).Cells(2).Value Is Nothing OrElse LeftCount >= CInt(grdLeft.Rows(LeftRow).Cells(2).Value)) OrElse _
                    (grdRight.Rows(RightRow).Cells(2).Value IsNot Nothing AndAlso RightCount < CInt(grdRight.Rows(RightRow).Cells(2).Value))
                ' With both sides active, each takes one spacing step and the helper undoes the
                ' longer one. Example from start "A": left row spacing 3000 count 2, right row
                ' 6000 count 1. Step one, 3000 < 6000, so RightMaxLeft undoes the right step and
                ' gives left "B". Step two, 6000 = 6000, so LREqual gives both sides "C" and ends
                ' both rows.
                If LeftRow <= grdLeft.RowCount - 2 And RightRow <= grdRight.RowCount - 2 Then
                    TempLeft += CInt(grdLeft.Rows(LeftRow).Cells(1).Value)
                    TempRight += CInt(grdRight.Rows(RightRow).Cells(1).Value)
                    If TempLeft > TempRight Then
                        LeftMaxRight(grdLeft, grdRight)
                    ElseIf TempLeft < TempRight Then
                        RightMaxLeft(grdLeft, grdRight)
                    Else
                        LREqual(grdLeft, grdRight)
                    End If
                ElseIf LeftRow <= grdLeft.RowCount - 2 Then
                    RightRowEnd(grdLeft, grdRight)
                Else
                    LeftRowEnd(grdLeft, grdRight)
                End If
            End While
            ' Finishes rows the inner loop never entered, such as one whose count is blank or 0
            ' (CInt gives 0); without this the cursor would stay on that row and the outer loop
            ' would not end.
            If LeftRow <= grdLeft.RowCount - 2 AndAlso LeftCount >= CInt(grdLeft.Rows(LeftRow).Cells(2).Value) Then LeftCurRowEnd()
            If RightRow <= grdRight.RowCount - 2 AndAlso RightCount >= CInt(grdRight.Rows(RightRow).Cells(2).Value) Then RightCurRowEnd()
        End While
        Return True
    End Function
    ''' <summary>
    ''' Same walk as LR_AxesOrder for the down and up grids, using GetDUValue, the Down/Up lists and
    ''' Single running distances.
    ''' </summary>
    Public Function UD_AxesOrder(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView) As Boolean
        InitUDCase()
        While DownRow <= grdDown.RowCount - 2 Or UpRow <= grdUp.RowCount - 2
            While Not (grdDown.Rows(DownRow).Cells(2).Value Is Nothing OrElse DownCount >= CInt(grdDown.Rows(DownRow).Cells(2).Value)) OrElse _
                    (grdUp.Rows(UpRow).Cells(2).Value IsNot Nothing AndAlso UpCount < CInt(grdUp.Rows(UpRow).Cells(2).Value))
                If DownRow <= grdDown.RowCount - 2 And UpRow <= grdUp.RowCount - 2 Then
                    TempDown += CInt(grdDown.Rows(DownRow).Cells(1).Value)
                    TempUp += CInt(grdUp.Rows(UpRow).Cells(1).Value)
                    If TempDown > TempUp Then
                        DownMaxUp(grdDown, grdUp) '下边间距大于上边时，向上边插入
                    ElseIf TempDown < TempUp Then
                        UpMaxDown(grdDown, grdUp)
                    Else
                        DownUpEqual(grdDown, grdUp)
                    End If
                ElseIf DownRow <= grdDown.RowCount - 2 Then
                    UpRowEnd(grdDown, grdUp) '上边已经到最后
                Else
                    DownRowEnd(grdDown, grdUp)
                End If
            End While
            If DownRow <= grdDown.RowCount - 2 AndAlso DownCount >= CInt(grdDown.Rows(DownRow).Cells(2).Value) Then DownCurRowEnd()
            If UpRow <= grdUp.RowCount - 2 AndAlso UpCount >= CInt(grdUp.Rows(UpRow).Cells(2).Value) Then UpCurRowEnd()
        End While
        Return True
    End Function
    '增加右侧当前行结尾处理
    Private Sub RightCurRowEnd()
        ' Labels are written back only when LineAutoOrder is checked; the cursor advance and count
        ' reset below happen either way, so the walk itself is unchanged.
        If Af.LineAutoOrder.Checked = True Then
            Dim beginvalue As String = ""
            Dim endvalue As String = ""
            ' RadioFX picks the alternate or main list. The begin label is the seed for row 0 and
            ' otherwise the previous row's column 4 end label. The end label is the latest label
            ' added, which matches the row only because this runs straight after the row's last
            ' axis.
            If Af.RadioFX.Checked = True Then
                If RightRow = 0 Then
                    beginvalue = FxAxesRight(0)
                Else
                    beginvalue = Af.grdRight.Rows(RightRow - 1).Cells(4).Value
                End If
                endvalue = FxAxesRight(FxAxesRight.Count - 1)
            Else
                If RightRow = 0 Then
                    beginvalue = AxesRight(0)
                Else
                    beginvalue = Af.grdRight.Rows(RightRow - 1).Cells(4).Value
                End If
                endvalue = AxesRight(AxesRight.Count - 1)
            End If
            Af.FillLGrd(Af.grdRight, RightRow, beginvalue, endvalue)
        End If
        RightRow += 1
        RightCount = 0
    End Sub
    '增加左侧当前行结尾处理
    Private Sub LeftCurRowEnd()
        ' Mirror of RightCurRowEnd for the left grid.
        If Af.LineAutoOrder.Checked = True Then
            Dim beginvalue As String = ""
            Dim endvalue As String = ""
            If Af.RadioFX.Checked = True Then
                If LeftRow = 0 Then
                    beginvalue = FxAxesLeft(0)
                Else
                    beginvalue = Af.grdLeft.Rows(LeftRow - 1).Cells(4).Value
                End If
                endvalue = FxAxesLeft(FxAxesLeft.Count - 1)
            Else
                If LeftRow = 0 Then
                    beginvalue = AxesLeft(0)
                Else
                    beginvalue = Af.grdLeft.Rows(LeftRow - 1).Cells(4).Value
                End If
                endvalue = AxesLeft(AxesLeft.Count - 1)
            End If
            Af.FillLGrd(Af.grdLeft, LeftRow, beginvalue, endvalue)
        End If
        LeftRow += 1
        LeftCount = 0
    End Sub
    '获取新的轴号字母
    Private Sub GetLRValue(ByVal pubcount As Integer, ByRef value As String, ByRef fxvalue As String)
        ' Turns a PubCount into a main label and an alternate label. The scheme follows
        ' LRInitValue: upper-case letters, lower-case letters (first character code 97 or more) or
        ' numbers.
        value = ""
        fxvalue = ""
        If IsNumeric(LRInitValue) = False Then
            If Asc(LRInitValue) < 97 Then
                If pubcount > 87 Then
                    value = "A" & pubcount - 87
                Else
                    If pubcount >= 73 AndAlso pubcount < 78 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 78 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                End If
                ' The alternate label counts from A, so 66 gives "-A1".
                fxvalue = "-A" & pubcount - 65
            Else
                ' Lower-case mirror: i and o are skipped, j to n and p to y follow, 120 gives
                ' "a1", and alternates count from 97.
                If pubcount > 119 Then
                    value = "a" & pubcount - 119
                Else
                    If pubcount >= 105 AndAlso pubcount < 110 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 110 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                End If
                fxvalue = "-a" & pubcount - 97
            End If
        Else
            ' Numeric start: PubCount began at Asc("0") plus the start, so for "1" it is 49, and
            ' the next count, 50, gives 2 here and "-1" below.
            value = pubcount - 57 + 9
            fxvalue = "-" & pubcount - 57 + 8
        End If
    End Sub
    '左右轴线相等时
    Private Sub LREqual(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' Both sides reach the same distance, so one new label goes to both lists, and each row
        ' that has reached its column 2 count is ended.
        RightCount += 1
        LeftCount += 1
        PubCount += 1
        Dim value As String = ""
        Dim fxvalue As String = ""
        GetLRValue(PubCount, value, fxvalue)
        AxesRight.Add(Me.LRPreValue & value)
        FxAxesRight.Add(fxvalue)
        AxesLeft.Add(Me.LRPreValue & value)
        FxAxesLeft.Add(fxvalue)
        If LeftCount >= CInt(grdLeft.Rows(LeftRow).Cells(2).Value) Then
            LeftCurRowEnd()
        End If
        If RightCount >= CInt(grdRight.Rows(RightRow).Cells(2).Value) Then
            RightCurRowEnd()
        End If
    End Sub
    '右侧轴网结尾处理
    Public Sub RightRowEnd(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' Places the remaining axes of the current left row with no right side to align to. A left
        ' axis landing on the right's final distance reuses the current PubCount label, and every
        ' other axis draws a new one; the row is ended only while the cursor is on a data row.
        While grdLeft.Rows(LeftRow).Cells(2).Value IsNot Nothing AndAlso LeftCount < grdLeft.Rows(LeftRow).Cells(2).Value
            TempLeft += grdLeft.Rows(LeftRow).Cells(1).Value
            LeftCount += 1
            If TempRight <> TempLeft Then
                PubCount += 1
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetLRValue(PubCount, value, fxvalue)
                AxesLeft.Add(Me.LRPreValue & value)
                FxAxesLeft.Add(fxvalue)
            Else
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetLRValue(PubCount, value, fxvalue)
                AxesLeft.Add(Me.LRPreValue & value)
                FxAxesLeft.Add(fxvalue)
            End If
        End While
        If LeftRow <= grdLeft.RowCount - 2 Then
            LeftCurRowEnd()
        End If
    End Sub
    '左侧轴网结尾处理
    Public Sub LeftRowEnd(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' Mirror of RightRowEnd that finishes the current right row alone.
        While grdRight.Rows(RightRow).Cells(2).Value IsNot Nothing AndAlso RightCount < grdRight.Rows(RightRow).Cells(2).Value
            TempRight += grdRight.Rows(RightRow).Cells(1).Value
            RightCount += 1
            If TempLeft <> TempRight Then
                PubCount += 1
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetLRValue(PubCount, value, fxvalue)
                AxesRight.Add(Me.LRPreValue & value)
                FxAxesRight.Add(fxvalue)
            Else
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetLRValue(PubCount, value, fxvalue)
                AxesRight.Add(Me.LRPreValue & value)
                FxAxesRight.Add(fxvalue)
            End If
        End While
        If RightRow <= grdRight.RowCount - 2 Then
            RightCurRowEnd()
        End If
    End Sub
    '左侧比右侧大时，向右侧插入
    Private Sub LeftMaxRight(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' The left step overshot, so it is undone and only the right side gets an axis. The label
        ' is reused when the right's new distance equals the left's last placed distance. Example
        ' from "A": left 6000 count 1 and right 3000 count 2 put TempLeft back at 0, give right
        ' "B" at 3000, and the next step meets at 6000 for "C".
        TempLeft -= CInt(grdLeft.Rows(LeftRow).Cells(1).Value)
        RightCount += 1
        If TempLeft <> TempRight Then
            PubCount += 1
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetLRValue(PubCount, value, fxvalue)
            AxesRight.Add(Me.LRPreValue & value)
            FxAxesRight.Add(fxvalue)
        Else
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetLRValue(PubCount, value, fxvalue)
            AxesRight.Add(Me.LRPreValue & value)
            FxAxesRight.Add(fxvalue)
        End If
        If RightCount >= CInt(grdRight.Rows(RightRow).Cells(2).Value) Then
            RightCurRowEnd()
        End If
    End Sub
    '右侧比左侧大，向左侧插入轴线
    Private Sub RightMaxLeft(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView)
        ' Mirror of LeftMaxRight: the right step is undone and the left side gets the axis.
        TempRight -= CInt(grdRight.Rows(RightRow).Cells(1).Value)
        LeftCount += 1
        If TempLeft <> TempRight Then
            PubCount += 1
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetLRValue(PubCount, value, fxvalue)
            AxesLeft.Add(Me.LRPreValue & value)
            FxAxesLeft.Add(fxvalue)
        Else
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetLRValue(PubCount, value, fxvalue)
            AxesLeft.Add(Me.LRPreValue & value)
            FxAxesLeft.Add(fxvalue)
        End If
        If LeftCount >= CInt(grdLeft.Rows(LeftRow).Cells(2).Value) Then
            LeftCurRowEnd()
        End If
    End Sub
    '增加下侧当前行结尾处理
    Private Sub DownCurRowEnd()
        ' Same row finishing as RightCurRowEnd, for the down grid; UpCurRowEnd does the same for
        ' the up grid.
        If Af.LineAutoOrder.Checked = True Then
            Dim beginvalue As String = ""
            Dim endvalue As String = ""
            If Af.RadioFX.Checked = True Then
                If DownRow = 0 Then
                    beginvalue = FxDown(0)
                Else
                    beginvalue = Af.grdDown.Rows(DownRow - 1).Cells(4).Value
                End If
                endvalue = FxDown(FxDown.Count - 1)
            Else
                If DownRow = 0 Then
                    beginvalue = Down(0)
                Else
                    beginvalue = Af.grdDown.Rows(DownRow - 1).Cells(4).Value
                End If
                endvalue = Down(Down.Count - 1)
            End If
            Af.FillLGrd(Af.grdDown, DownRow, beginvalue, endvalue)
        End If
        DownRow += 1
        DownCount = 0
    End Sub
    '增加上侧当前行结尾处理
    Private Sub UpCurRowEnd()
        If Af.LineAutoOrder.Checked = True Then
            Dim beginvalue As String = ""
            Dim endvalue As String = ""
            If Af.RadioFX.Checked = True Then
                If UpRow = 0 Then
                    beginvalue = FxUp(0)
                Else
                    beginvalue = Af.grdUp.Rows(UpRow - 1).Cells(4).Value
                End If
                endvalue = FxUp(FxUp.Count - 1)
            Else
                If UpRow = 0 Then
                    beginvalue = Up(0)
                Else
                    beginvalue = Af.grdUp.Rows(UpRow - 1).Cells(4).Value
                End If
                endvalue = Up(Up.Count - 1)
            End If
            Af.FillLGrd(Af.grdUp, UpRow, beginvalue, endvalue)
        End If
        UpRow += 1
        UpCount = 0
    End Sub
    '获取上下轴号对应的字母
    Private Sub GetDUValue(ByVal pubcount As Integer, ByRef value As String, ByRef fxvalue As String)
        ' Same mapping as GetLRValue but keyed on UDInitValue, so a down/up start of "a" gives
        ' lower-case labels whatever left/right use.
        If IsNumeric(UDInitValue) = False Then
            value = ""
            fxvalue = ""
            If Asc(UDInitValue) < 97 Then
                If pubcount > 87 Then
                    value = "A" & pubcount - 87
                Else
                    If pubcount >= 73 AndAlso pubcount < 78 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 78 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                End If
                fxvalue = "-A" & pubcount - 65
            Else
                If pubcount > 119 Then
                    value = "a" & pubcount - 119
                Else
                    If pubcount >= 105 AndAlso pubcount < 110 Then
                        value = Chr(pubcount + 1)
                    ElseIf pubcount >= 110 Then
                        value = Chr(pubcount + 2)
                    Else
                        value = Chr(pubcount)
                    End If
                End If
                fxvalue = "-a" & pubcount - 97
            End If
        Else
            value = pubcount - 57 + 9
            fxvalue = "-" & pubcount - 57 + 8
        End If
    End Sub
    '下上轴线相等时
    Private Sub DownUpEqual(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Down/up counterpart of LREqual.
        DownCount += 1
        UpCount += 1
        PubCount += 1
        Dim value As String = ""
        Dim fxvalue As String = ""
        GetDUValue(PubCount, value, fxvalue)
        Up.Add(Me.UDPreValue & value)
        FxUp.Add(fxvalue)
        Down.Add(Me.UDPreValue & value)
        FxDown.Add(fxvalue)
        If DownCount >= CInt(grdDown.Rows(DownRow).Cells(2).Value) Then
            DownCurRowEnd()
        End If
        If UpCount >= CInt(grdUp.Rows(UpRow).Cells(2).Value) Then
            UpCurRowEnd()
        End If
    End Sub
    '下侧轴网结尾处理
    Private Sub DownRowEnd(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Finishes the current up row alone once the down grid has no rows left; up axes landing
        ' on TempDown reuse the current label.
        While grdUp.Rows(UpRow).Cells(2).Value IsNot Nothing AndAlso UpCount < grdUp.Rows(UpRow).Cells(2).Value
            TempUp += grdUp.Rows(UpRow).Cells(1).Value
            UpCount += 1
            If TempDown <> TempUp Then
                PubCount += 1
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetDUValue(PubCount, value, fxvalue)
                Up.Add(Me.UDPreValue & value)
                FxUp.Add(fxvalue)
            Else
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetDUValue(PubCount, value, fxvalue)
                Up.Add(Me.UDPreValue & value)
                FxUp.Add(fxvalue)
            End If
        End While
        If UpRow <= grdUp.RowCount - 2 Then
            UpCurRowEnd()
        End If
    End Sub
    '上侧轴网结尾处理
    Private Sub UpRowEnd(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Finishes the current down row alone after the up grid runs out.
        While grdDown.Rows(DownRow).Cells(2).Value IsNot Nothing AndAlso DownCount < grdDown.Rows(DownRow).Cells(2).Value
            TempDown += grdDown.Rows(DownRow).Cells(1).Value
            DownCount += 1
            If TempDown <> TempUp Then
                PubCount += 1
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetDUValue(PubCount, value, fxvalue)
                Down.Add(Me.UDPreValue & value)
                FxDown.Add(fxvalue)
            Else
                Dim value As String = ""
                Dim fxvalue As String = ""
                GetDUValue(PubCount, value, fxvalue)
                Down.Add(Me.UDPreValue & value)
                FxDown.Add(fxvalue)
            End If
        End While
        If DownRow <= grdDown.RowCount - 2 Then
            DownCurRowEnd()
        End If
    End Sub
    '下侧比上侧大时，向上侧插入
    Private Sub DownMaxUp(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Undoes the down step and gives the up side the axis, reusing the current label when the
        ' up distance meets the down side's last distance.
        TempDown -= CInt(grdDown.Rows(DownRow).Cells(1).Value)
        UpCount += 1
        If TempDown <> TempUp Then
            PubCount += 1
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetDUValue(PubCount, value, fxvalue)
            Up.Add(Me.UDPreValue & value)
            FxUp.Add(fxvalue)
        Else
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetDUValue(PubCount, value, fxvalue)
            Up.Add(Me.UDPreValue & value)
            FxUp.Add(fxvalue)
        End If
        If UpCount >= CInt(grdUp.Rows(UpRow).Cells(2).Value) Then
            UpCurRowEnd()
        End If
    End Sub
    '上侧比下侧大时，向下侧插入
    Private Sub UpMaxDown(ByVal grdDown As DataGridView, ByVal grdUp As DataGridView)
        ' Mirror of DownMaxUp: the up step is undone and the down side gets the axis.
        TempUp -= CInt(grdUp.Rows(UpRow).Cells(1).Value)
        DownCount += 1
        If TempDown <> TempUp Then
            PubCount += 1
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetDUValue(PubCount, value, fxvalue)
            Down.Add(Me.UDPreValue & value)
            FxDown.Add(fxvalue)
        Else
            Dim value As String = ""
            Dim fxvalue As String = ""
            GetDUValue(PubCount, value, fxvalue)
            Down.Add(Me.UDPreValue & value)
            FxDown.Add(fxvalue)
        End If
        If DownCount >= CInt(grdDown.Rows(DownRow).Cells(2).Value) Then
            DownCurRowEnd()
        End If
    End Sub
    '上下网格非自动排序
    Public Function UnOrderUD(ByVal grddow As DataGridView, ByVal grdUp As DataGridView) As Boolean
        ' Manual mode: reseeds the lists, then expands each grid from its own start and end
        ' labels. And, unlike AndAlso, runs both sides even when the first fails, and the result
        ' is False if either does.
        InitUDCase()
        If UnOrder(grddow, Down, True) And UnOrder(grdUp, Up, True) Then
            Return True
        Else
            Return False
        End If
    End Function
    '左右网格非自动排序
    Public Function UnOrderLR(ByVal grdLeft As DataGridView, ByVal grdRight As DataGridView) As Boolean
        ' Left/right counterpart of UnOrderUD, with the same non-short-circuit And.
        InitLRCase()
        If UnOrder(grdLeft, AxesLeft, False) And UnOrder(grdRight, AxesRight, False) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Blank start and end cells are set to "". Af.GetPreValue splits the start label into a prefix
    ''' and a remainder; a False from it ends the call with False, leaving earlier rows' labels
    ''' already appended. Column 0 is renumbered from 1.
    ''' </summary>
    Private Function UnOrder(ByVal grd As DataGridView, ByRef Axes As ArrayList, ByVal IsDownUP As Boolean) As Boolean
        Dim preString As String = ""
        Dim secondstring As String = ""
        For i As Integer = 0 To grd.RowCount - 2
            If grd.Rows(i).Cells(3).Value Is Nothing Then
                grd.Rows(i).Cells(3).Value = ""
            End If
            If grd.Rows(i).Cells(4).Value Is Nothing Then
                grd.Rows(i).Cells(4).Value = ""
            End If
            If Af.GetPreValue(CStr(grd.Rows(i).Cells(3).Value), preString, secondstring) = False Then
                Return False
            End If
            grd.Rows(i).Cells(0).Value = i + 1
            Dim initAscii As Integer = 0
            If secondstring = "" Then
                initAscii = 0
            Else
                initAscii = Asc(secondstring)
            End If
            ' Intermediate labels step the first character of the remainder. A remainder "B" with
            ' count 3 adds prefix plus "C" and "D", then the row's end label, so a row with count
            ' n of at least 1 adds n labels. An empty remainder starts from code 0.
            For j As Integer = 1 To CInt(grd.Rows(i).Cells(2).Value) - 1
                Axes.Add(preString & Chr(initAscii + j))
            Next
            Axes.Add(CStr(grd.Rows(i).Cells(4).Value))
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns False once a label appears in both lists, ignoring index 0 of each (the seed). When
    ''' one list holds only its seed, the other is checked for repeats within itself, seed included.
    ''' Two seed-only lists, or a Nothing first list with a seed-only second, give True.
    ''' </summary>
    Public Function IsSameAxesNum(ByVal AxesNums1 As ArrayList, ByVal AxesNums2 As ArrayList) As Boolean
        If (AxesNums1 Is Nothing OrElse AxesNums1.Count = 1) AndAlso (AxesNums2 Is Nothing Or AxesNums2.Count = 1) Then
            Return True
        ElseIf AxesNums1 Is Nothing OrElse AxesNums1.Count = 1 Then
            Return IsSameAxesNum(AxesNums2)
        ElseIf AxesNums2 Is Nothing Or AxesNums2.Count = 1 Then
            Return IsSameAxesNum(AxesNums1)
        Else
            For i As Integer = 1 To AxesNums1.Count - 1
                For j As Integer = 1 To AxesNums2.Count - 1
                    If CStr(AxesNums1(i)) = CStr(AxesNums2(j)) Then
                        Return False
                    End If
                Next
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Compares every pair by string value: False on the first repeat, True for Nothing, an empty
    ''' list or a single entry.
    ''' </summary>
    Public Function IsSameAxesNum(ByVal AxesNums As ArrayList) As Boolean
        If AxesNums Is Nothing Then
            Return True
        Else
            For i As Integer = 0 To AxesNums.Count - 2
                For j As Integer = i + 1 To AxesNums.Count - 1
                    If CStr(AxesNums(i)) = CStr(AxesNums(j)) Then
                        Return False
                    End If
                Next
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Manual angle mode: each data row needs non-empty start and end labels, or the result is
    ''' False. The remainder must convert with CInt. If GetPreValue splits a start into "A" and "3",
    ''' count 3 adds "A4", "A5", then the end label. FxAxesAngle keeps only its seed.
    ''' </summary>
    Public Function UnOrderAngle(ByVal grd As DataGridView) As Boolean
        Me.AxesAngle.Clear()
        InitAngleCase()
        Dim preString As String = ""
        Dim secondstring As String = ""
        For i As Integer = 0 To grd.RowCount - 2
            If grd.Rows(i).Cells(3).Value Is Nothing Or grd.Rows(i).Cells(4).Value Is Nothing Then
                Return False
            End If
            If CStr(grd.Rows(i).Cells(3).Value) = "" Or CStr(grd.Rows(i).Cells(4).Value) = "" Then
                Return False
            End If
            If Af.GetPreValue(CStr(grd.Rows(i).Cells(3).Value), preString, secondstring) = False Then
                Return False
            End If
            grd.Rows(i).Cells(0).Value = i + 1
            For j As Integer = 1 To CInt(grd.Rows(i).Cells(2).Value) - 1
                AxesAngle.Add(preString & (CInt(secondstring) + j))
            Next
            AxesAngle.Add(CStr(grd.Rows(i).Cells(4).Value))
        Next
        Return True
    End Function
    ''' <summary>
    ''' Radial counterpart of UnOrderAngle with the same rules, writing to AxesLength; FxAxesLength
    ''' keeps only its seed.
    ''' </summary>
    Public Function UnOrderLength(ByVal grd As DataGridView) As Boolean
        InitLenghCase()
        Dim preString As String = ""
        Dim secondstring As String = ""
        For i As Integer = 0 To grd.RowCount - 2
            If grd.Rows(i).Cells(3).Value Is Nothing Or grd.Rows(i).Cells(4).Value Is Nothing Then
                Return False
            End If
            If CStr(grd.Rows(i).Cells(3).Value) = "" Or CStr(grd.Rows(i).Cells(4).Value) = "" Then
                Return False
            End If
            If Af.GetPreValue(CStr(grd.Rows(i).Cells(3).Value), preString, secondstring) = False Then
                Return False
            End If
            grd.Rows(i).Cells(0).Value = i + 1
            For j As Integer = 1 To CInt(grd.Rows(i).Cells(2).Value) - 1
                AxesLength.Add(preString & (CInt(secondstring) + j))
            Next
            AxesLength.Add(CStr(grd.Rows(i).Cells(4).Value))
        Next
        Return True
    End Function
End Class
