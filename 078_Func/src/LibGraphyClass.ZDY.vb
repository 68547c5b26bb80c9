' Draws a user-defined figure onto the shared Graphics g from parameter rows in the database. Each
' row in pub_cpt_ZDYgraphy_param for one figure id is either a straight segment (type 1) or an arc
' (any other type). Its remaining columns hold signed ids that resolve to values in
' pub_cpt_graphy_param, and a negative id negates the value. Resolved values are divided by Rate
' and placed around CenterPt shifted by PictruePt, with y flipped. Each value also gets a white
' dimension line and a green label of its unscaled size. Any failed query or missing value ends
' the method at once, and after the loop g is disposed.
Imports System.Math
Imports CadLib.Geometry
Imports CadLib.Algorithm
Imports CadLib.CadCommon
Imports SqlDB.SqlInterface
Partial Public Class LibGraphyClass

    ''' <summary>
    ''' graphyid is both the pid of the figure's rows and the pid used for every value lookup. All
    ''' drawing goes to the class fields g, Rate, CenterPt, PictruePt, Xbig and Ysmall, which must
    ''' be set before the call.
    ''' </summary>
    Private Sub ZDY(ByVal graphyid As Int32)
        Dim ds As DataSet = Nothing
        Dim typev As Int32
        Dim sql As String
        ' Columns are read by position, not by name: 1 is the type, 2 to 5 hold segment ids, and 2
        ' to 7 hold arc ids. Rows come back in whatever order the database returns them, and that
        ' is the drawing order.
        sql = "select * from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sql, ds) = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim dsmax As DataSet = Nothing
        ' The count is fetched separately and is used as the loop bound over the rows of ds.
        sql = "select count(*) from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sql, dsmax) = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        ' maxid is not declared in this method, so the count is stored in a class-level value that
        ' stays set after the call.
        maxid = dsmax.Tables(0).Rows(0).Item(0)

        For i As Int32 = 0 To maxid - 1
            ' A type of 1 draws a segment, and every other type value, including unexpected ones,
            ' falls through to the arc branch.
            typev = ds.Tables(0).Rows(i).Item(1)
            If typev = 1 Then
                Dim p1 As Int32, q1 As Int32, r1 As Int32, s1 As Int32
                Dim p As Int32, q As Int32, r As Int32, s As Int32
                ' Each of these columns is a parameter id whose sign carries the sign of the
                ' coordinate. Its magnitude is the id looked up in pub_cpt_graphy_param.
                p1 = ds.Tables(0).Rows(i).Item(2)
                q1 = ds.Tables(0).Rows(i).Item(3)
                r1 = ds.Tables(0).Rows(i).Item(4)
                s1 = ds.Tables(0).Rows(i).Item(5)

                ' The lookups use the magnitude, because ids are stored unsigned in the value
                ' table.
                p = Abs(p1)
                q = Abs(q1)
                r = Abs(r1)
                s = Abs(s1)
                Dim dsp As DataSet = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(p)
                If g_db.QueryInterfacePara(sql, dsp) = False Then Exit Sub
                ' A zero id means a zero coordinate, so an empty result is accepted only in that
                ' case. Any nonzero id with no matching row aborts the whole drawing. Example: ids
                ' (3, -5, 0, 7) give the value of id 3, the negated value of id 5, 0, and the
                ' value of id 7.
                If p1 <> 0 AndAlso dsp.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim aa As Int32

                ' The value is converted with CInt before negating, so a fractional stored value
                ' is rounded to an integer first.
                If p1 < 0 Then
                    aa = -CInt(dsp.Tables(0).Rows(0).Item(0))
                ElseIf p1 > 0 Then
                    aa = dsp.Tables(0).Rows(0).Item(0)
                Else
                    aa = 0
                End If
                Dim dsq As DataSet = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(q)
                If g_db.QueryInterfacePara(sql, dsq) = False Then Exit Sub
                If q1 <> 0 AndAlso dsq.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim bb As Int32

                If q1 < 0 Then
                    bb = -CInt(dsq.Tables(0).Rows(0).Item(0))
                ElseIf q1 > 0 Then
                    bb = dsq.Tables(0).Rows(0).Item(0)
                Else
                    bb = 0
                End If
                Dim dsr As DataSet = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(r)
                If g_db.QueryInterfacePara(sql, dsr) = False Then Exit Sub
                If r1 <> 0 AndAlso dsr.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim cc As Int32

                If r1 < 0 Then
                    cc = -CInt(dsr.Tables(0).Rows(0).Item(0))
                ElseIf r1 > 0 Then
                    cc = dsr.Tables(0).Rows(0).Item(0)
                Else
                    cc = 0
                End If
                Dim dss As DataSet = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(s)
                If g_db.QueryInterfacePara(sql, dss) = False Then Exit Sub
                If s1 <> 0 AndAlso dss.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim dd As Int32

                If s1 < 0 Then
                    dd = -CInt(dss.Tables(0).Rows(0).Item(0))
                ElseIf s1 > 0 Then
                    dd = dss.Tables(0).Rows(0).Item(0)
                Else
                    dd = 0
                End If

                ' Magnitudes are taken before scaling, so labels show real sizes while lines use
                ' screen pixels. Example: a value of -300 with Rate 2 is drawn as -150 pixels but
                ' labelled 300.
                Dim a1, a2, a3, a4 As Int32
                a1 = Abs(aa)
                a2 = Abs(bb)
                a3 = Abs(cc)
                a4 = Abs(dd)

                ' A new 9-point font is created for each row and disposed at the end of this
                ' branch.
                Dim fo As New Font("宋体", 9)
                ' Dividing an Int32 by Rate gives a non-integer result that is rounded back into
                ' the Int32 to the nearest even. Example: 125 / 10 = 12.5 is stored as 12.
                aa /= Rate
                bb /= Rate
                cc /= Rate
                dd /= Rate
                ' The yellow segment runs from (aa, bb) to (cc, dd). Screen x is value +
                ' CenterPt.X - PictruePt.X/Rate, and screen y is CenterPt.Y + PictruePt.Y/Rate -
                ' value, so larger values move up. Example: with CenterPt (400,300), PictruePt
                ' (100,50), Rate 2 and scaled point (100,-50), this gives (450,375).
                g.DrawLine(Pens.Yellow, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y + (PictruePt.Y) / Rate - bb, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y + (PictruePt.Y) / Rate - dd)
                ' The horizontal dimension for aa runs from the origin column to x = aa, on a row
                ' 20 pixels above CenterPt.Y - PictruePt.Y/Rate + Ysmall/Rate.
                g.DrawLine(Pens.White, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20)
                ' Vertical ticks 10 pixels tall, from 15 to 25 pixels above that base, cross the
                ' dimension row at both of its ends.
                g.DrawLine(Pens.White, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                g.DrawLine(Pens.White, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                ' The label is centred at aa/2 along the dimension and 30 pixels above the base. A
                ' zero magnitude draws its ticks but no text.
                If a1 <> 0 Then g.DrawString(CStr(a1), fo, Brushes.LawnGreen, CInt(aa / 2 + CenterPt.X - (PictruePt.X) / Rate), CInt(CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 30))

                ' The vertical dimension for bb stands 20 pixels right of Xbig/Rate. It spans from
                ' the screen height of bb down to the origin height.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate - bb, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate)
                ' Horizontal ticks 10 pixels wide, from 15 to 25 pixels right of the Xbig base,
                ' mark both ends.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate - bb, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate - bb)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate)
                ' The label sits on the dimension column, halfway up at bb/2.
                If a2 <> 0 Then g.DrawString(CStr(a2), fo, Brushes.LawnGreen, CInt(Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20), CInt(CenterPt.Y + (PictruePt.Y) / Rate - bb / 2))

                ' The second horizontal dimension, for cc, shares the row and the origin tick with
                ' aa. The two overlap when both have the same sign.
                g.DrawLine(Pens.White, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20)
                g.DrawLine(Pens.White, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                g.DrawLine(Pens.White, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                If a3 <> 0 Then g.DrawString(CStr(a3), fo, Brushes.LawnGreen, CInt(cc / 2 + CenterPt.X - (PictruePt.X) / Rate), CInt(CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 30))

                ' The second vertical dimension, for dd, shares the column and the bottom tick
                ' with bb.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate - dd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate - dd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate - dd)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate)
                If a4 <> 0 Then g.DrawString(CStr(a4), fo, Brushes.LawnGreen, CInt(Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20), CInt(CenterPt.Y + (PictruePt.Y) / Rate - dd / 2))
                ' The font is released before the next row creates its own.
                fo.Dispose()

            Else
                ' The arc branch reads six signed ids from columns 2 to 7.
                Dim p, q, r, s, t As Int32
                Dim p1 As Int32
                p = ds.Tables(0).Rows(i).Item(2)
                q = ds.Tables(0).Rows(i).Item(3)
                r = ds.Tables(0).Rows(i).Item(4)
                s = ds.Tables(0).Rows(i).Item(5)
                t = ds.Tables(0).Rows(i).Item(6)
                ' p1 here is the id in column 7 and is unrelated to p1 in the segment branch.
                p1 = ds.Tables(0).Rows(i).Item(7)

                Dim bb, bb1 As Int32, cc1 As Int32, dd1 As Int32, cd, cd1 As Int32

                ' Magnitudes of the ids are used as lookup keys, just as in the segment branch.
                bb = Abs(p)
                bb1 = Abs(q)
                cc1 = Abs(r)
                dd1 = Abs(s)
                cd = Abs(t)
                cd1 = Abs(p1)
                Dim ds2, ds3, ds4, ds5, ds6, ds7 As DataSet

                ds2 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(bb)
                If g_db.QueryInterfacePara(sql, ds2) = False Then Exit Sub
                ' Unlike the segment branch, id 0 gets no special treatment here. Each of the six
                ' ids must match a row, or the whole drawing stops.
                If ds2.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim aa As Int32
                ' The sign of the id alone decides the sign of the value. A zero id keeps the
                ' stored value unchanged.
                If p < 0 Then
                    aa = -CInt(ds2.Tables(0).Rows(0).Item(0))
                Else
                    aa = ds2.Tables(0).Rows(0).Item(0)
                End If

                ds3 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(bb1)
                If g_db.QueryInterfacePara(sql, ds3) = False Then Exit Sub
                If ds3.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim bd As Int32
                If q < 0 Then
                    bd = -CInt(ds3.Tables(0).Rows(0).Item(0))
                Else
                    bd = ds3.Tables(0).Rows(0).Item(0)
                End If

                ds4 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(cc1)
                If g_db.QueryInterfacePara(sql, ds4) = False Then Exit Sub
                If ds4.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim cc As Int32
                If r < 0 Then
                    cc = -CInt(ds4.Tables(0).Rows(0).Item(0))
                Else
                    cc = ds4.Tables(0).Rows(0).Item(0)
                End If

                ' The results for columns 5 and 6 land in ds6 and ds5, in reverse of their dataset
                ' names.
                ds6 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(dd1)
                If g_db.QueryInterfacePara(sql, ds6) = False Then Exit Sub
                If ds6.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim dd As Int32
                If s < 0 Then
                    dd = -CInt(ds6.Tables(0).Rows(0).Item(0))
                Else
                    dd = ds6.Tables(0).Rows(0).Item(0)
                End If

                ds5 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(cd)
                If g_db.QueryInterfacePara(sql, ds5) = False Then Exit Sub
                If ds5.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim dd1p As Int32
                If t < 0 Then
                    dd1p = -CInt(ds5.Tables(0).Rows(0).Item(0))
                Else
                    dd1p = ds5.Tables(0).Rows(0).Item(0)
                End If

                ds7 = Nothing
                sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(graphyid)
                g_db.SqlParameters.Add(cd1)
                If g_db.QueryInterfacePara(sql, ds7) = False Then Exit Sub
                If ds7.Tables(0).Rows.Count = 0 Then Exit Sub
                Dim cdv As Int32
                If p1 < 0 Then
                    cdv = -CInt(ds7.Tables(0).Rows(0).Item(0))
                Else
                    cdv = ds7.Tables(0).Rows(0).Item(0)
                End If

                ' Unscaled magnitudes are kept for the six labels before the values are divided by
                ' Rate.
                Dim h As Int32 = Abs(aa)
                Dim p2 As Int32 = Abs(bd)
                Dim p1h As Int32 = Abs(cc)
                Dim q1h As Int32 = Abs(dd)
                Dim p1p As Int32 = Abs(dd1p)
                Dim q1p As Int32 = Abs(cdv)

                Dim fo As New Font("宋体", 9)
                ' Each assignment rounds the scaled value back into an Int32, as in the segment
                ' branch.
                aa = aa / Rate
                bd = bd / Rate
                cc = cc / Rate
                dd = dd / Rate
                dd1p = dd1p / Rate
                cdv = cdv / Rate


                ' The arc's bounding square is centred on Ori, with R used as the radius, and is
                ' scaled by Rate with y flipped. GDI+ measures angles clockwise, so the start is
                ' 360 - Sangle and the sweep is Sangle - Eangle. Example: Sangle 90 and Eangle 0
                ' start at 270 and sweep 90 clockwise to 360. The six values read above do not
                ' affect the arc itself.
                g.DrawArc(Pens.Yellow, (Ori.X - R) / Rate + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y + (PictruePt.Y) / Rate - (Ori.Y + R) / Rate, 2 * R / Rate, 2 * R / Rate, 360 - Sangle, Sangle - Eangle)

                ' Three horizontal dimensions (aa, cc, dd1p) are drawn on the same bottom row.
                ' Three vertical ones (bd, dd, cdv) are drawn on the same right column.
                g.DrawLine(Pens.White, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20)
                g.DrawLine(Pens.White, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, aa + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                g.DrawLine(Pens.White, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                If h <> 0 Then g.DrawString(CStr(h), fo, Brushes.LawnGreen, CInt(aa / 2 + CenterPt.X - (PictruePt.X) / Rate), CInt(CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 30))
                ' This is the vertical dimension for bd, built with the same column, ticks and
                ' halfway label as in the segment branch.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate - bd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate - bd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate - bd)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate)
                If p2 <> 0 Then g.DrawString(CStr(p2), fo, Brushes.LawnGreen, CInt(Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20), CInt(CenterPt.Y + (PictruePt.Y) / Rate - bd / 2))
                ' This is the horizontal dimension for cc, sharing the origin tick with aa.
                g.DrawLine(Pens.White, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20)
                g.DrawLine(Pens.White, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, cc + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                g.DrawLine(Pens.White, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                If p1h <> 0 Then g.DrawString(CStr(p1h), fo, Brushes.LawnGreen, CInt(cc / 2 + CenterPt.X - (PictruePt.X) / Rate), CInt(CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 30))


                ' This is the vertical dimension for dd, sharing the bottom tick with bd.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate - dd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate - dd, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate - dd)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate)
                If q1h <> 0 Then g.DrawString(CStr(q1h), fo, Brushes.LawnGreen, CInt(Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20), CInt(CenterPt.Y + (PictruePt.Y) / Rate - dd / 2))


                ' The third horizontal dimension, for dd1p, overlaps aa and cc whenever they share
                ' a sign.
                g.DrawLine(Pens.White, dd1p + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 20)
                g.DrawLine(Pens.White, dd1p + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, dd1p + CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                g.DrawLine(Pens.White, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 15, CenterPt.X - (PictruePt.X) / Rate, CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 25)
                If p1p <> 0 Then g.DrawString(CStr(p1p), fo, Brushes.LawnGreen, CInt(dd1p / 2 + CenterPt.X - (PictruePt.X) / Rate), CInt(CenterPt.Y - (PictruePt.Y) / Rate + Ysmall / Rate - 30))


                ' The third vertical dimension, for cdv, is labelled halfway up at cdv/2 when its
                ' magnitude is nonzero.
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate - cdv, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20, CenterPt.Y + (PictruePt.Y) / Rate)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate - cdv, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate - cdv)
                g.DrawLine(Pens.White, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 15, CenterPt.Y + (PictruePt.Y) / Rate, Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 25, CenterPt.Y + (PictruePt.Y) / Rate)
                If q1p <> 0 Then g.DrawString(CStr(q1p), fo, Brushes.LawnGreen, CInt(Xbig / Rate + CenterPt.X - (PictruePt.X) / Rate + 20), CInt(CenterPt.Y + (PictruePt.Y) / Rate - cdv / 2))
                ' The font is released once per arc row.
                fo.Dispose()

            End If

        Next
        ' Once all rows are drawn, a 2-pixel circle marks the screen position of the origin, at
        ' CenterPt.X - PictruePt.X/Rate and CenterPt.Y + PictruePt.Y/Rate.
        g.DrawArc(Pens.Yellow, CenterPt.X - (PictruePt.X) / Rate - 1, CenterPt.Y + (PictruePt.Y) / Rate - 1, 2, 2, 0, 360)
        ' Disposing g here means no later drawing can use this Graphics. A new one has to be
        ' assigned to g before ZDY or any other drawing runs again.
        g.Dispose()
    End Sub
End Class
