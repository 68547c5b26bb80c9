' Draws schematic figures and horizontal dimension labels on the shared Graphics g for a panel,
' and derives the drawing scale from size values. GetPictrueSize calls GetXYMaxMin to turn stored
' coordinate references into signed extents. It then sets the shared Rate, PictruePt and a/b/c
' spacing that DaiWindow and DrawXTextBox read, so it has to run before them. Size values go
' through GetValue into a Collection, SetValues turns signed references into ZDYGraphyValue items,
' OrderValues sorts them, and DrawXTextBox draws ticks and creates a TextBox label for each
' segment. JiKengKaiWa and DaiWindow each draw one fixed figure centred on CenterPt.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports CadLib
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Draws an oblique box of Length by Width centred on CenterPt in white strokes: front
    ''' rectangle, top face and right face. sizes, graphyid and textCol are not read, and all panel
    ''' controls are removed first so no labels remain.
    ''' </summary>
    Private Sub JiKengKaiWa(ByVal pnlshow As Panel, ByVal graphyid As Integer, _
                            ByVal Length As Double, ByVal Width As Double, _
                            ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim pts1() As PointF, pts2() As PointF

        Dim xst, yst As Single
        ' xst, yst is the top-left corner of the Length by Width bounding box; for example
        ' CenterPt (200,150), Length 120 and Width 90 give (140,105).
        xst = CenterPt.X - Length / 2
        yst = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim myPen As New Pen(Color.White, 2)
        ' The front face takes the left two thirds of the width and the bottom third of the
        ' height; the y, width and height are rounded to Integer while x stays Single.
        g.DrawRectangle(myPen, xst, CInt(yst + Width * 2 / 3), CInt(Length * 2 / 3), CInt(Width / 3))
        Dim kanweipt1, kanweipt2, kanweipt3, kanweipt4 As New PointF()
        ' The top face is drawn as an open polyline; its missing closing edge is the front
        ' rectangle's top edge, from kanweipt1 to kanweipt4.
        kanweipt1 = New PointF(xst, yst + CSng(Width * 2 / 3))
        kanweipt2 = New PointF(xst + CSng(Length / 3), yst + CSng(Width / 3))
        kanweipt3 = New PointF(xst + CSng(Length), yst + CSng(Width / 3))
        kanweipt4 = New PointF(xst + CSng(Length * 2 / 3), yst + CSng(Width * 2 / 3))
        ReDim pts1(3)
        pts1(0) = kanweipt1
        pts1(1) = kanweipt2
        pts1(2) = kanweipt3
        pts1(3) = kanweipt4
        g.DrawLines(myPen, pts1)
        ' The right face goes down the back-right edge, then diagonally to the front rectangle's
        ' bottom-right corner (xst + 2L/3, yst + W).
        kanweipt1 = New PointF(xst + CSng(Length), yst + CSng(Width / 3))
        kanweipt2 = New PointF(xst + CSng(Length), yst + CSng(Width * 2 / 3))
        kanweipt3 = New PointF(xst + CSng(Length * 2 / 3), yst + CSng(Width))
        ReDim pts2(2)
        pts2(0) = kanweipt1
        pts2(1) = kanweipt2
        pts2(2) = kanweipt3
        g.DrawLines(myPen, pts2)
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a window frame of 2/3 Length by 2/3 Width centred on CenterPt, with a vertical
    ''' dimension line at its right labelled by sizes(0) in a TextBox. It relies on the a set by
    ''' GetPictrueSize, and sizes must have at least one element.
    ''' </summary>
    Private Sub DaiWindow(ByVal pnlshow As Panel, ByVal graphyid As Integer, _
                            ByVal Length As Double, ByVal Width As Double, _
                            ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b is the gap from the frame to the dimension line and c the half-length of its end
        ' ticks, while c/3 is the inner frame inset; for example a = 120 gives b = 24, c = 12 and
        ' an inset of 4.
        b = a / 5
        c = b / 2
        Dim xst, yst As Single
        ' Offsetting by a third centres the 2/3-sized frame on CenterPt.
        xst = CenterPt.X - Length / 3
        yst = CenterPt.Y - Width / 3
        pnlshow.Controls.Clear()
        Dim t As New TextBox
        t.Name = 1
        t.Font = font
        t.Text = sizes(0)
        ' Width allows about 6 pixels per character plus one spare character.
        t.Width = (t.Text.Length + 1) * 6
        t.BackColor = Color.Black
        t.BorderStyle = BorderStyle.None
        t.ForeColor = Color.LawnGreen
        ' Placed 2 pixels right of the dimension line, near the frame's mid-height, 4 pixels up so
        ' the text sits centred.
        Dim pt As New Point(xst + Length * 2 / 3 + b + 2, yst + Width / 3 - 4)
        t.Location = pt
        pnlshow.Controls.Add(t)
        ' textCol receives the same TextBox instance that was added to the panel.
        textCol.Add(t)
        g.DrawRectangle(Pens.Yellow, xst, yst, CInt(Length * 2 / 3), CInt(Width * 2 / 3))
        g.DrawRectangle(Pens.Yellow, xst + CInt(c / 3), yst + CInt(c / 3), CInt(Length * 2 / 3) - CInt(c * 2 / 3), CInt(Width * 2 / 3) - CInt(c * 2 / 3))
        ' The mullion sits at half the frame's width and spans between the inner rectangle's top
        ' and bottom.
        g.DrawLine(Pens.Yellow, xst + CSng(Length / 3), yst + CSng(c / 3), xst + CSng(Length / 3), yst + CSng(Width * 2 / 3 - c / 3))
        ' The dimension line sits b pixels right of the frame and spans its full height, with
        ' ticks 2c long at both ends.
        g.DrawLine(Pens.White, xst + CSng(Length * 2 / 3 + b), yst, xst + CSng(Length * 2 / 3 + b), yst + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, xst + CSng(Length * 2 / 3 + b - c), yst, xst + CSng(Length * 2 / 3 + b + c), yst)
        g.DrawLine(Pens.White, xst + CSng(Length * 2 / 3 + b - c), yst + CSng(Width * 2 / 3), xst + CSng(Length * 2 / 3 + b + c), yst + CSng(Width * 2 / 3))
    End Sub

    ''' <summary>
    ''' Each coordinate column holds a signed 1-based reference into sizes: 0 is the origin, k &gt;
    ''' 0 means +sizes(k-1), and -k means -sizes(k-1). Every row for pid graphyid is scanned to keep
    ''' the largest positive and negative reach on each axis. If sizes is Nothing, the query fails
    ''' or no rows come back, Xbig, Xsmall, Ybig and Ysmall keep their previous values.
    ''' </summary>
    Private Sub GetXYMaxMin(ByVal graphyid As Integer, ByVal sizes() As Integer)
        If sizes Is Nothing Then Return
        Dim values As New ArrayList
        Dim i As Integer
        For i = 0 To sizes.Length - 1
            values.Add(sizes(i))
        Next
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "select isLine,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If Not g_db.QueryInterfacePara(sql, ds, "查询自定义图形默认参数出错！") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If
        ' Xs/Ys track the largest reach on the negative side and xb/yb on the positive side; all
        ' start at 0, so the origin is always inside the range and negative size values never win.
        Dim Xs As Double, xb As Double
        Dim Ys As Double, yb As Double
        Dim j, x1, y1, x2, y2, x3, y3 As Integer
        For j = 0 To ds.Tables(0).Rows.Count - 1
            ' Rows with IsLine 1 use two points and rows with IsLine 0 use three; rows with any
            ' other IsLine value add nothing.
            If CInt(ds.Tables(0).Rows(j)("IsLine")) = 1 Then
                '----------------------------------------line
                x1 = ds.Tables(0).Rows(j)("x1")
                ' Every nonzero reference k must satisfy |k| <= sizes.Length, since values is
                ' indexed by |k| - 1.
                If x1 <> 0 Then
                    If x1 < 0 Then
                        ' Example: x1 = -2 with sizes {100, 40} reads values(1) = 40 and extends
                        ' the negative X reach to 40.
                        If Xs < values(0 - x1 - 1) Then Xs = values(0 - x1 - 1)
                    Else
                        If xb < values(x1 - 1) Then xb = values(x1 - 1)
                    End If
                End If
                y1 = ds.Tables(0).Rows(j)("y1")
                If y1 <> 0 Then
                    If y1 < 0 Then
                        If Ys < values(0 - y1 - 1) Then Ys = values(0 - y1 - 1)
                    Else
                        If yb < values(y1 - 1) Then yb = values(y1 - 1)
                    End If
                End If
                x2 = ds.Tables(0).Rows(j)("x2")
                If x2 <> 0 Then
                    If x2 < 0 Then
                        If Xs < values(0 - x2 - 1) Then Xs = values(0 - x2 - 1)
                    Else
                        If xb < values(x2 - 1) Then xb = values(x2 - 1)
                    End If
                End If
                y2 = ds.Tables(0).Rows(j)("y2")
                If y2 <> 0 Then
                    If y2 < 0 Then
                        If Ys < values(0 - y2 - 1) Then Ys = values(0 - y2 - 1)
                    Else
                        If yb < values(y2 - 1) Then yb = values(y2 - 1)
                    End If
                End If
            ElseIf CInt(ds.Tables(0).Rows(j)("IsLine")) = 0 Then
                x1 = ds.Tables(0).Rows(j)("x1")
                If x1 <> 0 Then
                    If x1 < 0 Then
                        If Xs < values(0 - x1 - 1) Then Xs = values(0 - x1 - 1)
                    Else
                        If xb < values(x1 - 1) Then xb = values(x1 - 1)
                    End If
                End If
                y1 = ds.Tables(0).Rows(j)("y1")
                If y1 <> 0 Then
                    If y1 < 0 Then
                        If Ys < values(0 - y1 - 1) Then Ys = values(0 - y1 - 1)
                    Else
                        If yb < values(y1 - 1) Then yb = values(y1 - 1)
                    End If
                End If
                x2 = ds.Tables(0).Rows(j)("x2")
                If x2 <> 0 Then
                    If x2 < 0 Then
                        If Xs < values(0 - x2 - 1) Then Xs = values(0 - x2 - 1)
                    Else
                        If xb < values(x2 - 1) Then xb = values(x2 - 1)
                    End If
                End If
                y2 = ds.Tables(0).Rows(j)("y2")
                If y2 <> 0 Then
                    If y2 < 0 Then
                        If Ys < values(0 - y2 - 1) Then Ys = values(0 - y2 - 1)
                    Else
                        If yb < values(y2 - 1) Then yb = values(y2 - 1)
                    End If
                End If
                x3 = ds.Tables(0).Rows(j)("x3")
                If x3 <> 0 Then
                    If x3 < 0 Then
                        If Xs < values(0 - x3 - 1) Then Xs = values(0 - x3 - 1)
                    Else
                        If xb < values(x3 - 1) Then xb = values(x3 - 1)
                    End If
                End If
                y3 = ds.Tables(0).Rows(j)("y3")
                If y3 <> 0 Then
                    If y3 < 0 Then
                        If Ys < values(0 - y3 - 1) Then Ys = values(0 - y3 - 1)
                    Else
                        If yb < values(y3 - 1) Then yb = values(y3 - 1)
                    End If
                End If
            End If
        Next
        ds.Dispose()
        ds = Nothing
        Xbig = xb
        ' The negative reach is stored as a signed coordinate; continuing the example with x2 = 1,
        ' Xsmall = -40 and Xbig = 100.
        Xsmall = 0 - Xs
        Ybig = yb
        Ysmall = 0 - Ys
    End Sub

    ''' <summary>
    ''' After GetXYMaxMin, PictruePt becomes the centre of the extents, and Rate becomes the model
    ''' units per pixel needed to fit them into three quarters of the panel, taken from whichever
    ''' axis needs the larger ratio. pid is not read.
    ''' </summary>
    Private Sub GetPictrueSize(ByVal graphyid As Integer, ByVal sizes() As Integer, ByVal pnlshow As Panel, ByVal pid As Integer)
        GetXYMaxMin(graphyid, sizes)
        PictruePt.X = (Xbig + Xsmall) / 2
        PictruePt.Y = (Ybig + Ysmall) / 2
        ZDYlength = Xbig - Xsmall
        ZDYwidth = Ybig - Ysmall
        ' Example: a 400 by 300 panel with 300 by 90 extents gives Rate = 300/300 = 1 and rate2 =
        ' 90/225 = 0.4, so width governs and a = 400/3.
        Rate = CSng(ZDYlength / (pnlshow.Width * 3 / 4))
        Dim rate2 As Single = ZDYwidth / (pnlshow.Height * 3 / 4)
        If rate2 > Rate Then
            Rate = rate2
            ' a is a third of the governing panel side, b a fifth of a, and c half of b.
            a = pnlshow.Height / 3
            b = a / 5
            c = b / 2
        Else
            a = pnlshow.Width / 3
            b = a / 5
            c = b / 2
        End If
        ' Later code divides by Rate, so when both extents are zero it falls back to 1.
        If Rate = 0 Then Rate = 1
        pnlshow.Refresh()
    End Sub

    ''' <summary>
    ''' Builds a Collection of Single values whose keys are the strings "1", "2" and so on, which
    ''' lets SetValues look up a 1-based reference with CStr(index). With IsMap the values come from
    ''' pub_cpt_graphy_param rows ordered by id, otherwise from sizes in order. Values is left
    ''' untouched when the query fails, returns no rows, or sizes is Nothing.
    ''' </summary>
    Private Sub GetValue(ByVal sizes() As Integer, ByVal graphyid As Integer, ByRef Values As Collection)
        If IsMap Then
            Dim ds As DataSet = Nothing
            Dim sql As String = ""
            sql = "select value from pub_cpt_graphy_param where pid=? order by id"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            If Not g_db.QueryInterfacePara(sql, ds, "查询自定义图形默认参数出错！") Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            Values = New Collection
            Dim i As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Values.Add(CSng(ds.Tables(0).Rows(i)("value")), i + 1)
            Next
        Else
            If sizes Is Nothing Then Exit Sub
            Values = New Collection
            Dim i As Integer
            For i = 0 To sizes.Length - 1
                Values.Add(CType(sizes(i), Single), i + 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one ZDYGraphyValue for a signed reference and skips an index already keyed in col, so
    ''' each reference appears once. Index 0 is the origin with value 0, and -k takes key k's value
    ''' negated, so -2 with "2" = 40 gives -40.
    ''' </summary>
    Private Sub SetValues(ByVal index As Integer, ByVal values As Collection, ByRef col As Collection)
        If col.Contains(index) Then Exit Sub
        Dim aa As New ZDYGraphyValue
        aa.Index = index
        If index > 0 Then
            aa.value = values(CStr(index))
        ElseIf index < 0 Then
            aa.value = CDbl(values(CStr(0 - index))) * -1
        Else
            aa.value = 0
        End If
        col.Add(aa, index)
    End Sub

    ''' <summary>
    ''' Copies col into GraphyValues, then sorts ascending by value with ties broken by Index,
    ''' comparing each slot with every later one and swapping. With equal values, an entry with a
    ''' negative Index comes before the origin (Index 0), and the origin comes before one with a
    ''' positive Index. A Nothing or empty col leaves GraphyValues unchanged.
    ''' </summary>
    Private Sub OrderValues(ByRef col As Collection, ByRef GraphyValues() As ZDYGraphyValue)
        If col Is Nothing Then Exit Sub
        If col.Count = 0 Then Exit Sub
        ReDim GraphyValues(col.Count - 1)
        Dim i As Integer
        Dim xe As ZDYGraphyValue
        For i = 1 To col.Count
            xe = col(i)
            GraphyValues(i - 1) = xe
        Next
        Dim j As Integer
        Dim x, y As ZDYGraphyValue
        For i = 0 To GraphyValues.Length - 2
            For j = i + 1 To GraphyValues.Length - 1
                If GraphyValues(i).value > GraphyValues(j).value Then
                    x = GraphyValues(i)
                    GraphyValues(i) = GraphyValues(j)
                    GraphyValues(j) = x
                ElseIf GraphyValues(i).value = GraphyValues(j).value Then
                    If GraphyValues(i).Index > GraphyValues(j).Index Then
                        y = GraphyValues(i)
                        GraphyValues(i) = GraphyValues(j)
                        GraphyValues(j) = y
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws a horizontal dimension chain at y = ydist/2 for xValues sorted as OrderValues leaves
    ''' them, and creates one label per segment, split at the origin. Segments left of the origin
    ''' are built from the leftmost entry inward, and those right of it from the rightmost entry
    ''' inward. Model x maps to pixels as value/Rate + CenterPt.X - PictruePt.X/Rate, which puts
    ''' PictruePt on CenterPt.X. New TextBoxes are appended to TextBox and are not added to any
    ''' control here.
    ''' </summary>
    Private Sub DrawXTextBox(ByVal xValues() As ZDYGraphyValue, ByRef index As Collection, _
                             ByRef TextBox() As TextBox)
        If xValues Is Nothing Then Exit Sub
        Dim i As Integer
        Dim x1, x2 As Integer
        x1 = 0 : x2 = 0
        ' x1 and x2 are Integer, so pixel positions are rounded.
        x1 = xValues(0).value / Rate
        x2 = xValues(xValues.Length - 1).value / Rate
        g.DrawLine(Pens.White, x1 + CenterPt.X - PictruePt.X / Rate, ydist / 2, x2 + CenterPt.X - PictruePt.X / Rate, ydist / 2)
        g.DrawLine(Pens.White, x2 + CenterPt.X - PictruePt.X / Rate, ydist / 4, x2 + CenterPt.X - PictruePt.X / Rate, ydist / 4 * 3)
        Dim Zkan(), Gkan() As Integer
        Zkan = Nothing
        Gkan = Nothing
        Dim Zi As Integer
        index = New Collection
        index.Clear()
        ' Zi is the first entry handled by the right-side loop and QueBaoIndex the last entry
        ' handled by the left-side loop. If neither an origin nor a positive value turns up, Zi
        ' stays past the end and QueBaoIndex stays -1, so neither loop runs.
        Zi = xValues.Length
        Dim QueBaoIndex As Integer = -1
        For i = 0 To xValues.Length - 1
            ' The origin entry belongs to neither side, while a positive value found without an
            ' origin starts the right side at i.
            If xValues(i).value = 0 AndAlso xValues(i).Index = 0 Then
                Zi = i + 1
                QueBaoIndex = i - 1
                Exit For
            ElseIf xValues(i).value > 0 Then
                Zi = i
                QueBaoIndex = i - 1
                Exit For
            End If
        Next
        If QueBaoIndex >= 0 Then
            ' Example with TextBox initially empty and sorted values -40 (Index -2), -10 (Index
            ' -3), 0 (Index 0): j = 0 spans -40 to -10, giving label 30 under key "1" with {-2}; j
            ' = 1 ends at 0, giving label 10 under key "2" with {-2, -3}.
            For j As Integer = 0 To QueBaoIndex
                Dim xxx() As Integer

                xxx = Nothing
                Dim sum As Double = 0
                If Zkan Is Nothing Then
                    ReDim Zkan(0)
                Else
                    ReDim Preserve Zkan(Zkan.Length)
                End If
                ' Zkan grows with each entry, so xxx lists every Index from the leftmost through
                ' j; xxx is a fresh array each pass, so earlier entries in index keep their own
                ' lists.
                Zkan(Zkan.Length - 1) = xValues(j).Index
                ReDim xxx(Zkan.Length - 1)
                Dim zzz As Integer
                For zzz = 0 To Zkan.Length - 1
                    xxx(zzz) = Zkan(zzz)
                Next
                ' The segment runs from this entry to the next one, or to 0 when this is the last
                ' entry or the next one is positive.
                If j = xValues.Length - 1 Then
                    x1 = 0 : x2 = xValues(j).value
                ElseIf xValues(j + 1).value > 0 Then
                    x1 = 0 : x2 = xValues(j).value
                Else
                    x1 = xValues(j + 1).value : x2 = xValues(j).value
                End If
                g.DrawLine(Pens.White, x2 / Rate + CenterPt.X - PictruePt.X / Rate, ydist / 4, x2 / Rate + CenterPt.X - PictruePt.X / Rate, ydist / 4 * 3)
                If TextBox Is Nothing Then
                    ReDim TextBox(0)
                Else
                    ReDim Preserve TextBox(TextBox.Length)
                End If
                TextBox(TextBox.Length - 1) = New TextBox
                TextBox(TextBox.Length - 1).Font = font
                TextBox(TextBox.Length - 1).BackColor = Color.Black
                TextBox(TextBox.Length - 1).BorderStyle = BorderStyle.None
                TextBox(TextBox.Length - 1).ForeColor = Color.LawnGreen
                TextBox(TextBox.Length - 1).Name = TextBox.Length
                ' The label text is the segment length x1 - x2, centred horizontally on the
                ' segment at y = ydist/5, above the chain.
                TextBox(TextBox.Length - 1).Text = CTDbl(x1 - x2)
                Dim wwww As Integer
                wwww = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
                TextBox(TextBox.Length - 1).Size = New Size(wwww, 14)
                TextBox(TextBox.Length - 1).Location = New Point((x1 + x2) / Rate / 2 + CenterPt.X - PictruePt.X / Rate - wwww / 2, ydist / 5)
                ' The key is the label's number, the same value as its Name, stored as a string.
                index.Add(xxx, TextBox.Length)
            Next
        End If
        If Zi <= xValues.Length - 1 Then
            ' Mirrors the left side by walking from the rightmost entry down to Zi, so Gkan
            ' collects Indexes from the right end inward.
            For j As Integer = xValues.Length - 1 To Zi Step -1
                Dim xxx() As Integer
                xxx = Nothing
                Dim sum As Double = 0
                If Gkan Is Nothing Then
                    ReDim Gkan(0)
                Else
                    ReDim Preserve Gkan(Gkan.Length)
                End If
                Gkan(Gkan.Length - 1) = xValues(j).Index
                ReDim xxx(Gkan.Length - 1)
                Dim ii As Integer
                For ii = 0 To Gkan.Length - 1
                    xxx(ii) = Gkan(ii)
                Next
                ' The segment runs from the previous entry up to this one, or from 0 when at the
                ' first entry or when the previous entry is negative.
                If j = 0 Then
                    x1 = xValues(j).value : x2 = 0
                ElseIf xValues(j - 1).value < 0 Then
                    x1 = xValues(j).value : x2 = 0
                Else
                    x1 = xValues(j).value : x2 = xValues(j - 1).value
                End If
                ' The tick is drawn at this entry's own position, x1.
                g.DrawLine(Pens.White, x1 / Rate + CenterPt.X - PictruePt.X / Rate, ydist / 4, x1 / Rate + CenterPt.X - PictruePt.X / Rate, ydist / 4 * 3)
                If TextBox Is Nothing Then
                    ReDim TextBox(0)
                Else
                    ReDim Preserve TextBox(TextBox.Length)
                End If
                TextBox(TextBox.Length - 1) = New TextBox
                TextBox(TextBox.Length - 1).Font = font
                TextBox(TextBox.Length - 1).BackColor = Color.Black
                TextBox(TextBox.Length - 1).BorderStyle = BorderStyle.None
                TextBox(TextBox.Length - 1).ForeColor = Color.LawnGreen
                TextBox(TextBox.Length - 1).Name = TextBox.Length
                TextBox(TextBox.Length - 1).Text = CTDbl(x1 - x2)
                Dim wwww As Integer
                wwww = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
                TextBox(TextBox.Length - 1).Size = New Size(wwww, 14)
                TextBox(TextBox.Length - 1).Location = New Point((x1 + x2) / Rate / 2 + CenterPt.X - PictruePt.X / Rate - wwww / 2, ydist / 5)
                index.Add(xxx, TextBox.Length)
            Next
        End If

    End Sub
End Class
