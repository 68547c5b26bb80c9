' Computes the drawing extent of a user-defined graphic from its stored points, so the graphic can
' be shown scaled inside a panel. GetPictrueSize reads each element row of the graphic and
' resolves its three point coordinates through a parameter table. It takes a box around each
' element, using the full circle through the three points when the element is an arc. It then
' merges the boxes into one that always contains the origin. From that box it sets the class's
' shared fields: the box limits, its center and size, the arc fields and the scale Rate,
' refreshing the panel only after all of them are set.
Imports SqlDB
Imports CadLib
Partial Public Class LibGraphyClass

    Private Sub GetPictrueSize(ByVal graphyid As Int32, ByVal pnlshow As Windows.Forms.Panel)
        '这个函数目的是为了计算出Xsmall,Xbig,Ysmall,Ybig,PictruePt,ZDYlength,ZDYwidth,Sangle,Eangle,Ori,R,Rate,
        'PictruePt   //代表画矩形的中心点坐标
        'ZDYlength   //代表画矩形时，宽度
        'ZDYwidth    //代表画矩形时，高度
        'Rate        不管画什么东西 图元图 还不是ZDY图都要用到 在画图的时候 矩形长度宽度和画的时候也要方法矩形的时候都要比例变化
        'Sangle      //代表画弧的时候起始的角度
        'Eangle      //代表画弧的时候终止的角度
        'Ori         //代表画弧时外接矩形的中心点
        'R           //代表画弧时候 矩形的宽度和高度的一半
        Dim i As Integer
        Dim iCol As Integer = Nothing
        Dim Ds As DataSet = Nothing
        Dim Ds1 As DataSet

        '查找出定义的图元里所有的点
        '先计算数组数量
        Dim west, east As Int32()
        Dim south, north As Int32()

        ' Each row is one element of the graphic: column isline picks line or arc, and x1 to y3
        ' are not coordinates but signed parameter ids that are resolved inside the loop.
        Dim sql As String = "select isline,x1,y1, x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)

        ' Any failed query or empty result here leaves every size field as it was and skips the
        ' panel refresh.
        If g_db.QueryInterfacePara(sql, Ds) = False Then Exit Sub
        If Ds.Tables(0).Rows.Count = 0 Then Exit Sub


        Ds1 = Nothing
        ' The row count sizes the bound arrays and drives both the element loop and the merge
        ' loops below.
        sql = "select count(*) from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sql, Ds1) = False Then Exit Sub
        If Ds1.Tables(0).Rows.Count = 0 Then Exit Sub

        iCol = CInt(Ds1.Tables(0).Rows(0).Item(0))
        ' ReDim takes an upper bound, so each array gets iCol + 1 slots, and only slots 0 to iCol
        ' - 1 are filled.
        ReDim west(iCol), east(iCol)
        ReDim south(iCol), north(iCol)
        For i = 0 To iCol - 1

            Dim Ds2, Ds3, Ds4, Ds5, Ds6, Ds7 As DataSet
            Ds2 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            ' The absolute id is looked up, and the sign of the stored id only chooses the sign of
            ' the result; for example x1 stored as -3, with parameter 3 valued 10, gives x1 = -10.
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("x1"))))
            If g_db.QueryInterfacePara(sql, Ds2) = False Then Exit Sub
            ' A zero id means the coordinate is 0, so an empty lookup is accepted only in that
            ' case; a nonzero id with no parameter row ends the method with nothing set.
            If CInt(Ds.Tables(0).Rows(i).Item("x1")) <> 0 AndAlso Ds2.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim x1 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("x1")) < 0 Then
                x1 = -CInt(Ds2.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("x1")) > 0 Then
                x1 = CInt(Ds2.Tables(0).Rows(0).Item(0))
            Else
                x1 = 0
            End If


            Ds3 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("x2"))))
            If g_db.QueryInterfacePara(sql, Ds3) = False Then Exit Sub
            If CInt(Ds.Tables(0).Rows(i).Item("x2")) <> 0 AndAlso Ds3.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim x2 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("x2")) < 0 Then
                x2 = -CInt(Ds3.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("x2")) > 0 Then
                x2 = CInt(Ds3.Tables(0).Rows(0).Item(0))
            Else
                x2 = 0
            End If

            Ds4 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("x3"))))
            If g_db.QueryInterfacePara(sql, Ds4) = False Then Exit Sub
            If CInt(Ds.Tables(0).Rows(i).Item("x3")) <> 0 AndAlso Ds4.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim x3 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("x3")) < 0 Then
                x3 = -CInt(Ds4.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("x3")) > 0 Then
                x3 = CInt(Ds4.Tables(0).Rows(0).Item(0))
            Else
                x3 = 0
            End If

            Ds5 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("y1"))))
            If g_db.QueryInterfacePara(sql, Ds5) = False Then Exit Sub
            If CInt(Ds.Tables(0).Rows(i).Item("y1")) <> 0 AndAlso Ds5.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim y1 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("y1")) < 0 Then
                y1 = -CInt(Ds5.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("y1")) > 0 Then
                y1 = CInt(Ds5.Tables(0).Rows(0).Item(0))
            Else
                y1 = 0
            End If

            Ds6 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("y2"))))
            If g_db.QueryInterfacePara(sql, Ds6) = False Then Exit Sub
            If CInt(Ds.Tables(0).Rows(i).Item("y2")) <> 0 AndAlso Ds6.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim y2 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("y2")) < 0 Then
                y2 = -CInt(Ds6.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("y2")) > 0 Then
                y2 = CInt(Ds6.Tables(0).Rows(0).Item(0))
            Else
                y2 = 0
            End If

            Ds7 = Nothing
            sql = "select value from pub_cpt_graphy_param where pid=? and id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            g_db.SqlParameters.Add(Math.Abs(CInt(Ds.Tables(0).Rows(i).Item("y3"))))
            If g_db.QueryInterfacePara(sql, Ds7) = False Then Exit Sub
            If CInt(Ds.Tables(0).Rows(i).Item("y3")) <> 0 AndAlso Ds7.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim y3 As Integer
            If CInt(Ds.Tables(0).Rows(i).Item("y3")) < 0 Then
                y3 = -CInt(Ds7.Tables(0).Rows(0).Item(0))
            ElseIf CInt(Ds.Tables(0).Rows(i).Item("y3")) > 0 Then
                y3 = CInt(Ds7.Tables(0).Rows(0).Item(0))
            Else
                y3 = 0
            End If

            '得到最大和最小 X Y的值
            If x1 < x2 Then
                west(i) = x1
                east(i) = x2
            Else
                west(i) = x2
                east(i) = x1
            End If

            If west(i) > x3 Then
                west(i) = x3
            End If
            If east(i) < x3 Then
                east(i) = x3
            End If

            If y1 < y2 Then
                south(i) = y1
                north(i) = y2
            Else
                south(i) = y2
                north(i) = y1
            End If

            If south(i) > y3 Then
                south(i) = y3
            End If

            If north(i) < y3 Then
                north(i) = y3
            End If

            ' Column 0 is isline; any value other than 1 treats the three points as lying on an
            ' arc.
            If CInt(Ds.Tables(0).Rows(i).Item(0)) <> 1 Then
                Dim center As New CadLib.PointDouble
                Dim radius As Double = 0, startangle As Double = 0, sweepangle As Double = 0
                Dim p1, p2, p3 As CadLib.PointDouble
                p1 = New CadLib.PointDouble(x1, y1)
                p2 = New CadLib.PointDouble(x2, y2)
                p3 = New CadLib.PointDouble(x3, y3)
                ' ThreeEnsureCircle fits the circle through the three points, and if it fails the
                ' method ends before any size field is set.
                If ComponentMath.ThreeEnsureCircle(p1, p2, p3, center, radius, startangle, sweepangle) = True Then
                    ' Ori, R, Sangle and Eangle are class fields, so with several arcs they end up
                    ' holding the values of the last arc in row order.
                    Ori = center
                    R = radius
                    Sangle = startangle
                    Eangle = sweepangle

                    ' The box is widened to the whole circle rather than only the swept part;
                    ' center (2,3) with radius 5 gives west -3, east 7, south -2 and north 8.
                    east(i) = CType(Ori.X + R, Integer)
                    west(i) = CType(Ori.X - R, Integer)
                    north(i) = CType(Ori.Y + R, Integer)
                    south(i) = CType(Ori.Y - R, Integer)
                Else
                    Exit Sub
                End If
            End If

        Next
        ' Element 0 seeds the limits, and the loop scans the remaining elements for the overall
        ' minimum and maximum.
        Xsmall = west(0)
        Xbig = east(0)
        For i = 1 To CInt(Ds1.Tables(0).Rows(0).Item(0)) - 1
            If Xsmall > west(i) Then
                Xsmall = west(i)
            End If
            If Xbig < east(i) Then
                Xbig = east(i)
            End If

        Next
        ' Clamping keeps the origin inside the box; if every x lies in 5 to 20, Xsmall becomes 0
        ' while Xbig stays 20, so ZDYlength is 20 and the center X is 10.
        If Xbig < 0 Then
            Xbig = 0
        End If
        If Xsmall > 0 Then
            Xsmall = 0
        End If


        ' The Y limits are merged and clamped the same way as X.
        Ysmall = south(0)
        Ybig = north(0)
        For i = 1 To CInt(Ds1.Tables(0).Rows(0).Item(0)) - 1
            If Ysmall > south(i) Then
                Ysmall = south(i)
            End If
            If Ybig < north(i) Then
                Ybig = north(i)
            End If

        Next

        If Ybig < 0 Then
            Ybig = 0
        End If
        If Ysmall > 0 Then
            Ysmall = 0
        End If
        ' The center and size of the merged box become the rectangle used for drawing, per the
        ' field notes at the top of the method.
        PictruePt.X = (Xbig + Xsmall) / 2
        PictruePt.Y = (Ybig + Ysmall) / 2
        ZDYlength = Xbig - Xsmall
        ZDYwidth = Ybig - Ysmall

        Dim Vall As Single = 0
        ' Rate is the larger of the two ratios of graphic size to two thirds of the panel size, so
        ' the graphic fits in both directions; ZDYlength 300 in a 600-wide panel gives 0.75, and
        ' ZDYwidth 100 in a 300-high panel gives 0.5, so Rate is 0.75.
        Rate = CSng(ZDYlength / (pnlshow.Width * 2 / 3))
        Vall = ZDYwidth / (pnlshow.Height * 2 / 3)
        If Vall > Rate Then
            Rate = Vall
        End If
        ' Refresh comes last, so any repaint it triggers sees the finished values.
        pnlshow.Refresh()

    End Sub
End Class
