' Lets the user edit axis-grid tables in a Windows Forms dialog, keeps their rows numbered and
' ordered, and redraws a preview after each change. Four grids (grdUp, grdDown, grdLeft, grdRight)
' describe straight axes on the first main tab. Two grids (grdAngle, grdLength) describe arc axes
' on the second. Every edit handler follows the same order: change the grid, renumber it, run the
' matching AxesOrder routine, then call GeneralPic or GeneralPicAcr, and it stops before redrawing
' if a step returns False. BtnOk_Click2 turns the arc inputs into radian angles and foot radii on
' AxesOrder, and SetSqlData saves all six grids as JSON on m_data.
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports RevitCXConversionLib
Imports Newtonsoft.Json
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the six grids into comma-joined column strings and stores them as one JSON property on
    ''' m_data. Each grid gives four strings, built from columns 1 to 4 (the J, Ks, S and E
    ''' suffixes). For grdAngle, BtnOk_Click2 reads column 1 as a degree step and column 2 as its
    ''' repeat count, so yxJ holds the steps and yxKs the counts.
    ''' </summary>
    Public Sub SetSqlData()
        Dim UpJ As String
        Dim UpKs As String
        Dim UpS As String
        Dim UpE As String
        ' Starting from an empty string means a grid with no data rows stores "" for each column.
        UpJ = ""
        UpKs = ""
        UpS = ""
        UpE = ""

        ' The loop stops at RowCount - 2, so the grid's last row is never read, the same row the
        ' delete handler refuses to remove. For example, rows with column 1 values 3000 and 6000
        ' plus that last row give UpJ = "3000,6000". With RowCount of 0 or 1 the loop does not run
        ' at all.
        For i As Integer = 0 To grdUp.RowCount - 2
            ' The final included row gets no comma, so the string has no trailing separator. Each
            ' cell in columns 1 to 4 of the included rows must hold a value, because
            ' Value.ToString is called on it directly.
            If i = grdUp.RowCount - 2 Then
                UpJ = UpJ + grdUp.Rows(i).Cells(1).Value.ToString
                UpKs = UpKs + grdUp.Rows(i).Cells(2).Value.ToString
                UpS = UpS + grdUp.Rows(i).Cells(3).Value.ToString
                UpE = UpE + grdUp.Rows(i).Cells(4).Value.ToString
            Else
                UpJ = UpJ + grdUp.Rows(i).Cells(1).Value.ToString + ","
                UpKs = UpKs + grdUp.Rows(i).Cells(2).Value.ToString + ","
                UpS = UpS + grdUp.Rows(i).Cells(3).Value.ToString + ","
                UpE = UpE + grdUp.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next

        Dim rightJ As String
        Dim rightKs As String
        Dim rightS As String
        Dim rightE As String
        rightJ = ""
        rightKs = ""
        rightS = ""
        rightE = ""

        ' The right-side grid is joined the same way, skipping its last row.
        For i As Integer = 0 To grdRight.RowCount - 2
            If i = grdRight.RowCount - 2 Then
                rightJ = rightJ + grdRight.Rows(i).Cells(1).Value.ToString
                rightKs = rightKs + grdRight.Rows(i).Cells(2).Value.ToString
                rightS = rightS + grdRight.Rows(i).Cells(3).Value.ToString
                rightE = rightE + grdRight.Rows(i).Cells(4).Value.ToString
            Else
                rightJ = rightJ + grdRight.Rows(i).Cells(1).Value.ToString + ","
                rightKs = rightKs + grdRight.Rows(i).Cells(2).Value.ToString + ","
                rightS = rightS + grdRight.Rows(i).Cells(3).Value.ToString + ","
                rightE = rightE + grdRight.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next

        Dim LeftJ As String
        Dim LeftKs As String
        Dim LeftS As String
        Dim LeftE As String
        LeftJ = ""
        LeftKs = ""
        LeftS = ""
        LeftE = ""

        ' The left-side grid is joined the same way.
        For i As Integer = 0 To grdLeft.RowCount - 2
            If i = grdLeft.RowCount - 2 Then
                LeftJ = LeftJ + grdLeft.Rows(i).Cells(1).Value.ToString
                LeftKs = LeftKs + grdLeft.Rows(i).Cells(2).Value.ToString
                LeftS = LeftS + grdLeft.Rows(i).Cells(3).Value.ToString
                LeftE = LeftE + grdLeft.Rows(i).Cells(4).Value.ToString
            Else
                LeftJ = LeftJ + grdLeft.Rows(i).Cells(1).Value.ToString + ","
                LeftKs = LeftKs + grdLeft.Rows(i).Cells(2).Value.ToString + ","
                LeftS = LeftS + grdLeft.Rows(i).Cells(3).Value.ToString + ","
                LeftE = LeftE + grdLeft.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next

        Dim DownJ As String
        Dim DownKs As String
        Dim DownS As String
        Dim DownE As String
        DownJ = ""
        DownKs = ""
        DownS = ""
        DownE = ""

        ' The bottom grid is joined the same way. Its strings go into the Down properties even
        ' though they are computed after Left.
        For i As Integer = 0 To grdDown.RowCount - 2
            If i = grdDown.RowCount - 2 Then
                DownJ = DownJ + grdDown.Rows(i).Cells(1).Value.ToString
                DownKs = DownKs + grdDown.Rows(i).Cells(2).Value.ToString
                DownS = DownS + grdDown.Rows(i).Cells(3).Value.ToString
                DownE = DownE + grdDown.Rows(i).Cells(4).Value.ToString
            Else
                DownJ = DownJ + grdDown.Rows(i).Cells(1).Value.ToString + ","
                DownKs = DownKs + grdDown.Rows(i).Cells(2).Value.ToString + ","
                DownS = DownS + grdDown.Rows(i).Cells(3).Value.ToString + ","
                DownE = DownE + grdDown.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next

        Dim yxJ As String
        Dim yxKs As String
        Dim yxS As String
        Dim yxE As String
        yxJ = ""
        yxKs = ""
        yxS = ""
        yxE = ""

        ' The arc angle grid is joined into the yx strings, keeping row order, so the n-th value
        ' of yxJ pairs with the n-th value of yxKs.
        For i As Integer = 0 To grdAngle.RowCount - 2
            If i = grdAngle.RowCount - 2 Then
                yxJ = yxJ + grdAngle.Rows(i).Cells(1).Value.ToString
                yxKs = yxKs + grdAngle.Rows(i).Cells(2).Value.ToString
                yxS = yxS + grdAngle.Rows(i).Cells(3).Value.ToString
                yxE = yxE + grdAngle.Rows(i).Cells(4).Value.ToString
            Else
                yxJ = yxJ + grdAngle.Rows(i).Cells(1).Value.ToString + ","
                yxKs = yxKs + grdAngle.Rows(i).Cells(2).Value.ToString + ","
                yxS = yxS + grdAngle.Rows(i).Cells(3).Value.ToString + ","
                yxE = yxE + grdAngle.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next

        Dim jsJ As String
        Dim jsKs As String
        Dim jsS As String
        Dim jsE As String
        jsJ = ""
        jsKs = ""
        jsS = ""
        jsE = ""

        ' The arc length grid is joined into the js strings in the same positional way.
        For i As Integer = 0 To grdLength.RowCount - 2
            If i = grdLength.RowCount - 2 Then
                jsJ = jsJ + grdLength.Rows(i).Cells(1).Value.ToString
                jsKs = jsKs + grdLength.Rows(i).Cells(2).Value.ToString
                jsS = jsS + grdLength.Rows(i).Cells(3).Value.ToString
                jsE = jsE + grdLength.Rows(i).Cells(4).Value.ToString
            Else
                jsJ = jsJ + grdLength.Rows(i).Cells(1).Value.ToString + ","
                jsKs = jsKs + grdLength.Rows(i).Cells(2).Value.ToString + ","
                jsS = jsS + grdLength.Rows(i).Cells(3).Value.ToString + ","
                jsE = jsE + grdLength.Rows(i).Cells(4).Value.ToString + ","
            End If
        Next


        ' Newtonsoft names each JSON member after its property by default, so renaming a
        ' Tb_createaxe_data property changes the stored text. Any reader of this JSON must use
        ' matching names.
        Dim tp As New Tb_createaxe_data
        tp.UpJ = UpJ
        tp.UpKs = UpKs
        tp.UpS = UpS
        tp.UpE = UpE

        tp.DownJ = DownJ
        tp.DownKs = DownKs
        tp.DownS = DownS
        tp.DownE = DownE

        tp.LeftJ = LeftJ
        tp.LeftKs = LeftKs
        tp.LeftS = LeftS
        tp.LeftE = LeftE

        tp.rightJ = rightJ
        tp.rightKs = rightKs
        tp.rightS = rightS
        tp.rightE = rightE

        tp.yxJ = yxJ
        tp.yxKs = yxKs
        tp.yxS = yxS
        tp.yxE = yxE

        tp.jsJ = jsJ
        tp.jsKs = jsKs

        tp.jsS = jsS
        tp.jsE = jsE

        ' Serialization produces a single string holding all twenty-four column lists.
        Dim str As String = JsonConvert.SerializeObject(tp)
        ' This overwrites any earlier value under the same key, so only the latest grid state is
        ' kept.
        m_data.SetPropertyValue("绘制轴网", str)
    End Sub
    ''' <summary>
    ''' Fills AxesOrder with the arc-grid geometry when the OK button is pressed: direction flags, a
    ''' start angle, a start radius, and the growing lists AngleValue and RadialLength. It sets
    ''' DialogResult to OK before filling these, so the form can close with that result once the
    ''' handler returns.
    ''' </summary>
    Private Sub BtnOk_Click2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk2.Click
        ' When IsOK is False, nothing on AxesOrder is touched and only a message box is shown.
        If IsOK = True Then
            ' A non-numeric radius or start angle makes the handler return before DialogResult is
            ' set, so the dialog stays open.
            If IsNumeric(txtRadius.Text) <> True Then
                Exit Sub
            End If
            If IsNumeric(txtAngleArc.Text) <> True Then
                Exit Sub
            End If
            DialogResult = System.Windows.Forms.DialogResult.OK
            AxesOrder.IsZX = ArcRadioZx.Checked
            AxesOrder.IsLine = False
            ' The text box holds degrees, converted here to radians: 45 gives π/4 ≈ 0.785. The two
            ' branches below replace this value whenever RadioY or RadioX is checked.
            AxesOrder.StartAngle = Convert.ToDouble(txtAngleArc.Text) / 180 * Math.PI
            ' With RadioY checked, the start angle is measured back from 90 degrees by the total
            ' angular span of all rows.
            If RadioY.Checked = True Then
                Dim AngleTemp As Double = 0
                For index As Integer = 0 To grdAngle.Rows.Count - 1
                    ' Rows whose column 1 is empty, including a blank last row, are skipped, so
                    ' unlike SetSqlData this loop reads every row.
                    If grdAngle.Rows(index).Cells(1).Value IsNot Nothing AndAlso grdAngle.Rows(index).Cells(1).Value.ToString <> "" Then
                        ' Column 1 (degrees) is multiplied by column 2 (repeat count). Visual
                        ' Basic converts both strings to Double for *, so a non-numeric count
                        ' throws InvalidCastException. Rows of 30°×2 and 15°×1 give AngleTemp =
                        ' 75.
                        AngleTemp = AngleTemp + grdAngle.Rows(index).Cells(1).Value.ToString * grdAngle.Rows(index).Cells(2).Value.ToString
                    End If
                Next
                ' Continuing the example: (90 − 75) / 180 · π = 15° ≈ 0.2618 rad.
                AxesOrder.StartAngle = ((90 - AngleTemp) / 180) * Math.PI
            ElseIf RadioX.Checked = True Then
                Dim AngleTemp As Double = 0
                For index As Integer = 0 To grdAngle.Rows.Count - 1
                    If grdAngle.Rows(index).Cells(1).Value IsNot Nothing AndAlso grdAngle.Rows(index).Cells(1).Value.ToString <> "" Then
                        AngleTemp = AngleTemp + grdAngle.Rows(index).Cells(1).Value.ToString * grdAngle.Rows(index).Cells(2).Value.ToString
                    End If
                Next
                ' The RadioX case measures from 0 instead: an AngleTemp of 75 gives −75° ≈ −1.309
                ' rad.
                AxesOrder.StartAngle = ((0 - AngleTemp) / 180) * Math.PI
            End If
            ' 304.8 is the number of millimetres in a foot, so a radius typed in millimetres is
            ' stored in feet: 6000 becomes about 19.685. A text of "0" passes the numeric check
            ' and gives a radius of 0.
            AxesOrder.StartRadius = Convert.ToDouble(txtRadius.Text) / 304.8

            AxesOrder.Bangle = CheckBoxAngle.Checked
            AxesOrder.Blength = CheckBoxLength.Checked
            AxesOrder.Bstart = RadioStar.Checked

            ' index_num counts the entries this handler adds to a list. Reading position index_num
            ' − 1 therefore picks the entry just added only when the list starts empty.
            Dim index_num As Integer = 0
            ' Each row i > 0 expands row i − 1. The last row read is RowCount − 2, so the grid's
            ' last row contributes nothing beyond ending the loop.
            If grdAngle.RowCount <> 0 Then
                For i As Integer = 0 To grdAngle.RowCount - 1
                    ' The first value is always the start angle, even when the grid has no filled
                    ' rows.
                    If i = 0 Then
                        index_num = 0
                        AxesOrder.AngleValue.Add(AxesOrder.StartAngle)
                        index_num = index_num + 1
                    Else
                        ' Column 2 is the repeat count. CInt rounds it, and a count of 0 or less
                        ' adds no angles for that row.
                        Dim loopValuelong As Integer = CInt(grdAngle.Rows(i - 1).Cells(2).Value)
                        For j As Integer = 0 To loopValuelong - 1
                            Dim DValue As Double = CDbl(grdAngle.Rows(i - 1).Cells(1).Value)
                            Dim RadValue As Double = DValue / 180 * Math.PI
                            ' Each new angle is the previous one plus the row's step in radians.
                            ' With StartAngle 0 and rows [30°×2], [15°×1] plus a last row,
                            ' AngleValue becomes 0, π/6, π/3, 5π/12.
                            AxesOrder.AngleValue.Add(CDbl(AxesOrder.AngleValue(index_num - 1)) + RadValue)
                            index_num = index_num + 1
                        Next
                    End If
                Next
            End If

            ' Radii are built exactly like the angles, restarting index_num at 0 for this list.
            If grdLength.RowCount <> 0 Then
                For i As Integer = 0 To grdLength.RowCount - 1
                    If i = 0 Then
                        index_num = 0
                        ' The list starts at the converted start radius, already in feet.
                        AxesOrder.RadialLength.Add(AxesOrder.StartRadius)
                        index_num = index_num + 1
                    Else
                        ' Column 2 again gives how many times the row's length step repeats.
                        Dim loopValuelong As Integer = CInt(grdLength.Rows(i - 1).Cells(2).Value)
                        For j As Integer = 0 To loopValuelong - 1
                            Dim DValue As Double = CDbl(grdLength.Rows(i - 1).Cells(1).Value)
                            Dim RadValue As Double = DValue / 304.8
                            ' Each step is divided by 304.8 as well, so a 3000 mm step adds about
                            ' 9.8425 ft. Two repeats from 19.685 give about 29.528 and 39.370.
                            AxesOrder.RadialLength.Add(CDbl(AxesOrder.RadialLength(index_num - 1)) + RadValue)
                            index_num = index_num + 1
                        Next
                    End If
                Next
            End If
        Else
            ' This is the only outcome when IsOK is False. The dialog result and AxesOrder are
            ' left unchanged.
            MsgBox("轴号有问题")
        End If
    End Sub
    ''' <summary>
    ''' Deletes the current row from the grid on the selected sub-tab, renumbers the remaining rows,
    ''' re-runs ordering and redraws. The main tab name decides between the straight-axis grids
    ''' (TabPage1) and the arc grids (TabPage2).
    ''' </summary>
    Private Sub 删除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        Dim Maintabname As String
        Dim Subtabname As String
        ' SelectedTab must not be Nothing, since its Name is read directly.
        Maintabname = TabControl1.SelectedTab.Name
        Subtabname = ""
        If Maintabname = "TabPage1" Then
            Subtabname = TabCtr.SelectedTab.Name
            Select Case Subtabname
                Case "TabPageDown"
                    ' Nothing is deleted if no row is current or the current row is the grid's
                    ' last row. This keeps the last row in place, which the add handler relies on.
                    If grdDown.CurrentRow Is Nothing OrElse grdDown.CurrentRow.Index = grdDown.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    ' After removal, rows below shift up by one, which is why column 0 is
                    ' rewritten for every row.
                    grdDown.Rows.RemoveAt(grdDown.CurrentRow.Index)
                    ' Column 0 holds a 1-based sequence number. The grid's last row is left
                    ' unnumbered, matching the RowCount − 2 bound used everywhere in this file.
                    For indexSingle As Integer = 0 To grdDown.Rows.Count - 2
                        grdDown.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    ' Row 0 column 3 is passed with the pre and initial values that the down and
                    ' up grids share (UD). A False result ends the handler before ordering and
                    ' redrawing. Rows(0) must exist, which the last-row guard above ensures.
                    If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then Exit Sub
                Case "TabPageLeft"
                    If grdLeft.CurrentRow Is Nothing OrElse grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    grdLeft.Rows.RemoveAt(grdLeft.CurrentRow.Index)
                    For indexSingle As Integer = 0 To grdLeft.Rows.Count - 2
                        grdLeft.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    ' The left and right grids share the LR pre and initial values, in the same
                    ' way that down and up share UD.
                    If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then Exit Sub
                Case "TabPageUp"
                    If grdUp.CurrentRow Is Nothing OrElse grdUp.CurrentRow.Index = grdUp.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    grdUp.Rows.RemoveAt(grdUp.CurrentRow.Index)
                    For indexSingle As Integer = 0 To grdUp.Rows.Count - 2
                        grdUp.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then Exit Sub
                Case "TabPageRight"
                    If grdRight.CurrentRow Is Nothing OrElse grdRight.CurrentRow.Index = grdRight.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    grdRight.Rows.RemoveAt(grdRight.CurrentRow.Index)
                    For indexSingle As Integer = 0 To grdRight.Rows.Count - 2
                        grdRight.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then Exit Sub
            End Select
            ' Deleting from the down or up grid reorders both of them together. Every other
            ' sub-tab name falls to the left/right branch.
            If Subtabname = "TabPageDown" Or Subtabname = "TabPageUp" Then
                ' A Tag of 1 on the selected sub-tab picks the ordered routine, and any other Tag
                ' picks the unordered one. TabCtr_SelectedIndexChanged shows the same choice in
                ' LineAutoOrder.
                If CInt(TabCtr.SelectedTab.Tag) = 1 Then
                    If Not AxesOrder.UD_AxesOrder(grdDown, grdUp) Then
                        Exit Sub
                    End If
                Else
                    If Not AxesOrder.UnOrderUD(grdDown, grdUp) Then
                        Exit Sub
                    End If
                End If
            Else
                ' Same Tag rule for the left/right pair.
                If CInt(TabCtr.SelectedTab.Tag) = 1 Then
                    If Not AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                        Exit Sub
                    End If
                Else
                    If Not AxesOrder.UnOrderLR(grdLeft, grdRight) Then
                        Exit Sub
                    End If
                End If
            End If

            ' The straight-axis preview is redrawn only when every step above succeeded.
            GeneralPic()
        ElseIf Maintabname = "TabPage2" Then
            Subtabname = TabCtrArc.SelectedTab.Name
            Select Case Subtabname
                Case "TabPageAngle"
                    ' The arc grids use the same guard against deleting the last row or deleting
                    ' with no current row.
                    If grdAngle.CurrentRow Is Nothing OrElse grdAngle.CurrentRow.Index = grdAngle.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    grdAngle.Rows.RemoveAt(grdAngle.CurrentRow.Index)
                    For indexSingle As Integer = 0 To grdAngle.Rows.Count - 2
                        grdAngle.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    ' The angle grid keeps its own pre and initial values, which no other grid
                    ' shares.
                    If Not GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then Exit Sub
                    ' The result of AngleAxesOrder is not checked here, so the preview is redrawn
                    ' whether or not it succeeds.
                    AxesOrder.AngleAxesOrder(grdAngle)
                Case "TabPageLength"
                    If grdLength.CurrentRow Is Nothing OrElse grdLength.CurrentRow.Index = grdLength.Rows.Count - 1 Then
                        Exit Sub
                    End If
                    grdLength.Rows.RemoveAt(grdLength.CurrentRow.Index)
                    For indexSingle As Integer = 0 To grdLength.Rows.Count - 2
                        grdLength.Rows(indexSingle).Cells(0).Value = indexSingle + 1
                    Next
                    If Not GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then Exit Sub
                    AxesOrder.LengthAxesOrder(grdLength)
            End Select
            ' This redraw also runs when the selected arc sub-tab matches neither case.
            GeneralPicAcr()
        End If
    End Sub

    ''' <summary>
    ''' Adds a row with default values to the grid on the selected sub-tab, chains it to the row
    ''' above, reorders and redraws.
    ''' </summary>
    Private Sub 添加ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 添加ToolStripMenuItem.Click
        Dim Maintabname As String
        Dim Subtabname As String
        Maintabname = TabControl1.SelectedTab.Name
        Subtabname = ""
        If Maintabname = "TabPage1" Then
            Subtabname = TabCtr.SelectedTab.Name
            Select Case Subtabname
                Case "TabPageDown"
                    ' The new row lands just above the grid's last row, which is why the code
                    ' below addresses RowCount − 2.
                    grdDown.Rows.Add()
                    ' The straight-axis default is a spacing of 3000 with a repeat count of 1.
                    grdDown.Rows(grdDown.RowCount - 2).Cells(1).Value = 3000
                    grdDown.Rows(grdDown.RowCount - 2).Cells(2).Value = 1
                    ' A RowCount of 2 means this is the first data row, so its column 3 starts at
                    ' 1. Later rows copy column 4 of the row above, so each row starts where the
                    ' previous one ends: a previous column 4 of 5 gives a new column 3 of 5.
                    If grdDown.RowCount = 2 Then
                        grdDown.Rows(grdDown.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdDown.Rows(grdDown.RowCount - 2).Cells(3).Value = grdDown.Rows(grdDown.RowCount - 3).Cells(4).Value
                    End If
                Case "TabPageLeft"
                    grdLeft.Rows.Add()
                    grdLeft.Rows(grdLeft.RowCount - 2).Cells(1).Value = 3000
                    grdLeft.Rows(grdLeft.RowCount - 2).Cells(2).Value = 1
                    If grdLeft.RowCount = 2 Then
                        grdLeft.Rows(grdLeft.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdLeft.Rows(grdLeft.RowCount - 2).Cells(3).Value = grdLeft.Rows(grdLeft.RowCount - 3).Cells(4).Value
                    End If
                Case "TabPageUp"
                    grdUp.Rows.Add()
                    grdUp.Rows(grdUp.RowCount - 2).Cells(1).Value = 3000
                    grdUp.Rows(grdUp.RowCount - 2).Cells(2).Value = 1
                    If grdUp.RowCount = 2 Then
                        grdUp.Rows(grdUp.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdUp.Rows(grdUp.RowCount - 2).Cells(3).Value = grdUp.Rows(grdUp.RowCount - 3).Cells(4).Value
                    End If
                Case "TabPageRight"
                    grdRight.Rows.Add()
                    grdRight.Rows(grdRight.RowCount - 2).Cells(1).Value = 3000
                    grdRight.Rows(grdRight.RowCount - 2).Cells(2).Value = 1
                    If grdRight.RowCount = 2 Then
                        grdRight.Rows(grdRight.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdRight.Rows(grdRight.RowCount - 2).Cells(3).Value = grdRight.Rows(grdRight.RowCount - 3).Cells(4).Value
                    End If
            End Select
            ' The reordering step uses the same sub-tab pairing and Tag choice as the delete
            ' handler, but GetPreValue is not called on this path.
            If Subtabname = "TabPageDown" Or Subtabname = "TabPageUp" Then
                If CInt(TabCtr.SelectedTab.Tag) = 1 Then
                    If Not AxesOrder.UD_AxesOrder(grdDown, grdUp) Then Exit Sub
                Else
                    If Not AxesOrder.UnOrderUD(grdDown, grdUp) Then Exit Sub
                End If
            Else
                If CInt(TabCtr.SelectedTab.Tag) = 1 Then
                    If Not AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then Exit Sub
                Else
                    If Not AxesOrder.UnOrderLR(grdLeft, grdRight) Then Exit Sub
                End If
            End If
            ' The redraw is skipped if the ordering routine returned False.
            GeneralPic()
        ElseIf Maintabname = "TabPage2" Then
            Subtabname = TabCtrArc.SelectedTab.Name
            Select Case Subtabname
                Case "TabPageAngle"
                    grdAngle.Rows.Add()
                    ' Angle rows default to a 30 degree step repeated once.
                    grdAngle.Rows(grdAngle.RowCount - 2).Cells(1).Value = 30
                    grdAngle.Rows(grdAngle.RowCount - 2).Cells(2).Value = 1
                    If grdAngle.RowCount = 2 Then
                        grdAngle.Rows(grdAngle.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdAngle.Rows(grdAngle.RowCount - 2).Cells(3).Value = grdAngle.Rows(grdAngle.RowCount - 3).Cells(4).Value
                    End If

                    ' Ordering runs after the new row's column 3 is set, so it sees the chained
                    ' start value.
                    AxesOrder.AngleAxesOrder(grdAngle)
                Case "TabPageLength"
                    grdLength.Rows.Add()
                    ' Length rows use the same 3000 default as the straight grids.
                    grdLength.Rows(grdLength.RowCount - 2).Cells(1).Value = 3000
                    grdLength.Rows(grdLength.RowCount - 2).Cells(2).Value = 1
                    If grdLength.RowCount = 2 Then
                        grdLength.Rows(grdLength.RowCount - 2).Cells(3).Value = 1
                    Else
                        grdLength.Rows(grdLength.RowCount - 2).Cells(3).Value = grdLength.Rows(grdLength.RowCount - 3).Cells(4).Value
                    End If

                    AxesOrder.LengthAxesOrder(grdLength)
            End Select
            ' The arc preview is redrawn after either arc sub-tab change.
            GeneralPicAcr()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a row with default values above the current row, then reorders and redraws. Unlike
    ''' the add handler, column 3 of the new row is left empty.
    ''' </summary>
    Private Sub 插入ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 插入ToolStripMenuItem.Click
        Dim Maintabname As String
        Dim Subtabname As String
        Dim RowIndex As Integer
        Maintabname = TabControl1.SelectedTab.Name
        Subtabname = ""
        If Maintabname = "TabPage1" Then
            Subtabname = TabCtr.SelectedTab.Name
            RowIndex = 0
            Select Case Subtabname
                Case "TabPageDown"
                    ' With no current row there is no position to insert at, so nothing changes.
                    If grdDown.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdDown.CurrentRow.Index
                    ' The new row takes RowIndex, and the previously current row moves down one
                    ' place.
                    grdDown.Rows.Insert(RowIndex)
                    grdDown.Rows(RowIndex).Cells(1).Value = 3000
                    grdDown.Rows(RowIndex).Cells(2).Value = 1
                Case "TabPageLeft"
                    If grdLeft.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdLeft.CurrentRow.Index
                    grdLeft.Rows.Insert(RowIndex)
                    grdLeft.Rows(RowIndex).Cells(1).Value = 3000
                    grdLeft.Rows(RowIndex).Cells(2).Value = 1
                Case "TabPageUp"
                    If grdUp.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdUp.CurrentRow.Index
                    grdUp.Rows.Insert(RowIndex)
                    grdUp.Rows(RowIndex).Cells(1).Value = 3000
                    grdUp.Rows(RowIndex).Cells(2).Value = 1
                Case "TabPageRight"
                    If grdRight.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdRight.CurrentRow.Index
                    grdRight.Rows.Insert(RowIndex)
                    grdRight.Rows(RowIndex).Cells(1).Value = 3000
                    grdRight.Rows(RowIndex).Cells(2).Value = 1
            End Select
            ' Both ordered routines run for every straight sub-tab, whatever its Tag. If the
            ' down/up routine returns False, the left/right routine and the redraw are skipped.
            If Not AxesOrder.UD_AxesOrder(grdDown, grdUp) Then Exit Sub
            If Not AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then Exit Sub
            GeneralPic()
        ElseIf Maintabname = "TabPage2" Then
            Subtabname = TabCtrArc.SelectedTab.Name
            RowIndex = 0
            Select Case Subtabname
                Case "TabPageAngle"
                    If grdAngle.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdAngle.CurrentRow.Index
                    grdAngle.Rows.Insert(RowIndex)
                    grdAngle.Rows(RowIndex).Cells(1).Value = 30
                    grdAngle.Rows(RowIndex).Cells(2).Value = 1
                    ' Angle inserts default to 30 degrees, then the angle grid is reordered.
                    AxesOrder.AngleAxesOrder(grdAngle)
                Case "TabPageLength"
                    If grdLength.CurrentRow Is Nothing Then Exit Sub
                    RowIndex = grdLength.CurrentRow.Index
                    grdLength.Rows.Insert(RowIndex)
                    grdLength.Rows(RowIndex).Cells(1).Value = 3000
                    grdLength.Rows(RowIndex).Cells(2).Value = 1
                    ' Length inserts are reordered, and the redraw below runs whatever this call
                    ' returns.
                    AxesOrder.LengthAxesOrder(grdLength)
            End Select
            GeneralPicAcr()
        End If
    End Sub
    ''' <summary>
    ''' Text-change handlers redraw the preview live, but only once bmp exists, so text set before
    ''' the preview bitmap is created causes no drawing.
    ''' </summary>
    Private Sub txtAngleArc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAngleArc.TextChanged
        If bmp Is Nothing Then Exit Sub
        GeneralPicAcr()
    End Sub
    ''' <summary>
    ''' A start-angle edit for the straight axes triggers the straight preview.
    ''' </summary>
    Private Sub txtAngle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAngle.TextChanged
        If bmp Is Nothing Then Exit Sub
        GeneralPic()
    End Sub
    ''' <summary>
    ''' This edit also redraws the straight preview.
    ''' </summary>
    Private Sub txtEddy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEddy.TextChanged
        If bmp Is Nothing Then Exit Sub
        GeneralPic()
    End Sub
    ''' <summary>
    ''' The radius redraw needs a numeric, non-zero value.
    ''' </summary>
    Private Sub txtRadius_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRadius.TextChanged
        If bmp Is Nothing Then Exit Sub
        If IsNumeric(txtRadius.Text) <> True Then
            Exit Sub
        End If
        ' CInt rounds first, so "0.4" (and "0.5", by rounding to even) counts as zero and skips
        ' the redraw.
        If CInt(txtRadius.Text) = 0 Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub
    ''' <summary>
    ''' Each click moves to the next of four insertion positions and redraws. The counter wraps, so
    ''' a value of 3 becomes 0 on the next click.
    ''' </summary>
    Private Sub BtnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInsert.Click
        InsertPoint += 1
        InsertPoint = InsertPoint Mod 4
        Select Case InsertPoint
            Case 0
                ' In every case InsertIndex equals InsertPoint + 1. The X/Y pairs are (0,1),
                ' (0,0), (−1,1) and (−1,0).
                AxesOrder.InsertIndex = 1
                InsertX = 0
                InsertY = 1
            Case 1
                AxesOrder.InsertIndex = 2
                InsertX = 0
                InsertY = 0
            Case 2
                AxesOrder.InsertIndex = 3
                InsertX = -1
                InsertY = 1
            Case 3
                AxesOrder.InsertIndex = 4
                InsertX = -1
                InsertY = 0
        End Select
        GeneralPic()
    End Sub
    ''' <summary>
    ''' Cycles through three arc insertion positions. InsertIndex is the same AxesOrder field the
    ''' straight-axis button sets, so whichever button was clicked last decides its value.
    ''' </summary>
    Private Sub BtnInsertArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInsertArc.Click
        InsertPointArc += 1
        InsertPointArc = InsertPointArc Mod 3
        Select Case InsertPointArc
            Case 0
                AxesOrder.InsertIndex = 1
                ' InsertarcX equals InsertPointArc (0, 1 or 2), and InsertarcY stays 0.
                InsertarcX = 0
                InsertarcY = 0
            Case 1
                AxesOrder.InsertIndex = 2
                InsertarcX = 1
                InsertarcY = 0
            Case 2
                AxesOrder.InsertIndex = 3
                InsertarcX = 2
                InsertarcY = 0
        End Select
        GeneralPicAcr()
    End Sub

    ''' <summary>
    ''' Keeps the LineAutoOrder check box in line with the selected sub-tab's Tag. A Tag of 1 is the
    ''' same value that makes the add and delete handlers use the ordered routines.
    ''' </summary>
    Private Sub TabCtr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabCtr.SelectedIndexChanged
        ' CInt needs the Tag to be convertible to a number; each sub-tab's Tag holds 1 or another
        ' number.
        If CInt(TabCtr.SelectedTab.Tag) = 1 Then
            LineAutoOrder.Checked = True
        Else
            LineAutoOrder.Checked = False
        End If
    End Sub
End Class
