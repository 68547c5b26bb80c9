' Lets the user edit four axis grids (Down, Left, Up, Right), one per tab of TabCtr, through
' delete, append, insert and copy commands, and redraws the preview when text inputs or
' insert-point buttons change. Each grid keeps a sequence number in column 0 and numeric values in
' columns 1 to 4, and its last row is never deleted or copied, so it stays empty. After a row
' edit, the Down/Up pair is passed to the AxesOrder UD routines and the Left/Right pair to the LR
' routines, and GeneralPic redraws only if those calls return True. The selected tab's Tag picks
' the ordered routines (Tag = 1) or the UnOrder routines, and the same Tag drives LineAutoOrder.
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid for the TabPageDown tab; WithEvents allows Handles clauses to bind to its events.
    ''' </summary>
    Public WithEvents grdDown As DataGridView

    Private Sub 删除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click

        ' The tab's Name, not its index, picks which grid is edited, so renaming a tab page
        ' silently turns every command below into a no-op for that tab.
        Dim TabCurrent As String = TabCtr.SelectedTab.Name
        Dim i, j, k, m As Integer

        Select Case TabCurrent

            Case "TabPageDown"

                ' Refuses when no row is current or the current row is the last one, which keeps
                ' that empty trailing row in place and makes the loop below stop one row short of
                ' it.
                If grdDown.CurrentRow Is Nothing OrElse grdDown.CurrentRow.Index = grdDown.Rows.Count - 1 Then Exit Sub
                grdDown.Rows.RemoveAt(grdDown.CurrentRow.Index)
                ' Rewrites column 0 as a 1-based sequence after the removal, e.g. deleting the
                ' second of rows 1, 2, 3 leaves the survivors numbered 1, 2.
                For i = 0 To grdDown.Rows.Count - 2
                    grdDown.Rows(i).Cells(0).Value = i + 1
                Next

                ' Column 3 of the first remaining row is handed to GetPreValue with the UD values,
                ' which Down shares with Up; a False result ends the handler before any reordering
                ' or redraw.
                If Not GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    Exit Sub
                End If

            Case "TabPageLeft"

                If grdLeft.CurrentRow Is Nothing OrElse grdLeft.CurrentRow.Index = grdLeft.Rows.Count - 1 Then Exit Sub
                grdLeft.Rows.RemoveAt(grdLeft.CurrentRow.Index)
                For j = 0 To grdLeft.Rows.Count - 2
                    grdLeft.Rows(j).Cells(0).Value = j + 1
                Next

                ' Left and Right share the LR values in the same way Down and Up share the UD
                ' values.
                If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    Exit Sub
                End If

            Case "TabPageUp"

                If grdUp.CurrentRow Is Nothing OrElse grdUp.CurrentRow.Index = grdUp.Rows.Count - 1 Then Exit Sub
                grdUp.Rows.RemoveAt(grdUp.CurrentRow.Index)
                For k = 0 To grdUp.Rows.Count - 2
                    grdUp.Rows(k).Cells(0).Value = k + 1
                Next

                If Not GetPreValue(grdUp.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue) Then
                    Exit Sub
                End If

            Case "TabPageRight"

                If grdRight.CurrentRow Is Nothing OrElse grdRight.CurrentRow.Index = grdRight.Rows.Count - 1 Then Exit Sub
                grdRight.Rows.RemoveAt(grdRight.CurrentRow.Index)
                For m = 0 To grdRight.Rows.Count - 2
                    grdRight.Rows(m).Cells(0).Value = m + 1
                Next

                If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    Exit Sub
                End If

        End Select


        ' Only the pair containing the edited grid is reprocessed, and Tag = 1 on the selected tab
        ' picks the ordered routine over the UnOrder one.
        If TabCurrent = "TabPageDown" Or TabCurrent = "TabPageUp" Then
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

        ' Reached only when every check above returned True.
        GeneralPic()

    End Sub

    Private Sub 添加ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 添加ToolStripMenuItem.Click

        Dim TabCurrent As String = TabCtr.SelectedTab.Name

        Select Case TabCurrent

            Case "TabPageDown"

                ' Rows.Add places the new row before the trailing empty row, so the new row sits
                ' at RowCount - 2 and the row before it at RowCount - 3.
                grdDown.Rows.Add()
                ' Every new row starts with 3000 in column 1 and 1 in column 2.
                grdDown.Rows(grdDown.RowCount - 2).Cells(1).Value = 3000
                grdDown.Rows(grdDown.RowCount - 2).Cells(2).Value = 1

                ' RowCount = 2 means the grid holds only the new row plus the trailing row, so
                ' column 3 starts at 1; otherwise it copies column 4 of the row above, e.g. a
                ' previous row ending with 5 in column 4 gives the new row 5 in column 3.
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

        ' Same pair-and-Tag dispatch as in the delete handler, applied after the append.
        If TabCurrent = "TabPageDown" Or TabCurrent = "TabPageUp" Then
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

        GeneralPic()

    End Sub

    Private Sub 插入ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 插入ToolStripMenuItem.Click

        ' Index of the current row, where the new row is inserted so the current row moves down by
        ' one.
        Dim RowNumber As Integer
        Dim TabCurrent As String = TabCtr.SelectedTab.Name

        RowNumber = 0
        Select Case TabCurrent

            Case "TabPageDown"

                ' Insertion needs a current row; it may be the trailing empty row, which inserts
                ' just before it.
                If grdDown.CurrentRow Is Nothing Then Exit Sub
                RowNumber = grdDown.CurrentRow.Index
                grdDown.Rows.Insert(RowNumber)
                ' Inserted rows get the same 3000 and 1 defaults as appended rows in columns 1 and
                ' 2, but column 3 is left empty.
                grdDown.Rows(RowNumber).Cells(1).Value = 3000
                grdDown.Rows(RowNumber).Cells(2).Value = 1

            Case "TabPageLeft"

                If grdLeft.CurrentRow Is Nothing Then Exit Sub
                RowNumber = grdLeft.CurrentRow.Index
                grdLeft.Rows.Insert(RowNumber)
                grdLeft.Rows(RowNumber).Cells(1).Value = 3000
                grdLeft.Rows(RowNumber).Cells(2).Value = 1

            Case "TabPageUp"

                If grdUp.CurrentRow Is Nothing Then Exit Sub
                RowNumber = grdUp.CurrentRow.Index
                grdUp.Rows.Insert(RowNumber)
                grdUp.Rows(RowNumber).Cells(1).Value = 3000
                grdUp.Rows(RowNumber).Cells(2).Value = 1

            Case "TabPageRight"

                If grdRight.CurrentRow Is Nothing Then Exit Sub
                RowNumber = grdRight.CurrentRow.Index
                grdRight.Rows.Insert(RowNumber)
                grdRight.Rows(RowNumber).Cells(1).Value = 3000
                grdRight.Rows(RowNumber).Cells(2).Value = 1

        End Select

        ' Both pairs are reprocessed with the ordered routines regardless of the tab or its Tag,
        ' and a False from either skips the redraw.
        If Not AxesOrder.UD_AxesOrder(grdDown, grdUp) Then Exit Sub
        If Not AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then Exit Sub
        GeneralPic()

    End Sub

    Private Sub txtAngleArc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAngleArc.TextChanged

        ' No redraw happens until bmp has been created.
        If bmp Is Nothing Then Exit Sub
        ' The arc angle feeds the arc drawing routine rather than GeneralPic.
        GeneralPicAcr()

    End Sub

    Private Sub txtAngle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAngle.TextChanged

        ' Angle and eddy inputs redraw through GeneralPic once bmp exists.
        If bmp Is Nothing Then Exit Sub
        GeneralPic()

    End Sub

    Private Sub txtEddy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEddy.TextChanged

        If bmp Is Nothing Then Exit Sub
        GeneralPic()

    End Sub

    Private Sub txtRadius_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRadius.TextChanged

        If bmp Is Nothing Then Exit Sub
        ' Text that is empty or non-numeric, such as a half-typed value, is ignored so CInt below
        ' cannot fail.
        If Not IsNumeric(txtRadius.Text) Then Exit Sub
        ' A radius of zero is rejected, and CInt rounds first, so "0.4" becomes 0 and is rejected
        ' too.
        If CInt(txtRadius.Text) = 0 Then Exit Sub
        GeneralPicAcr()

    End Sub

    Private Sub BtnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInsert.Click

        ' Steps InsertPoint through 0, 1, 2, 3 and back to 0, e.g. 3 + 1 = 4, 4 Mod 4 = 0, which
        ' selects InsertX = 0, InsertY = 1.
        InsertPoint += 1
        InsertPoint = InsertPoint Mod 4

        Select Case InsertPoint

            ' The four positions are every combination of InsertX in {0, -1} and InsertY in {1,
            ' 0}.
            Case 0 : InsertX = 0 : InsertY = 1
            Case 1 : InsertX = 0 : InsertY = 0
            Case 2 : InsertX = -1 : InsertY = 1
            Case 3 : InsertX = -1 : InsertY = 0

        End Select

        GeneralPic()

    End Sub

    Private Sub BtnInsertArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInsertArc.Click

        ' Same cycling as BtnInsert but over three positions, 0 to 2.
        InsertPointArc += 1
        InsertPointArc = InsertPointArc Mod 3

        Select Case InsertPointArc

            ' Only InsertarcX changes between the three positions; InsertarcY stays 0.
            Case 0 : InsertarcX = 0 : InsertarcY = 0
            Case 1 : InsertarcX = 1 : InsertarcY = 0
            Case 2 : InsertarcX = 2 : InsertarcY = 0

        End Select

        GeneralPicAcr()

    End Sub

    Private Sub TabCtr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabCtr.SelectedIndexChanged

        ' Syncs LineAutoOrder with the newly selected tab's Tag, the same value the edit commands
        ' use to choose ordered or UnOrder processing.
        If CInt(TabCtr.SelectedTab.Tag) = 1 Then
            LineAutoOrder.Checked = True
        Else
            LineAutoOrder.Checked = False
        End If

    End Sub

    Private Sub BtnSameParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSameParam.Click

        Dim i As Integer

        ' Uses the tab index rather than its Name: 0 fills Down from Up, 1 Left from Right, 2 Up
        ' from Down, 3 Right from Left.
        Select Case TabCtr.SelectedIndex

            Case 0

                ' The target grid is cleared first, so the copy replaces its contents rather than
                ' appending to them.
                grdDown.Rows.Clear()

                ' Stops at Count - 2 so the source's trailing empty row is not copied.
                For i = 0 To grdUp.Rows.Count - 2
                    grdDown.Rows.Add()
                    grdDown.Rows(i).Cells(0).Value = grdUp.Rows(i).Cells(0).Value
                    grdDown.Rows(i).Cells(1).Value = grdUp.Rows(i).Cells(1).Value
                    grdDown.Rows(i).Cells(2).Value = grdUp.Rows(i).Cells(2).Value
                    grdDown.Rows(i).Cells(3).Value = grdUp.Rows(i).Cells(3).Value
                    grdDown.Rows(i).Cells(4).Value = grdUp.Rows(i).Cells(4).Value
                Next

            Case 1

                grdLeft.Rows.Clear()

                For i = 0 To grdRight.Rows.Count - 2
                    grdLeft.Rows.Add()
                    grdLeft.Rows(i).Cells(0).Value = grdRight.Rows(i).Cells(0).Value
                    grdLeft.Rows(i).Cells(1).Value = grdRight.Rows(i).Cells(1).Value
                    grdLeft.Rows(i).Cells(2).Value = grdRight.Rows(i).Cells(2).Value
                    grdLeft.Rows(i).Cells(3).Value = grdRight.Rows(i).Cells(3).Value
                    grdLeft.Rows(i).Cells(4).Value = grdRight.Rows(i).Cells(4).Value
                Next

            Case 2

                grdUp.Rows.Clear()
                For i = 0 To grdDown.Rows.Count - 2
                    grdUp.Rows.Add()
                    grdUp.Rows(i).Cells(0).Value = grdDown.Rows(i).Cells(0).Value
                    grdUp.Rows(i).Cells(1).Value = grdDown.Rows(i).Cells(1).Value
                    grdUp.Rows(i).Cells(2).Value = grdDown.Rows(i).Cells(2).Value
                    grdUp.Rows(i).Cells(3).Value = grdDown.Rows(i).Cells(3).Value
                    grdUp.Rows(i).Cells(4).Value = grdDown.Rows(i).Cells(4).Value
                Next

            Case 3

                grdRight.Rows.Clear()
                For i = 0 To grdLeft.Rows.Count - 2
                    grdRight.Rows.Add()
                    grdRight.Rows(i).Cells(0).Value = grdLeft.Rows(i).Cells(0).Value
                    grdRight.Rows(i).Cells(1).Value = grdLeft.Rows(i).Cells(1).Value
                    grdRight.Rows(i).Cells(2).Value = grdLeft.Rows(i).Cells(2).Value
                    grdRight.Rows(i).Cells(3).Value = grdLeft.Rows(i).Cells(3).Value
                    grdRight.Rows(i).Cells(4).Value = grdLeft.Rows(i).Cells(4).Value
                Next

            ' An index outside 0 to 3, such as -1 with no tab selected, leaves every grid
            ' unchanged and skips the redraw.
            Case Else

                Exit Sub

        End Select

        ' Both pairs are reprocessed after a copy, and their results are not checked, so
        ' GeneralPic always runs here.
        AxesOrder.UD_AxesOrder(grdDown, grdUp)
        AxesOrder.LR_AxesOrder(grdLeft, grdRight)
        GeneralPic()

    End Sub

End Class
