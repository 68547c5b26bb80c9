' Implements an accordion-style side panel in which numbered buttons head list views, and only one
' list is shown at a time. SetViseble chooses which buttons appear for one of four named layouts.
' Each button click, and SetGjBtn, goes through BtnClick, which shows that button's list, stacks
' the visible buttons numbered up to it at the top and the higher-numbered visible ones at the
' bottom. BtnLocation then sizes the list to fill the gap and re-enables the control. Item clicks
' are forwarded through SelectClick with the item's Tag, and button selections through ButtonClick
' with the button's Tag.
Imports ComponentLib

Public Class GjControl
    ''' <summary>
    ''' Raised by the list view click handlers with the Tag of the first selected item, which is
    ''' implicitly converted to CptType.
    ''' </summary>
    Public Event SelectClick(Cptid As CptNameEnumClass.CptType)
    ''' <summary>
    ''' Raised by BtnClick with the clicked button's Tag, not its text, so handlers depend on how
    ''' Tags were set up.
    ''' </summary>
    Public Event ButtonClick(btnText As String)
    Public ReckonObj As ReckonFormClass
    Public CtlProper As UserCtlProper
    ''' <summary>
    ''' Disables the control first; only BtnLocation sets Enabled back to True, after the new layout
    ''' is in place. Each case hides every pair it does not use, then lays out just the visible
    ''' buttons.
    ''' </summary>
    Sub SetViseble(str As String)
        Dim topbtn_array() As Button
        Dim bottombutn_array() As Button
        Me.Enabled = False
        Select Case str
            Case "轴网"
                Button1.Visible = True
                ListView1.Visible = True
                Button2.Visible = False
                ListView2.Visible = False
                Button3.Visible = False
                ListView3.Visible = False
                Button4.Visible = False
                ListView4.Visible = False
                Button5.Visible = False
                ListView5.Visible = False
                Button6.Visible = False
                ListView6.Visible = False
                Button9.Visible = False
                ListView9.Visible = False
                Button10.Visible = False
                ListView10.Visible = False
                Button11.Visible = False
                ListView11.Visible = False
                Button7.Visible = False
                ListView7.Visible = False
                Button8.Visible = False
                ListView8.Visible = False
                ReDim topbtn_array(0)
                topbtn_array(0) = Button1
                BtnLocation(topbtn_array, Nothing, ListView1)

            Case "柱网平面图"
                Button1.Visible = False
                ListView1.Visible = False
                Button2.Visible = True
                ListView2.Visible = True
                Button3.Visible = False
                ListView3.Visible = False
                Button4.Visible = False
                ListView4.Visible = False
                Button5.Visible = False
                ListView5.Visible = False
                Button6.Visible = False
                ListView6.Visible = False
                Button9.Visible = False
                ListView9.Visible = False
                Button10.Visible = False
                ListView10.Visible = False
                Button11.Visible = False
                ListView11.Visible = False
                Button7.Visible = False
                ListView7.Visible = False
                Button8.Visible = False
                ListView8.Visible = False
                ReDim topbtn_array(0)
                topbtn_array(0) = Button2
                BtnLocation(topbtn_array, Nothing, ListView2)


            ' Here one button sits at the top over its list, and Button5 is shown without its
            ' list, docked at the bottom.
            Case "结构平面图"
                Button1.Visible = False
                ListView1.Visible = False
                Button2.Visible = False
                ListView2.Visible = False
                Button3.Visible = False
                ListView3.Visible = False
                Button4.Visible = True
                ListView4.Visible = True
                Button5.Visible = True
                ListView5.Visible = False
                Button6.Visible = False
                ListView6.Visible = False
                Button9.Visible = False
                ListView9.Visible = False
                Button10.Visible = False
                ListView10.Visible = False
                Button11.Visible = False
                ListView11.Visible = False
                Button7.Visible = False
                ListView7.Visible = False
                Button8.Visible = False
                ListView8.Visible = False
                ReDim topbtn_array(0)
                topbtn_array(0) = Button4
                ReDim bottombutn_array(0)
                bottombutn_array(0) = Button5
                BtnLocation(topbtn_array, bottombutn_array, ListView4)
            ' Button3's list is open at the top, and six more buttons are visible, each with its
            ' list hidden, waiting to be chosen.
            Case "建筑平面图"
                Button1.Visible = False
                ListView1.Visible = False
                Button2.Visible = False
                ListView2.Visible = False
                Button3.Visible = True
                ListView3.Visible = True
                Button4.Visible = False
                ListView4.Visible = False
                Button5.Visible = False
                ListView5.Visible = False
                Button6.Visible = True
                ListView6.Visible = False
                Button7.Visible = True
                ListView7.Visible = False
                Button9.Visible = True
                ListView9.Visible = False
                Button10.Visible = True
                ListView10.Visible = False
                Button11.Visible = True
                ListView11.Visible = False
                Button8.Visible = True
                ListView8.Visible = False
                ReDim topbtn_array(0)
                topbtn_array(0) = Button3
                ' Index 0 is placed lowest by BtnLocation, so Button11 ends up at the very bottom
                ' and Button6 highest. This is the same order BtnClick builds by counting from 11
                ' down, so the buttons do not jump when one is clicked later.
                ReDim bottombutn_array(5)
                bottombutn_array(5) = Button6
                bottombutn_array(4) = Button7
                bottombutn_array(3) = Button8
                bottombutn_array(2) = Button9
                bottombutn_array(1) = Button10
                bottombutn_array(0) = Button11
                BtnLocation(topbtn_array, bottombutn_array, ListView3)
        End Select

    End Sub
    ''' <summary>
    ''' Initial layout that runs before any SetViseble call. Counting back from the last child
    ''' control in steps of two, every second control is made full width and one button high and
    ''' stacked from the top. For example, with 22 controls and 30-pixel buttons, index 21 goes to
    ''' y=0, index 19 to y=30, and index 1 to y=300. Count-1-i is always even, so the division by 2
    ''' never rounds.
    ''' </summary>
    Private Sub GjControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim width As Integer = Me.Size.Width
        Dim height As Integer = Me.Size.Height
        Dim btnheight As Integer = Button1.Size.Height
        Dim i As Integer
        For i = Me.Controls.Count - 1 To 1 Step -2
            Me.Controls(i).Size = New Size(width, btnheight)
            Me.Controls(i).Location = New Point(0, CInt((Me.Controls.Count - 1 - i) / 2) * btnheight)
        Next
    End Sub
    ''' <summary>
    ''' Takes the digits after the first "n" in the button's name as its number. For "Button10", the
    ''' "n" is at index 5, so the substring is "10", which converts implicitly to the integer 10.
    ''' Names that do not fit this pattern make the conversion fail.
    ''' </summary>
    Private Sub BtnClick(btn_name As String)
        Dim tol_label As Integer
        tol_label = btn_name.Substring(btn_name.IndexOf("n") + 1)
        Dim i As Integer
        ' Exactly one list view, the one sharing the button's number, ends up visible. This
        ' assumes controls named ListView1 to ListView11 all exist.
        For i = 1 To 11
            If i <> tol_label Then
                Me.Controls("ListView" & i).Visible = False
            Else
                Me.Controls("ListView" & i).Visible = True
            End If
        Next

        Dim topbtn_array() As Button = Nothing
        Dim bottombutn_array() As Button = Nothing
        ' Collects the visible buttons numbered 1 through the clicked one, in ascending order, so
        ' they stack downward from the top with the clicked button last, directly above its list.
        ' The array grows by one with ReDim Preserve for each hit.
        For i = 1 To tol_label
            If Me.Controls("Button" & i).Visible Then
                If topbtn_array Is Nothing OrElse topbtn_array.Length = 0 Then
                    ReDim topbtn_array(0)
                Else
                    ReDim Preserve topbtn_array(topbtn_array.Length)
                End If
                topbtn_array(topbtn_array.Length - 1) = Me.Controls("Button" & i)
            End If
        Next
        ' Collects the visible buttons above the clicked number, counting down from 11. Index 0 is
        ' the highest-numbered button, and BtnLocation places it at the bottom edge. If nothing is
        ' visible above the clicked button, the array stays Nothing and no buttons are docked at
        ' the bottom.
        For i = 11 To tol_label + 1 Step -1
            If Me.Controls("button" & i).Visible Then
                If bottombutn_array Is Nothing OrElse bottombutn_array.Length = 0 Then
                    ReDim bottombutn_array(0)
                Else
                    ReDim Preserve bottombutn_array(bottombutn_array.Length)
                End If
                bottombutn_array(bottombutn_array.Length - 1) = Me.Controls("button" & i)
            End If
        Next
        ' Raised before the layout is applied, so a handler still sees the previous arrangement.
        RaiseEvent ButtonClick(Me.Controls(btn_name).Tag)

        BtnLocation(topbtn_array, bottombutn_array, Me.Controls("ListView" & tol_label))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        BtnClick(Button1.Name)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        BtnClick(Button2.Name)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        BtnClick(Button3.Name)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        BtnClick(Button4.Name)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        BtnClick(Button5.Name)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        BtnClick(Button6.Name)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        BtnClick(Button7.Name)
    End Sub
    ''' <summary>
    ''' Despite the method name, this handler is wired to Button9, and the handlers below are wired
    ''' to Button10 and Button8. Each one passes the name of the button it handles.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button9.Click
        BtnClick(Button9.Name)

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button10.Click
        BtnClick(Button10.Name)
    End Sub

    Private Sub Button10_Click_1(sender As Object, e As EventArgs) Handles Button8.Click
        BtnClick(Button8.Name)
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        BtnClick(Button11.Name)
    End Sub

    ''' <summary>
    ''' Stacks top_btn from y=0 and bottom_btn upward from the bottom edge, then fits the list view
    ''' between them. For example, with a height of 400, 30-pixel buttons, 1 top and 6 bottom
    ''' buttons, the list is 400-30*7=190 high at y=30, and the bottom buttons sit at y=370, 340 and
    ''' so on up to 220. The control stays disabled if there are no top buttons.
    ''' </summary>
    Private Sub BtnLocation(top_btn() As Button, bottom_btn As Button(), listview As ListView)
        If top_btn Is Nothing OrElse top_btn.Length = 0 Then Exit Sub
        Dim width As Integer = Me.Size.Width
        Dim height As Integer = Me.Size.Height
        Dim btnheight As Integer = Button1.Size.Height
        For i = 0 To top_btn.Length - 1
            top_btn(i).Size = New Size(width, btnheight)
            top_btn(i).Location = New Point(0, i * btnheight)
        Next
        Dim btn_length As Integer
        If bottom_btn Is Nothing Then
            btn_length = 0
        Else
            btn_length = bottom_btn.Length
        End If
        ' If the buttons together are taller than the control, this height comes out negative.
        listview.Size = New Size(width, height - btnheight * (btn_length + top_btn.Length))
        listview.Location = New Point(0, top_btn.Length * btnheight)
        ' Re-enables the control before the bottom buttons are placed, because the method may
        ' return early on the next line.
        Me.Enabled = True
        If bottom_btn Is Nothing OrElse bottom_btn.Length = 0 Then Exit Sub
        For i = 0 To bottom_btn.Length - 1
            bottom_btn(i).Size = New Size(width, btnheight)
            ' Positions use Me.Height, so they are only correct for the size at call time. A later
            ' resize only changes widths, through SizeChanged.
            bottom_btn(i).Location = New Point(0, Me.Height - (i + 1) * btnheight)
        Next
    End Sub

    ''' <summary>
    ''' A click on empty space leaves nothing selected, hence the guard. The same pattern repeats
    ''' for every list below.
    ''' </summary>
    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView1.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView2_Click(sender As Object, e As EventArgs) Handles ListView2.Click
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView2.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView3_Click(sender As Object, e As EventArgs) Handles ListView3.Click
        If ListView3.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView3.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView4_Click(sender As Object, e As EventArgs) Handles ListView4.Click
        If ListView4.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView4.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView5_Click(sender As Object, e As EventArgs) Handles ListView5.Click
        If ListView5.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView5.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView6_Click(sender As Object, e As EventArgs) Handles ListView6.Click
        If ListView6.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView6.SelectedItems(0).Tag)
    End Sub

    ''' <summary>
    ''' The method names below do not match their lists. This one handles ListView9, and the others
    ''' handle ListView10, ListView11, ListView7 and ListView8.
    ''' </summary>
    Private Sub ListView7_Click(sender As Object, e As EventArgs) Handles ListView9.Click
        If ListView9.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView9.SelectedItems(0).Tag)
    End Sub
    Private Sub ListView8_Click(sender As Object, e As EventArgs) Handles ListView10.Click
        If ListView10.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView10.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView9_Click(sender As Object, e As EventArgs) Handles ListView11.Click
        If ListView11.SelectedItems.Count = 0 Then Exit Sub
        ' Items in ListView11 whose Tag converts to 10000 are ignored and raise no event. A Tag
        ' that cannot convert to an integer throws here.
        If CInt(CType(sender, ListView).SelectedItems(0).Tag) = 10000 Then Exit Sub
        RaiseEvent SelectClick(ListView11.SelectedItems(0).Tag)
    End Sub
    Private Sub ListView10_Click(sender As Object, e As EventArgs) Handles ListView7.Click
        If ListView7.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView7.SelectedItems(0).Tag)
    End Sub

    Private Sub ListView10_Click_1(sender As Object, e As EventArgs) Handles ListView8.Click
        If ListView8.SelectedItems.Count = 0 Then Exit Sub
        RaiseEvent SelectClick(ListView8.SelectedItems(0).Tag)
    End Sub

    ''' <summary>
    ''' Only the width follows a resize. Heights and positions stay as BtnLocation last set them.
    ''' </summary>
    Private Sub GjControl_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        For i = 0 To Me.Controls.Count - 1
            Me.Controls(i).Width = Me.Width
        Next
    End Sub

    ''' <summary>
    ''' Selects a button as if it had been clicked, by matching its display text. An empty string
    ''' does nothing, and one input string is first rewritten to a longer caption.
    ''' </summary>
    Public Sub SetGjBtn(btnText As String)
        If btnText = "" Then Exit Sub
        If btnText = "墙体保温" Then
            btnText = "墙体保温防水"
        End If
        ' The first control whose Text matches wins. If nothing matches, nothing changes. A match
        ' on a control whose name has no number after an "n" would fail in BtnClick.
        For i = 0 To Me.Controls.Count - 1
            If Me.Controls(i).Text = btnText Then
                BtnClick(Me.Controls(i).Name)
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' This only fires when ListView11 is owner-drawn. Items with the given text are drawn as a
    ''' one-pixel black horizontal line through their vertical middle, and no text is drawn for
    ''' them. For example, bounds at y=40 with a height of 20 give a line at y=50 across the full
    ''' item width.
    ''' </summary>
    Private Sub ListView11_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles ListView11.DrawItem
        '使用GDI+绘制线条
        Dim rect As Rectangle
        rect = e.Bounds

        If e.Item.Text = "线条" Then
            Dim pen As New Pen(Color.Black, 1)
            pen.Color = Color.Black
            e.Graphics.DrawLine(pen, CInt(rect.X), rect.Y + CInt(rect.Height * 0.5), CInt(rect.X + rect.Width), rect.Y + CInt(rect.Height * 0.5))
            pen.Dispose()
        Else
            ' Every other item falls back to the standard ListView rendering, plus a focus
            ' rectangle.
            e.DrawDefault = True
            e.DrawFocusRectangle()
        End If
    End Sub   '绘制每一项

End Class
