' Draws a user-defined profile figure onto the shared Graphics g and builds editable dimension
' text boxes for it. ZDY reads the figure's segment rows for one graph id and passes each row to
' DrawLINE, DrawARC or DrawEllipse, collecting the referenced X and Y values as it goes. Those
' values are ordered and handed to DrawXTextBox and DrawYTextBox, which both append to one shared
' TextBox array and to the index collection. Coordinates in the rows are signed references,
' resolved through the database or the size collection, then scaled by Rate and offset from
' CenterPt and PictruePt. ZDY disposes g when it finishes, so each call needs a fresh Graphics.
Imports System.Data.SqlServerCe
Imports CadLib
Imports CadLib.Math
Imports CadLib.Gpc
Imports CadLib.Plane.编辑
Imports CadLib.Plane.查询

Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Draws the vertical dimension chain to the right of the figure and creates one text box per
    ''' interval between neighbouring Y values. yValues is split at the first positive entry, or at
    ''' a zero entry whose Index is 0. Entries below the split are measured bottom-up from each
    ''' value to the next; entries above are measured top-down from each value to the previous.
    ''' Where a neighbour lies across zero, 0 is used instead. TextBox and index are shared with
    ''' DrawXTextBox, so numbering continues from the boxes already there.
    ''' </summary>
    Private Sub DrawYTextBox(ByVal yValues() As ZDYGraphyValue, ByRef index As Collection, ByRef TextBox() As TextBox)
        ' On Nothing nothing is drawn and TextBox and index stay untouched.
        If yValues Is Nothing Then Return


        Dim ShowType As Integer
        Dim zeroid As Integer

        Dim gnd As Point
        gnd = New Point
        ' gnd is the screen position of the figure's origin; model Y grows upward, so a screen y
        ' is gnd.Y minus a scaled value.
        gnd.X = CenterPt.X - PictruePt.X / Rate
        gnd.Y = CenterPt.Y + PictruePt.Y / Rate

        Dim iup, idown As Integer
        Dim P1 As Integer = 0, P2 As Integer = 0

        ' Only these two endpoints are divided by Rate here; the loops below keep P1 and P2 in
        ' model units and divide at each drawing call.
        P1 = yValues(0).value / Rate
        P2 = yValues(yValues.Length - 1).value / Rate

        ' The overall dimension line sits at 2*CenterPt.X - xdist/2, the middle of the tick span,
        ' which runs from xdist/4 to 3*xdist/4 left of 2*CenterPt.X.
        g.DrawLine(Pens.White, CenterPt.X * 2 - xdist / 2, -P1 + gnd.Y, CenterPt.X * 2 - xdist / 2, -P2 + gnd.Y)
        g.DrawLine(Pens.White, CenterPt.X * 2 - xdist / 4, -P1 + gnd.Y, CenterPt.X * 2 - xdist / 4 * 3, -P1 + gnd.Y)

        Dim uparray(), downarray(), tempinarray() As Integer
        Dim New_tempinarray() As Integer
        uparray = Nothing : downarray = Nothing
        ' Defaults zeroid = Length and iup = -1 mean neither loop runs when no entry is positive
        ' or a zero with Index 0, leaving only the overall line and first tick.
        zeroid = yValues.Length : iup = -1
        For i As Integer = 0 To yValues.Length - 1
            ' A zero entry with Index 0 is the origin itself, so it joins neither group and zeroid
            ' starts after it. Example: values -30, -10, 0 (Index 0), 20, 50 give iup = 1 and
            ' zeroid = 3.
            If yValues(i).value = 0 AndAlso yValues(i).Index = 0 Then
                zeroid = i + 1 : iup = i - 1
                Exit For
            End If
            If yValues(i).value > 0 Then
                zeroid = i : iup = i - 1
                Exit For
            End If
        Next
        If iup >= 0 Then
            For m As Integer = 0 To iup
                New_tempinarray = Nothing
                If uparray Is Nothing Then
                    ReDim uparray(0)
                Else
                    ReDim Preserve uparray(uparray.Length)
                End If
                ' uparray accumulates the Index of every entry measured so far. New_tempinarray is
                ' a fresh copy, so each text box keeps its own snapshot in index.
                uparray(uparray.Length - 1) = yValues(m).Index

                ReDim New_tempinarray(uparray.Length - 1)
                For n As Integer = 0 To uparray.Length - 1
                    New_tempinarray(n) = uparray(n)
                Next


                If m = yValues.Length - 1 Then
                    P1 = 0
                    P2 = yValues(m).value
                Else
                    ' The interval runs from this value up to the next one, or up to 0 when the
                    ' next is positive or there is none. In the example, m = 0 gives P1 = -10 and
                    ' P2 = -30, so the text comes from 20. For m = 1 the next value 0 is not
                    ' positive, so P1 = 0, P2 = -10 and the text comes from 10.
                    If yValues(m + 1).value > 0 Then
                        P1 = 0
                        P2 = yValues(m).value
                    Else
                        P1 = yValues(m + 1).value
                        P2 = yValues(m).value
                    End If
                End If
                ' Tick at the upper end of the interval.
                g.DrawLine(Pens.White, CenterPt.X * 2 - xdist / 4, (-P1) / Rate + gnd.Y, CenterPt.X * 2 - xdist / 4 * 3, (-P1) / Rate + gnd.Y)

                ' Growing by one with ReDim Preserve keeps the boxes already made by DrawXTextBox.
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
                TextBox(TextBox.Length - 1).Text = ComponentMath.CTDbl(P1 - P2)
                ' Name and the index key below are both the new array length, which links the box
                ' to its Index snapshot. A VB Collection rejects a duplicate key, so index must
                ' not already hold these keys.
                TextBox(TextBox.Length - 1).Name = TextBox.Length

                ' Width is 6 pixels per character plus one spare character; text "20" gives 18.
                ShowType = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
                TextBox(TextBox.Length - 1).Size = New Size(ShowType, 14)
                ' The box sits right of the ticks, vertically at the interval midpoint gnd.Y -
                ' (P1+P2)/2/Rate.
                TextBox(TextBox.Length - 1).Location = New Point(CenterPt.X * 2 - xdist / 3, CenterPt.Y + PictruePt.Y / Rate - (P1 + P2) / Rate / 2)

                index.Add(New_tempinarray, CStr(TextBox.Length), , )
            Next
        End If
        If zeroid <= yValues.Length - 1 Then
            ' Top-down pass from the last entry to zeroid, so downarray lists Index values
            ' starting from the top.
            For n As Integer = yValues.Length - 1 To zeroid Step -1
                tempinarray = Nothing
                If downarray Is Nothing Then
                    ReDim downarray(0)
                Else
                    ReDim Preserve downarray(downarray.Length)
                End If

                downarray(downarray.Length - 1) = yValues(n).Index
                ReDim tempinarray(downarray.Length - 1)
                For s As Integer = 0 To downarray.Length - 1
                    tempinarray(s) = downarray(s)
                Next


                If n = 0 Then
                    P1 = yValues(n).value
                    P2 = 0
                Else
                    ' The interval runs from this value down to the previous one, or down to 0
                    ' when n is 0 or the previous value is negative. In the example, n = 4 gives
                    ' P1 = 50 and P2 = 20, so the text comes from 30. For n = 3 the previous value
                    ' 0 is not negative, so P2 = 0 and the text comes from 20.
                    If yValues(n - 1).value < 0 Then
                        P1 = yValues(n).value
                        P2 = 0
                    Else
                        P1 = yValues(n).value
                        P2 = yValues(n - 1).value
                    End If
                End If
                ' Tick at the upper end P1.
                g.DrawLine(Pens.White, CenterPt.X * 2 - xdist / 4, (-P1) / Rate + gnd.Y, CenterPt.X * 2 - xdist / 4 * 3, (-P1) / Rate + gnd.Y)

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
                TextBox(TextBox.Length - 1).Text = ComponentMath.CTDbl(P1 - P2)
                TextBox(TextBox.Length - 1).Name = TextBox.Length

                ShowType = (TextBox(TextBox.Length - 1).Text.Length + 1) * 6
                TextBox(TextBox.Length - 1).Size = New Size(ShowType, 14)
                TextBox(TextBox.Length - 1).Location = New Point(CenterPt.X * 2 - xdist / 3, CenterPt.Y + PictruePt.Y / Rate - (P1 + P2) / Rate / 2)

                index.Add(tempinarray, CStr(TextBox.Length), , )
            Next
        End If
    End Sub
    ''' <summary>
    ''' Renders the figure for graphyid and collects its text boxes. sizecol from GetValue supplies
    ''' the values that row references point to; if it is Nothing, nothing is drawn. Every text box
    ''' produced is added both to pnlshow and to textCol. index receives the Index snapshots keyed
    ''' by box number.
    ''' </summary>
    Private Sub ZDY(ByVal graphyid As Integer, ByVal pnlshow As Panel, ByVal sizes() As Integer, ByVal pid As Integer, ByRef textCol As Collection, ByRef index As Collection)
        Dim sqlstr As String
        Dim m_ds As DataSet
        Dim types As Integer
        Dim i, j As Integer
        Dim X1, Y1, X2, Y2, X3, Y3 As Integer
        Dim sizecol As Collection = Nothing
        GetValue(sizes, graphyid, sizecol)
        If sizecol Is Nothing Then
            Return
        End If

        Dim TextBox() As TextBox

        sqlstr = ""
        m_ds = Nothing
        ' Columns are read by name here. DrawLINE and DrawARC run their own select * for the same
        ' pid and read by position, applying the row number i from this loop to their own result
        ' set.
        sqlstr = "select pid,isline,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstr, m_ds, "") = False Then Return
        If m_ds.Tables(0).Rows.Count = 0 Then Return
        ' maxid is a class field set to the row count.
        maxid = m_ds.Tables(0).Rows.Count

        Dim iSOk As Boolean

        iSOk = False

        Dim XValues, YValues As Collection

        XValues = New Collection
        YValues = New Collection

        Dim ISShowHight As Boolean

        ISShowHight = False
        For i = 0 To m_ds.Tables(0).Rows.Count - 1
            types = m_ds.Tables(0).Rows(i)("isline")

            X1 = m_ds.Tables(0).Rows(i)("x1")
            Y1 = m_ds.Tables(0).Rows(i)("y1")

            X2 = m_ds.Tables(0).Rows(i)("x2")
            Y2 = m_ds.Tables(0).Rows(i)("y2")

            X3 = m_ds.Tables(0).Rows(i)("x3")
            Y3 = m_ds.Tables(0).Rows(i)("y3")

            ' isline 1 is a straight segment with two points, 0 an arc through three points and 3
            ' an ellipse with one reference point. Any other value only prints the 厚度 label and
            ' requests the extra text from DrawDLCTText.
            If types = 1 Then
                DrawLINE(i, sizecol, graphyid, pid)
                ' SetValues files each coordinate reference into XValues or YValues using sizecol;
                ' arcs add all three points, ellipses only their first.
                SetValues(X1, sizecol, XValues) : SetValues(X2, sizecol, XValues)
                SetValues(Y1, sizecol, YValues)
                SetValues(Y2, sizecol, YValues)
            ElseIf types = 0 Then
                DrawARC(i, sizecol, graphyid, pid)
                SetValues(X1, sizecol, XValues) : SetValues(X2, sizecol, XValues) : SetValues(X3, sizecol, XValues)
                SetValues(Y1, sizecol, YValues)
                SetValues(Y2, sizecol, YValues)
                SetValues(Y3, sizecol, YValues)
            ElseIf types = 3 Then
                DrawEllipse(i, graphyid, pid)
                SetValues(X1, sizecol, XValues)
                SetValues(Y1, sizecol, YValues)
                iSOk = True
            Else
                g.DrawString("厚度:", font, Brushes.White, 10, 1)
                ISShowHight = True
            End If
        Next

        ' 2x2 yellow circle marking the origin gnd.
        g.DrawArc(Pens.Yellow, CenterPt.X - PictruePt.X / Rate - 1, CenterPt.Y + PictruePt.Y / Rate - 1, 2, 2, 0, 360)

        Dim newXvalues(), newyvalues() As ZDYGraphyValue, NewArray(), NewArray2() As Single
        newXvalues = Nothing : newyvalues = Nothing
        ' The collected X and Y references become ZDYGraphyValue arrays for the dimension methods.
        OrderValues(XValues, newXvalues)
        OrderValues(YValues, newyvalues)
        TextBox = Nothing

        ' X runs before Y; both append to the same TextBox array and index, so box names and index
        ' keys follow this call order.
        DrawXTextBox(newXvalues, index, TextBox)
        DrawYTextBox(newyvalues, index, TextBox)

        If ISShowHight Then
            ' Passes the last size in sizecol and the number of sizes.
            DrawDLCTText(graphyid, pid, sizecol.Item(sizecol.Count), sizecol.Count, pnlshow, index, TextBox)
            ISShowHight = False
        End If


        ' Boxes are attached to the panel only after all text-box methods have run; TextBox is
        ' still Nothing if no dimension was produced.
        If TextBox IsNot Nothing Then
            For n As Integer = 0 To TextBox.Length - 1
                pnlshow.Controls.Add(TextBox(n))
                textCol.Add(TextBox(n))
            Next
        End If
        ' g is disposed here, so any later drawing needs g assigned a new Graphics first.
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Draws row i's segment as a yellow line. Each of the four stored numbers is a signed
    ''' reference: its magnitude selects a value, its sign negates it, and 0 means coordinate 0.
    ''' With IsMap set, the magnitude is an id looked up in pub_cpt_graphy_param for graphyid;
    ''' otherwise it is a position in Values. Example: reference -3 with Values item 3 = 120 gives x
    ''' = -120.
    ''' </summary>
    Private Sub DrawLINE(ByVal i As Integer, ByVal Values As Collection, ByVal graphyid As Integer, ByVal pid As Integer)
        Dim dataid1, dataid2, dataid3, dataid4 As Integer
        Dim m_ds As DataSet = Nothing
        Dim x, y, x1, y1 As Integer
        Dim sqlstr As String
        sqlstr = "select * from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstr, m_ds, "") = False Then Return
        If m_ds.Tables(0).Rows.Count = 0 Then Return

        Dim i1, i2, i3, i4 As Integer
        ' Positions 2 to 5 of the select * row hold the two endpoints' references.
        i1 = m_ds.Tables(0).Rows(i).Item(2)
        i2 = m_ds.Tables(0).Rows(i).Item(3)
        i3 = m_ds.Tables(0).Rows(i).Item(4)
        i4 = m_ds.Tables(0).Rows(i).Item(5)
        dataid1 = System.Math.Abs(i1)
        dataid2 = System.Math.Abs(i2)
        dataid3 = System.Math.Abs(i3)
        dataid4 = System.Math.Abs(i4)

        If IsMap Then
            Dim m_ds2 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid1)
            If g_db.QueryInterfacePara(sqlstr, m_ds2, "") = False Then Return
            If i1 < 0 Then
                x = 0 - CInt(m_ds2.Tables(0).Rows(0)(0))
            ElseIf i1 > 0 Then
                x = m_ds2.Tables(0).Rows(0)(0)
            Else
                x = 0
            End If

            Dim m_ds1 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid2)
            If g_db.QueryInterfacePara(sqlstr, m_ds1, "") = False Then Return
            If i2 < 0 Then
                y = 0 - CInt(m_ds1.Tables(0).Rows(0)(0))
            ElseIf i2 > 0 Then
                y = m_ds1.Tables(0).Rows(0)(0)
            Else
                y = 0
            End If

            Dim m_ds3 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid3)
            If g_db.QueryInterfacePara(sqlstr, m_ds3, "") = False Then Return
            If i3 < 0 Then
                x1 = 0 - CInt(m_ds3.Tables(0).Rows(0)(0))
            ElseIf i3 > 0 Then
                x1 = m_ds3.Tables(0).Rows(0)(0)
            Else
                x1 = 0
            End If

            Dim m_ds4 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid4)
            If g_db.QueryInterfacePara(sqlstr, m_ds4, "") = False Then Return
            If i4 < 0 Then
                y1 = 0 - CInt(m_ds4.Tables(0).Rows(0)(0))
            ElseIf i4 > 0 Then
                y1 = m_ds4.Tables(0).Rows(0)(0)
            Else
                y1 = 0
            End If

        Else
            ' Values.Item with an Integer argument is positional and 1-based.
            If i1 < 0 Then
                x = 0 - CInt(Values.Item(System.Math.Abs(i1)))
            ElseIf i1 > 0 Then
                x = Values.Item(System.Math.Abs(i1))
            Else
                x = 0
            End If
            If i2 < 0 Then
                y = 0 - CInt(Values.Item(System.Math.Abs(i2)))
            ElseIf i2 > 0 Then
                y = Values.Item(System.Math.Abs(i2))
            Else
                y = 0
            End If

            If i3 < 0 Then
                x1 = 0 - CInt(Values.Item(System.Math.Abs(i3)))
            ElseIf i3 > 0 Then
                x1 = Values.Item(System.Math.Abs(i3))
            Else
                x1 = 0
            End If
            If i4 < 0 Then
                y1 = 0 - CInt(Values.Item(System.Math.Abs(i4)))
            ElseIf i4 > 0 Then
                y1 = Values.Item(System.Math.Abs(i4))
            Else
                y1 = 0
            End If
        End If

        ' Converts model units to pixels; each quotient is rounded back into the Integer
        ' variables.
        x = x / Rate : y = y / Rate : x1 = x1 / Rate : y1 = y1 / Rate
        ' Screen x adds gnd.X while screen y is subtracted from gnd.Y, flipping the model's upward
        ' Y.
        g.DrawLine(Pens.Yellow, x + CenterPt.X - PictruePt.X / Rate, CenterPt.Y + PictruePt.Y / Rate - y, x1 + CenterPt.X - PictruePt.X / Rate, CenterPt.Y + PictruePt.Y / Rate - y1)
    End Sub

    ''' <summary>
    ''' Resolves six signed references, the same way as DrawLINE, into three points (x, ss), (b, c)
    ''' and (x1, y1), then draws the circular arc through them.
    ''' </summary>
    Private Sub DrawARC(ByVal i As Integer, ByVal Values As Collection, ByVal graphyid As Integer, ByVal pid As Integer)
        Dim dataid1, dataid2, dataid3, dataid4, dataid5, dataid6 As Integer
        Dim m_ds As DataSet = Nothing
        Dim sqlstr As String
        sqlstr = "select * from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstr, m_ds, "") = False Then Return
        If m_ds.Tables(0).Rows.Count = 0 Then Return

        Dim i1, i2, i3, i4, i5, i6 As Integer
        Dim x, y, ss, x1, y1, b, c As Integer
        Dim dr, p, q, r As Double

        Dim Value1, Value2, Value3 As PointDouble

        ' Positions 2 to 7 of row i hold the three points' references.
        i1 = m_ds.Tables(0).Rows(i).Item(2)
        i2 = m_ds.Tables(0).Rows(i).Item(3)
        i3 = m_ds.Tables(0).Rows(i).Item(4)
        i4 = m_ds.Tables(0).Rows(i).Item(5)
        i5 = m_ds.Tables(0).Rows(i).Item(6)
        i6 = m_ds.Tables(0).Rows(i).Item(7)

        dataid1 = System.Math.Abs(i1)
        dataid2 = System.Math.Abs(i2)
        dataid3 = System.Math.Abs(i3)
        dataid4 = System.Math.Abs(i4)
        dataid5 = System.Math.Abs(i5)
        dataid6 = System.Math.Abs(i6)

        If IsMap Then
            Dim m_ds2 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid1)
            If g_db.QueryInterfacePara(sqlstr, m_ds2, "") = False Then Return
            If i1 < 0 Then
                x = 0 - CInt(m_ds2.Tables(0).Rows(0)(0))
            ElseIf i1 > 0 Then
                x = m_ds2.Tables(0).Rows(0)(0)
            Else
                x = 0
            End If

            Dim m_ds1 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid2)
            If g_db.QueryInterfacePara(sqlstr, m_ds1, "") = False Then Return
            If i2 < 0 Then
                ss = 0 - CInt(m_ds1.Tables(0).Rows(0)(0))
            ElseIf i2 > 0 Then
                ss = m_ds1.Tables(0).Rows(0)(0)
            Else
                ss = 0
            End If

            '第二点
            Dim m_ds12 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid3)
            If g_db.QueryInterfacePara(sqlstr, m_ds12, "") = False Then Return
            If i3 < 0 Then
                b = 0 - CInt(m_ds12.Tables(0).Rows(0)(0))
            ElseIf i3 > 0 Then
                b = m_ds12.Tables(0).Rows(0)(0)
            Else
                b = 0
            End If

            Dim m_ds13 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid4)
            If g_db.QueryInterfacePara(sqlstr, m_ds13, "") = False Then Return
            If i4 < 0 Then
                c = 0 - CInt(m_ds13.Tables(0).Rows(0)(0))
            ElseIf i4 > 0 Then
                c = m_ds13.Tables(0).Rows(0)(0)
            Else
                c = 0
            End If

            '第三点
            Dim m_ds14 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid5)
            If g_db.QueryInterfacePara(sqlstr, m_ds14, "") = False Then Return
            If i5 < 0 Then
                x1 = 0 - CInt(m_ds14.Tables(0).Rows(0)(0))
            ElseIf i5 > 0 Then
                x1 = m_ds14.Tables(0).Rows(0)(0)
            Else
                x1 = 0
            End If

            Dim m_ds15 As DataSet = Nothing
            sqlstr = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(dataid6)
            If g_db.QueryInterfacePara(sqlstr, m_ds15, "") = False Then Return
            If i6 < 0 Then
                y1 = 0 - CInt(m_ds15.Tables(0).Rows(0)(0))
            ElseIf i6 > 0 Then
                y1 = m_ds15.Tables(0).Rows(0)(0)
            Else
                y1 = 0
            End If


        Else

            If i1 < 0 Then
                x = 0 - CInt(Values.Item(System.Math.Abs(i1)))
            ElseIf i1 > 0 Then
                x = Values.Item(System.Math.Abs(i1))
            Else
                x = 0
            End If
            If i2 < 0 Then
                ss = 0 - CInt(Values.Item(System.Math.Abs(i2)))
            ElseIf i2 > 0 Then
                ss = Values.Item(System.Math.Abs(i2))
            Else
                ss = 0
            End If

            If i3 < 0 Then
                b = 0 - CInt(Values.Item(System.Math.Abs(i3)))
            ElseIf i3 > 0 Then
                b = Values.Item(System.Math.Abs(i3))
            Else
                b = 0
            End If
            If i4 < 0 Then
                c = 0 - CInt(Values.Item(System.Math.Abs(i4)))
            ElseIf i4 > 0 Then
                c = Values.Item(System.Math.Abs(i4))
            Else
                c = 0
            End If

            If i5 < 0 Then
                x1 = 0 - CInt(Values.Item(System.Math.Abs(i5)))
            ElseIf i5 > 0 Then
                x1 = Values.Item(System.Math.Abs(i5))
            Else
                x1 = 0
            End If
            If i6 < 0 Then
                y1 = 0 - CInt(Values.Item(System.Math.Abs(i6)))
            ElseIf i6 > 0 Then
                y1 = Values.Item(System.Math.Abs(i6))
            Else
                y1 = 0
            End If
        End If

        Value1 = New PointDouble(x, ss)
        Value2 = New PointDouble(b, c)
        Value3 = New PointDouble(x1, y1)
        Dim Pt1 As PointDouble
        Pt1 = New PointDouble
        ' ThreeEnsureCircle fills Pt1 and dr, used below as the circle's centre and radius, and p
        ' and q, used for the angles.
        ComponentMath.ThreeEnsureCircle(Value1, Value2, Value3, Pt1, dr, p, q)
        ' Drawing is skipped only when the centre is empty and the radius is zero together.
        If ComponentMath.IsPtDblNothing(Pt1) AndAlso dr = 0 Then
            Return
        End If
        ' The bounding square's left edge is the centre minus the radius. Its top edge is gnd.Y
        ' minus (centre Y + radius), because screen y is flipped; each side is 2*dr/Rate. 360 - p
        ' is passed as the start angle and p - q as the sweep. Example: centre (100, 50), dr 40
        ' and Rate 2 give left gnd.X + 30, top gnd.Y - 45 and side 40.
        g.DrawArc(Pens.Yellow, CInt((Pt1.X - dr) / Rate + CenterPt.X - PictruePt.X / Rate), CInt(CenterPt.Y + PictruePt.Y / Rate - (Pt1.Y + dr) / Rate), CInt(2 * dr / Rate), CInt(2 * dr / Rate), CSng(360 - p), CSng(p - q))
    End Sub
End Class
