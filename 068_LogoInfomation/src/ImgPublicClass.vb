' Draws a component's centerline drawing, loaded from database tables, into a bitmap, and places
' editable value boxes or drawn value labels at its annotation points. GetBitMapInfo loads the
' shared part and the differing part of the drawing, merges their bounding frames with the
' annotation points, and derives one scale rate. DrawBitMap then centres the drawing on the frame
' midpoint. It draws the shared part in black and the differing part in green with end ticks.
' TransPoint maps every model point to pixels with that same rate and centre, so captions and
' labels line up with the shapes. The text box handlers share the static preValue and textValue,
' so the restore logic in TextLeave depends on TextEnter having run for the same box.
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports SqlDbOperating.SqlPublicModule

Public Class ImgPublicClass
    ''' <summary>
    ''' Set to the parent's control collection by TextKeyDown on Enter or Tab, and reset to Nothing
    ''' by the second Drawcaption overload.
    ''' </summary>
    Public Shared pnl As Control.ControlCollection
    ''' <summary>
    ''' Base layer number; Editgjccline writes the differing part into layer fno + 1, which is 81.
    ''' </summary>
    Private Shared fno As Integer = 80
    ''' <summary>
    ''' Last accepted text of a value box. TextEnter sets it to the text on entry, TextLeave
    ''' restores it when input is rejected, and TextLeave stores it again when input is accepted.
    ''' </summary>
    Public Shared preValue As String = ""
    ''' <summary>
    ''' Text captured on Click or Enter, before any editing.
    ''' </summary>
    Private Shared textValue As String = ""
    ''' <summary>
    ''' Same drawing steps as DrawBitMap, but only the annotation points come back, through ps;
    ''' names, rate and origin stay local.
    ''' </summary>
    Public Shared Sub DrawBitMap1(ByVal id As String, ByVal isEdit As Boolean, ByRef bmp As Bitmap, ByRef ps As PointDouble())

        Dim LineObj As LineShape() = Nothing
        Dim ArcObj As ArcShape() = Nothing

        Dim LineObj1 As LineShape() = Nothing
        Dim ArcObj1 As ArcShape() = Nothing

        Dim mbr As CadLib.MBRVar = New MBRVar
        Dim names() As String = Nothing
        Dim values() As String = Nothing
        Dim rate As Double = 1

        ' Fills mbr with the merged model frame and rate with model units per pixel; the four
        ' shape arrays come back Nothing when the tables hold no rows of that kind.
        GetBitMapInfo(id, isEdit, bmp.Width, bmp.Height, mbr, LineObj, LineObj1, ArcObj, ArcObj1, ps, names, rate)

        Dim orgPt As CadLib.PointDouble
        ' The frame midpoint becomes the origin that TransPoint puts at the bitmap centre.
        orgPt.X = (mbr.XMax + mbr.XMin) / 2
        orgPt.Y = (mbr.YMax + mbr.YMin) / 2

        Dim g As Graphics = Graphics.FromImage(bmp)
        ' The shared part is drawn first, so the green differing part and its ticks land on top
        ' where they overlap.
        DrawgjGraphy(g, LineObj, ArcObj, rate, orgPt, bmp)
        Drawgjccline(g, LineObj1, ArcObj1, rate, orgPt, bmp)
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Places a value box at annotation point pt. A value that converts to zero shows the caption
    ''' instead, so "0" shows the caption and "12.5" shows "12.5". value must be convertible by
    ''' CDbl.
    ''' </summary>
    Public Shared Sub Drawcaption(ByVal pt As PointDouble, ByVal cation As String, ByVal rate As Double, ByVal origPt As CadLib.PointDouble, ByVal value As String, ByVal bmp As Bitmap, ByVal i As Integer, ByRef pnlbmp As Panel)

        pt = TransPoint(pt, origPt, rate, bmp)

        Dim txt As New TextBox
        txt.Location = PointDblToPoint(pt)
        If CDbl(value) = 0 Then
            txt.Text = cation
        Else
            txt.Text = value
        End If
        txt.Name = cation
        ' The Tag holds the caption and the index joined by "~". TextLeave reads the part before
        ' "~" to recognise an untouched caption. TextKeyDown adds one to the part after it and
        ' uses the result as a position in Parent.Controls.
        txt.Tag = cation & "~" & i.ToString
        txt.TabStop = False
        ' Starting size only; TextChange resizes the box as soon as its text changes.
        txt.Height = 17
        txt.Width = 45
        txt.TextAlign = HorizontalAlignment.Center

        txt.BorderStyle = BorderStyle.FixedSingle
        txt.BackColor = Color.White
        txt.ForeColor = Color.Black

        pnlbmp.Controls.Add(txt)
        ' Cleared so a box does not inherit the previous box's accepted value before it is
        ' entered.
        preValue = ""
        AddHandler txt.KeyDown, AddressOf TextKeyDown
        AddHandler txt.Leave, AddressOf TextLeave
        AddHandler txt.Enter, AddressOf TextEnter
        AddHandler txt.Click, AddressOf TextClick
        AddHandler txt.TextChanged, AddressOf TextChange
    End Sub
    ''' <summary>
    ''' Caption-only overload: the box always starts with the caption text, and i is read for the
    ''' Tag but never changed.
    ''' </summary>
    Public Shared Sub Drawcaption(ByVal pt As PointDouble, ByVal cation As String, ByVal rate As Double, ByVal origPt As CadLib.PointDouble, ByVal bmp As Bitmap, ByRef pnlbmp As Panel, ByRef i As Integer)
        pnl = Nothing
        pt = TransPoint(pt, origPt, rate, bmp)

        Dim txt As New TextBox
        txt.Location = PointDblToPoint(pt)
        txt.Text = cation
        txt.Name = cation
        txt.Tag = cation & "~" & i.ToString
        txt.TabStop = False
        txt.Height = 17
        txt.Width = 45
        txt.TextAlign = HorizontalAlignment.Center

        txt.BorderStyle = BorderStyle.FixedSingle
        txt.BackColor = Color.White
        txt.ForeColor = Color.Black


        pnlbmp.Controls.Add(txt)
        AddHandler txt.KeyDown, AddressOf TextKeyDown
        AddHandler txt.Leave, AddressOf TextLeave
        AddHandler txt.Enter, AddressOf TextEnter
        AddHandler txt.Click, AddressOf TextClick
        AddHandler txt.TextChanged, AddressOf TextChange
    End Sub
    Public Shared Sub TextChange(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Width grows by 6 pixels per character plus one spare: "12.5" gives (4 + 1) * 6 = 30
        ' pixels wide, and the height is fixed at 14.
        CType(sender, TextBox).Size = New Size((CType(sender, TextBox).Text.Length + 1) * 6, 14)
    End Sub
    Public Shared Sub TextClick(ByVal sender As Object, ByVal e As System.EventArgs)
        textValue = CType(sender, TextBox).Text
        CType(sender, TextBox).BackColor = Color.FromKnownColor(KnownColor.Highlight)
        CType(sender, TextBox).ForeColor = Color.Black
        ' Text that IsNumeric rejects, such as a caption placeholder, is fully selected so the
        ' first keystroke replaces it.
        If IsNumeric(textValue) = False Then CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
    End Sub
    ''' <summary>
    ''' Checks the text when focus leaves. The pattern accepts unsigned numbers without leading
    ''' zeros: "12", "0", "0.5" and "12." pass, while "012", "-3", ".5" and "0.0" fail.
    ''' </summary>
    Public Shared Sub TextLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As TextBox = sender
        txt.BackColor = Color.White
        If txt.Text Is Nothing = False OrElse txt.Text <> "" Then
            If System.Text.RegularExpressions.Regex.IsMatch(txt.Text, "^(([1-9]\d*\.\d*|0\.\d*[1-9]\d*)|([1-9]\d*|0))$") = False Then

                ' Text equal to the caption is an untouched placeholder and is kept without a
                ' message; any other rejected text is replaced by preValue.
                If txt.Tag.ToString.Split("~")(0) = txt.Text Then
                    txt.Text = txt.Tag.ToString.Split("~")(0)
                Else
                    MsgBox("输入数值不合法，请重新输入!", 0, "提示")
                    txt.Text = preValue
                End If
                Exit Sub
            End If
            ' The upper bound is inclusive: 100000 passes, while 100000.5 is reverted to preValue
            ' with a range message.
            If CDbl(txt.Text) > 100000 Then
                txt.Text = preValue
                MsgBox("输入参数不正确，请输入（0，100000】范围内的数字", 0, "提示")
                Exit Sub
            End If
        End If
        ' Only text that passes both checks, or an empty or caption text, reaches here and becomes
        ' the new restore value.
        preValue = txt.Text

    End Sub
    ''' <summary>
    ''' Uses the same pattern as TextLeave rather than IsNumeric, so text such as "012" is also
    ''' fully selected on entry, even though TextClick would not select it.
    ''' </summary>
    Public Shared Sub TextEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        textValue = CType(sender, TextBox).Text
        CType(sender, TextBox).BackColor = Color.FromKnownColor(KnownColor.Highlight)
        CType(sender, TextBox).ForeColor = Color.Black
        ' Placeholders are fully selected. The text on entry becomes the restore value for TextLeave.
        If System.Text.RegularExpressions.Regex.IsMatch(textValue, "^(([1-9]\d*\.\d*|0\.\d*[1-9]\d*)|([1-9]\d*|0))$") = False Then
            CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
        End If
        preValue = CType(sender, TextBox).Text
    End Sub
    ''' <summary>
    ''' Enter or Tab moves focus to the next box by Tag index and wraps to the first control. With 3
    ''' controls, a box tagged "w~2" gives i = 3, which is not below 3, so Controls(0) is selected.
    ''' </summary>
    Public Shared Sub TextKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            Dim sum As Integer = CType(sender, TextBox).Parent.Controls.Count

            ' A lone box has nowhere to move, so focus goes to the parent, which must be a Panel
            ' for the cast to succeed.
            If sum = 1 Then
                CType(CType(sender, TextBox).Parent, Panel).Focus()
                Exit Sub
            End If
            ' The Tag must contain "~" followed by an integer; otherwise Split or CInt fails here.
            Dim i As Integer = CInt(CType(sender, TextBox).Tag.ToString.Split("~")(1)) + 1
            pnl = CType(sender, TextBox).Parent.Controls
            If i < sum Then
                CType(sender, TextBox).Parent.Controls(i).Select()
            Else
                CType(sender, TextBox).Parent.Controls(0).Select()
            End If

        End If
    End Sub
    '---------------获取中心线中心方向附加信息
    Private Shared Sub Getpub_cpt_ZDYgjblname(ByVal pid As String, ByRef ps As PointDouble(), ByRef names As String(), ByRef values As String())
        ' Loads the annotation points, names and values of the first component whose name or bz
        ' equals pid. Each row grows the three arrays by one. If ps arrives non-empty, rows are
        ' appended after its entries, and names and values must then be arrays of the same length.
        Dim pubblysql As String = "select * from pub_cpt_ZDYgjblname " &
                              " where pid in (select top(1) id from pub_cpt_zdygjname where name=? or bz=?)"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        ' The placeholders are positional, so pid is added twice to fill both name=? and bz=?.
        g_db.SqlParameters.Add(pid)

        g_db.QueryInterfacePara(pubblysql, ds)

        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim name As String = ds.Tables(0).Rows(i).Item("name")

            ' CInt rounds the stored coordinates to whole numbers, with halves going to the
            ' nearest even value, before they become model points.
            Dim p As PointDouble = New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x")), CInt(ds.Tables(0).Rows(i).Item("y")))
            Dim value As String = ds.Tables(0).Rows(i).Item("value")

            If ps Is Nothing Then
                ReDim ps(0)
                ReDim names(0)
                ReDim values(0)
            Else
                ReDim Preserve ps(ps.Length)
                ReDim Preserve names(names.Length)
                ReDim Preserve values(values.Length)
            End If
            ps(ps.Length - 1) = p
            names(names.Length - 1) = name
            values(values.Length - 1) = value
        Next
    End Sub

    ''' <summary>
    ''' Collects two points per shape, the line end points and each arc's start and end points, and
    ''' passes them to GetMbrValue. Points along an arc's curve between its ends are not added.
    ''' </summary>
    Private Shared Sub GetRectArea(ByVal Lineobjs As LineShape(), ByVal ArcObjs As ArcShape(), ByRef mbr As MBRVar)
        Dim pts As PointDouble() = Nothing
        If Not Lineobjs Is Nothing Then
            For i = 0 To Lineobjs.Length - 1
                If pts Is Nothing Then
                    ReDim pts(1)
                Else
                    ReDim Preserve pts(pts.Length + 1)
                End If
                pts(pts.Length - 2) = Lineobjs(i).Pt1
                pts(pts.Length - 1) = Lineobjs(i).pt2
            Next
        End If

        If Not ArcObjs Is Nothing Then
            For i = 0 To ArcObjs.Length - 1
                If pts Is Nothing Then
                    ReDim pts(1)
                Else
                    ReDim Preserve pts(pts.Length + 1)
                End If
                pts(pts.Length - 2) = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                pts(pts.Length - 1) = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).EndAngle, ArcObjs(i).Radius)
            Next
        End If

        ' With no shapes, mbr is left exactly as passed in; GetBitMapInfo relies on this when one
        ' part is empty.
        If pts Is Nothing Then Exit Sub
        LayerObjectClass.GetMbrValue(pts, mbr)
    End Sub
    ''' <summary>
    ''' Maps a model point to bitmap pixels, with Y flipped because model Y grows upward. With rate
    ''' 2, origin (100,50), a 400x300 bitmap and point (120,40): X = 20/2 + 200 = 210 and Y =
    ''' -(-10/2) + 150 = 155.
    ''' </summary>
    Public Shared Function TransPoint(ByVal RealPt As CadLib.PointDouble, ByVal OrigPt As CadLib.PointDouble, ByVal Rate As Double, ByVal bmp As Bitmap) As CadLib.PointDouble

        TransPoint.X = CSng(((RealPt.X - OrigPt.X) / Rate) + bmp.Width / 2)
        TransPoint.Y = CSng(-((RealPt.Y - OrigPt.Y) / Rate) + bmp.Height / 2)
    End Function
    ''' <summary>
    ''' Draws the differing part in green. Each line gets perpendicular ticks 20 model units to each
    ''' side of both ends, which scale with rate. Each arc gets radial ticks 5 pixels inside and
    ''' outside both ends, computed after the transform, so their size does not scale.
    ''' </summary>
    Private Shared Sub Drawgjccline(ByVal g As Graphics, ByVal lineObjs As LineShape(), ByVal arcObjs As ArcShape(), ByVal rate As Double, ByVal origPt As CadLib.PointDouble, ByRef bmp As Bitmap)
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                Dim pt1 As CadLib.PointDouble = lineObjs(i).Pt1
                Dim pt2 As CadLib.PointDouble = lineObjs(i).pt2
                Dim angle As Double = GetLineAngle(pt1, pt2)
                Dim pt1ext As CadLib.PointDouble = GetExtendPt(pt1, angle + 90, 20)
                Dim pt2ext As CadLib.PointDouble = GetExtendPt(pt1, angle - 90, 20)

                Dim ptt1ext As CadLib.PointDouble = GetExtendPt(pt2, angle + 90, 20)
                Dim ptt2ext As CadLib.PointDouble = GetExtendPt(pt2, angle - 90, 20)

                pt1 = TransPoint(pt1, origPt, rate, bmp)
                pt2 = TransPoint(pt2, origPt, rate, bmp)
                g.DrawLine(Pens.Green, PointDblToPointF(pt1), PointDblToPointF(pt2))

                pt1ext = TransPoint(pt1ext, origPt, rate, bmp)
                pt2ext = TransPoint(pt2ext, origPt, rate, bmp)
                g.DrawLine(Pens.Green, PointDblToPointF(pt1ext), PointDblToPointF(pt2ext))


                ptt1ext = TransPoint(ptt1ext, origPt, rate, bmp)
                ptt2ext = TransPoint(ptt2ext, origPt, rate, bmp)
                g.DrawLine(Pens.Green, PointDblToPointF(ptt1ext), PointDblToPointF(ptt2ext))
            Next
        End If

        If Not arcObjs Is Nothing Then
            For i = 0 To arcObjs.Length - 1
                Dim pt As CadLib.PointDouble = arcObjs(i).OriginPt
                Dim ptOnCir As CadLib.PointDouble = GetExtendPt(pt, arcObjs(i).StartAngle, arcObjs(i).Radius)
                pt = TransPoint(pt, origPt, rate, bmp)
                ptOnCir = TransPoint(ptOnCir, origPt, rate, bmp)
                ' The pixel radius is the distance between the transformed centre and the
                ' transformed start point, which equals the model radius divided by rate.
                Dim radius As Double = CalcDistance(pt, ptOnCir)
                Dim rect As RectangleF = Nothing
                rect.X = CSng(pt.X - radius)
                rect.Y = CSng(pt.Y - radius)
                rect.Width = CSng(radius * 2)
                rect.Height = CSng(radius * 2)
                ' A near-zero radius skips this arc and its ticks.
                If radius < 0.001 Then Continue For
                ' Because Y is flipped, the start angle is mirrored to 360 - StartAngle and the
                ' sweep is negated. An arc from 30 to 120 starts at 330 and sweeps -90.
                g.DrawArc(Pens.Green, rect, 360 - CSng(arcObjs(i).StartAngle), -CSng(arcObjs(i).EndAngle - arcObjs(i).StartAngle))

                ' 360 - angle mirrors the arc angle into screen space, matching the DrawArc call
                ' above, so the ticks sit on the drawn arc ends.
                Dim stP1 As CadLib.PointDouble = GetExtendPt(pt, 360 - arcObjs(i).StartAngle, radius - 5)
                Dim edP1 As CadLib.PointDouble = GetExtendPt(pt, 360 - arcObjs(i).StartAngle, radius + 5)

                g.DrawLine(Pens.Green, PointDblToPointF(stP1), PointDblToPointF(edP1))

                stP1 = GetExtendPt(pt, 360 - arcObjs(i).EndAngle, radius - 5)
                edP1 = GetExtendPt(pt, 360 - arcObjs(i).EndAngle, radius + 5)

                g.DrawLine(Pens.Green, PointDblToPointF(stP1), PointDblToPointF(edP1))
            Next
        End If


    End Sub

    ''' <summary>
    ''' Loads the differing part. Rows with isline 0 become arcs through three points, rows with
    ''' isline 1 become lines, and other isline values are skipped. Both outputs are reset first, so
    ''' no rows of a kind yields Nothing.
    ''' </summary>
    Private Shared Sub Getpub_cpt_ZDYgjccline(ByVal pid As String, ByVal isEdit As Boolean, ByRef lineObjs As LineShape(), ByRef arcObjs As ArcShape())
        Dim pubblysql As String = "select * from pub_cpt_ZDYgjccline " &
                              " where pid in (select top(1) id from pub_cpt_zdygjname where name=? or bz=?)"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pid)

        g_db.QueryInterfacePara(pubblysql, ds)
        lineObjs = Nothing
        arcObjs = Nothing
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim isline As Integer = CInt(ds.Tables(0).Rows(i).Item("isline"))
            If isline = 0 Then
                Dim pt1 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x1")), CInt(ds.Tables(0).Rows(i).Item("y1")))
                Dim pt2 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x2")), CInt(ds.Tables(0).Rows(i).Item("y2")))
                Dim pt3 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x3")), CInt(ds.Tables(0).Rows(i).Item("y3")))

                Dim arcobj As ArcShape = Nothing
                ' arcobj's centre, radius and start and end angles come from the circle through
                ' the three stored points.
                GraphicsMathLib.ComponentMath.ThreeEnsureCircle(pt1, pt2, pt3, arcobj.OriginPt, arcobj.Radius, _
                                            arcobj.StartAngle, arcobj.EndAngle)
                If arcObjs Is Nothing Then
                    ReDim arcObjs(0)
                Else
                    ReDim Preserve arcObjs(arcObjs.Length)

                End If
                arcObjs(arcObjs.Length - 1) = arcobj
            ElseIf isline = 1 Then
                Dim lineobj As LineShape = Nothing
                lineobj.Pt1 = New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x1")), CInt(ds.Tables(0).Rows(i).Item("y1")))
                lineobj.pt2 = New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x2")), CInt(ds.Tables(0).Rows(i).Item("y2")))

                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1) = lineobj
            End If


        Next

        '----将管线位置、管径引出线编辑到中心线上---
        If isEdit = True Then
            ' In edit mode the same shapes, in model units, are also written into the CAD layer.
            Editgjccline(lineObjs, arcObjs)

        End If

    End Sub
    ''' <summary>
    ''' Writes each differing shape into layer fno + 1 as one union block. A line becomes the line
    ''' plus two perpendicular 40-unit ticks. An arc becomes two radial ticks from radius - 20 to
    ''' radius + 20 plus the arc itself. Each AddUnion call takes a new id from NextVal.
    ''' </summary>
    Private Shared Sub Editgjccline(ByVal lineObjs As LineShape(), ByVal arcObjs As ArcShape())
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                Dim pt1 As CadLib.PointDouble = lineObjs(i).Pt1
                Dim pt2 As CadLib.PointDouble = lineObjs(i).pt2
                Dim angle As Double = GetLineAngle(pt1, pt2)
                Dim pt1ext As CadLib.PointDouble = GetExtendPt(pt1, angle + 90, 20)
                Dim pt2ext As CadLib.PointDouble = GetExtendPt(pt1, angle - 90, 20)

                Dim ptt1ext As CadLib.PointDouble = GetExtendPt(pt2, angle + 90, 20)
                Dim ptt2ext As CadLib.PointDouble = GetExtendPt(pt2, angle - 90, 20)

                Dim coll As Collection
                coll = New Collection
                coll.Add(LayerObjectClass.ConstructGraphy(pt1, pt2))
                coll.Add(LayerObjectClass.ConstructGraphy(pt1ext, pt2ext))
                coll.Add(LayerObjectClass.ConstructGraphy(ptt1ext, ptt2ext))
                AddUnion(fno + 1, coll)
            Next
        End If

        If Not arcObjs Is Nothing Then
            For i = 0 To arcObjs.Length - 1
                Dim pt As CadLib.PointDouble = arcObjs(i).OriginPt
                Dim radius As Double = arcObjs(i).Radius
                Dim stangle As Double = arcObjs(i).StartAngle
                Dim edangle As Double = arcObjs(i).EndAngle

                Dim pt2ext(1) As CadLib.PointDouble
                pt2ext(0) = GetExtendPt(pt, stangle, radius - 20)
                pt2ext(1) = GetExtendPt(pt, stangle, radius + 20)

                Dim coll As Collection
                coll = New Collection
                coll.Add(LayerObjectClass.ConstructGraphy(pt2ext(0), pt2ext(1)))

                pt2ext(0) = GetExtendPt(pt, edangle, radius - 20)
                pt2ext(1) = GetExtendPt(pt, edangle, radius + 20)


                coll.Add(LayerObjectClass.ConstructGraphy(pt2ext(0), pt2ext(1)))
                coll.Add(LayerObjectClass.ConstructGraphy(pt, radius, stangle, edangle))
                AddUnion(fno + 1, coll)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads cpt_fid from the first row of prj_project, adds one, and writes it back. For a stored
    ''' 41 it returns 42 and stores 42. It returns -1 if either the read or the update fails.
    ''' </summary>
    Public Shared Function NextVal() As Integer
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select cpt_fid from prj_project", ds, "查询构件ID出错") = False Then

            NextVal = -1
        Else

            NextVal = CInt(ds.Tables(0).Rows(0)(0)) + 1
            ' Parameters were cleared before the read, so the update sees only this one value; the
            ' update has no WHERE clause, so every row of prj_project receives it.
            g_db.SqlParameters.Add(NextVal)
            If g_db.ExecSQLPara("update prj_project set cpt_fid=?", True, "更新构件ID出错", CommandType.Text) = False Then
                NextVal = -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Requests an id even when Objs is empty, but appends the block only when Objs has items; the
    ''' block is returned in both cases. The parameter fno hides the shared field of the same name.
    ''' </summary>
    Public Shared Function AddUnion(ByVal fno As Integer, ByVal Objs As Collection) As CadLib.UnionBlock
        Dim fdd As New CadLib.GraphyRec
        fdd.fid = NextVal()
        AddUnion = New CadLib.UnionBlock
        If Objs Is Nothing = False AndAlso Objs.Count > 0 Then
            AddUnion.PenCode = 1
            AddUnion.data = Objs
            CadObj.AppendObject(fno, AddUnion, fdd)
        End If
    End Function

    ''' <summary>
    ''' Same loading rules as Getpub_cpt_ZDYgjccline, applied to the shared part and without the
    ''' edit step.
    ''' </summary>
    Private Shared Sub Getpub_cpt_ZDYgjgraphy(ByVal pid As String, ByRef lineObjs As LineShape(), ByRef arcObjs As ArcShape())
        Dim pubblysql As String = "select * from pub_cpt_ZDYgjgraphy " &
                              " where pid in (select top(1) id from pub_cpt_zdygjname where name=? or bz=?)"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pid)

        g_db.QueryInterfacePara(pubblysql, ds)
        lineObjs = Nothing
        arcObjs = Nothing

        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim isline As Integer = CInt(ds.Tables(0).Rows(i).Item("isline"))
            If isline = 0 Then
                Dim pt1 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x1")), CInt(ds.Tables(0).Rows(i).Item("y1")))
                Dim pt2 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x2")), CInt(ds.Tables(0).Rows(i).Item("y2")))
                Dim pt3 As New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x3")), CInt(ds.Tables(0).Rows(i).Item("y3")))

                Dim arcobj As ArcShape = Nothing
                GraphicsMathLib.ComponentMath.ThreeEnsureCircle(pt1, pt2, pt3, arcobj.OriginPt, arcobj.Radius, _
                                            arcobj.StartAngle, arcobj.EndAngle)
                If arcObjs Is Nothing Then
                    ReDim arcObjs(0)
                Else
                    ReDim Preserve arcObjs(arcObjs.Length)

                End If
                arcObjs(arcObjs.Length - 1) = arcobj
            ElseIf isline = 1 Then
                Dim lineobj As LineShape = Nothing
                lineobj.Pt1 = New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x1")), CInt(ds.Tables(0).Rows(i).Item("y1")))
                lineobj.pt2 = New PointDouble(CInt(ds.Tables(0).Rows(i).Item("x2")), CInt(ds.Tables(0).Rows(i).Item("y2")))

                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If
                lineObjs(lineObjs.Length - 1) = lineobj
            End If


        Next

    End Sub
    ''' <summary>
    ''' Draws the shared part in black with the same transform and arc angle mirroring as
    ''' Drawgjccline, but without ticks.
    ''' </summary>
    Private Shared Sub DrawgjGraphy(ByVal g As Graphics, ByVal lineObjs As LineShape(), ByVal arcObjs As ArcShape(), ByVal rate As Double, ByVal origPt As CadLib.PointDouble, ByRef bmp As Bitmap)
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                Dim pt1 As CadLib.PointDouble = lineObjs(i).Pt1
                Dim pt2 As CadLib.PointDouble = lineObjs(i).pt2

                pt1 = TransPoint(pt1, origPt, rate, bmp)
                pt2 = TransPoint(pt2, origPt, rate, bmp)
                g.DrawLine(Pens.Black, PointDblToPointF(pt1), PointDblToPointF(pt2))

            Next
        End If

        If Not arcObjs Is Nothing Then
            For i = 0 To arcObjs.Length - 1
                Dim pt As CadLib.PointDouble = arcObjs(i).OriginPt
                Dim ptOnCir As CadLib.PointDouble = GetExtendPt(pt, arcObjs(i).StartAngle, arcObjs(i).Radius)
                pt = TransPoint(pt, origPt, rate, bmp)
                ptOnCir = TransPoint(ptOnCir, origPt, rate, bmp)
                Dim radius As Double = CalcDistance(pt, ptOnCir)
                Dim rect As RectangleF = Nothing
                rect.X = CSng(pt.X - radius)
                rect.Y = CSng(pt.Y - radius)
                rect.Width = CSng(radius * 2)
                rect.Height = CSng(radius * 2)
                If radius < 0.001 Then Continue For
                g.DrawArc(Pens.Black, rect, 360 - CSng(arcObjs(i).StartAngle), -CSng(arcObjs(i).EndAngle - arcObjs(i).StartAngle))

            Next
        End If

    End Sub


    ''' <summary>
    ''' Loads both parts and merges their frames with the annotation points. Rate is then the larger
    ''' of the width and height ratios, leaving 60 pixels of horizontal and 40 of vertical margin. A
    ''' 600x200 frame on a 360x240 bitmap gives 600/300 = 2 and 200/200 = 1, so Rate is 2.
    ''' </summary>
    Public Shared Sub GetBitMapInfo(ByVal id As String, ByVal isEdit As String, ByVal Width As Double, ByVal Height As Double, ByRef mbr As MBRVar, _
                            ByRef lineObjs As LineShape(), ByRef lineObjs1 As LineShape(), ByRef arcObjs As ArcShape(), ByRef arcObjs1 As ArcShape(), _
                                    ByRef ps As PointDouble(), ByRef names As String(), ByRef Rate As Double)
        ' mbr is rebuilt here, so any frame the caller passed in is discarded.
        mbr = New MBRVar
        '获取中心线公用部分
        Getpub_cpt_ZDYgjgraphy(id, lineObjs, arcObjs)
        '获取中心线差异部分
        Getpub_cpt_ZDYgjccline(id, isEdit, lineObjs1, arcObjs1)


        ' When neither part has shapes, mbr stays as freshly created and Rate keeps the caller's
        ' value.
        If lineObjs1 Is Nothing AndAlso lineObjs Is Nothing AndAlso arcObjs1 Is Nothing AndAlso arcObjs Is Nothing Then Exit Sub
        Dim mbr_gybf As New MBRVar
        Dim mbr_ccbf As New MBRVar
        '获取中心线两部分的最大范围
        GetRectArea(lineObjs, arcObjs, mbr_gybf)
        GetRectArea(lineObjs1, arcObjs1, mbr_ccbf)
        ' GetRectArea leaves an empty part's frame untouched, so an empty part's frame copies the
        ' other to keep the merge below from mixing in default bounds.
        If lineObjs1 Is Nothing AndAlso arcObjs1 Is Nothing Then mbr_ccbf = mbr_gybf
        If lineObjs Is Nothing AndAlso arcObjs Is Nothing Then mbr_gybf = mbr_ccbf
        ' Each bound takes the wider of the two frames: the larger maximum and the smaller
        ' minimum.
        If mbr_gybf.XMax > mbr_ccbf.XMax Then
            mbr.XMax = mbr_gybf.XMax
        Else
            mbr.XMax = mbr_ccbf.XMax
        End If

        If mbr_gybf.XMin < mbr_ccbf.XMin Then
            mbr.XMin = mbr_gybf.XMin
        Else
            mbr.XMin = mbr_ccbf.XMin
        End If
        If mbr_gybf.YMax > mbr_ccbf.YMax Then
            mbr.YMax = mbr_gybf.YMax
        Else
            mbr.YMax = mbr_ccbf.YMax
        End If
        If mbr_gybf.YMin < mbr_ccbf.YMin Then
            mbr.YMin = mbr_gybf.YMin
        Else
            mbr.YMin = mbr_ccbf.YMin
        End If
        '获取附加信息
        Dim values As String() = Nothing
        ' Annotation points join the frame so labels are not cut off; the values read here stay
        ' local to this method.
        Getpub_cpt_ZDYgjblname(id, ps, names, values)

        If Not ps Is Nothing Then
            Dim mbrDbl As New MBRDoubleVar
            LayerObjectClass.SetDblMbr(ps, mbrDbl)
            ' The comparisons use doubles, but the widened bounds are stored through CInt, which
            ' rounds them to whole units.
            If mbrDbl.XMin < CDbl(mbr.XMin) Then mbr.XMin = CInt(mbrDbl.XMin)
            If mbrDbl.YMin < CDbl(mbr.YMin) Then mbr.YMin = CInt(mbrDbl.YMin)
            If mbrDbl.XMax > CDbl(mbr.XMax) Then mbr.XMax = CInt(mbrDbl.XMax)
            If mbrDbl.YMax > CDbl(mbr.YMax) Then mbr.YMax = CInt(mbrDbl.YMax)
        End If

        Dim ccWidth As Integer = mbr.XMax - mbr.XMin
        Dim ccHeight As Integer = mbr.YMax - mbr.YMin
        ' CSng stores Rate at single precision; ccWidth and ccHeight are whole numbers because the
        ' frame bounds are integers.
        Rate = CSng(ccWidth / (Width - 60))
        Dim rateHeight As Single = ccHeight / (Height - 40)
        If rateHeight > Rate Then Rate = rateHeight
    End Sub
    ''' <summary>
    ''' Draws onto the given bitmap without clearing it. The optional ByRef arguments return the
    ''' annotation points, rate, names and origin, so callers can place labels with TransPoint on
    ''' the same scale.
    ''' </summary>
    Public Shared Sub DrawBitMap(ByVal id As String, ByRef bmp As Bitmap, ByVal isEdit As Boolean, Optional ByRef ps1 As CadLib.PointDouble() = Nothing, Optional ByRef rate1 As Double = 0, Optional ByRef names1 As String() = Nothing, Optional ByRef values1 As String() = Nothing, Optional ByRef OrigPt1 As PointDouble = Nothing)
        Dim LineObj As LineShape() = Nothing
        Dim ArcObj As ArcShape() = Nothing
        Dim LineObj1 As LineShape() = Nothing
        Dim ArcObj1 As ArcShape() = Nothing
        Dim mbr As CadLib.MBRVar = New MBRVar
        Dim ps As CadLib.PointDouble() = Nothing

        Dim names() As String = Nothing

        Dim rate As Double = 1

        GetBitMapInfo(id, isEdit, bmp.Width, bmp.Height, mbr, LineObj, LineObj1, ArcObj, ArcObj1, ps, names, rate)

        Dim orgPt As CadLib.PointDouble
        orgPt.X = (mbr.XMax + mbr.XMin) / 2
        orgPt.Y = (mbr.YMax + mbr.YMin) / 2

        Dim g As Graphics = Graphics.FromImage(bmp)

        DrawgjGraphy(g, LineObj, ArcObj, rate, orgPt, bmp)
        Drawgjccline(g, LineObj1, ArcObj1, rate, orgPt, bmp)
        g.Dispose()


        '返回值重定义
        ps1 = ps
        rate1 = rate
        values1 = values1
        names1 = names
        OrigPt1 = orgPt
    End Sub

    ''' <summary>
    ''' Replaces bmp with a blank bitmap of the same size, draws the component, and then writes each
    ''' annotation's value from gj_dg_item_param at its point. An empty thNumber leaves the bitmap
    ''' blank.
    ''' </summary>
    Public Shared Sub DrawBitMapValue(ByVal thNumber As String, ByVal tableId As String, ByRef bmp As Bitmap)
        ' A new bitmap is created so nothing from an earlier drawing remains under the new labels.
        bmp = New Bitmap(bmp.Width, bmp.Height)
        Dim ps As CadLib.PointDouble() = Nothing
        Dim rate As Double = 0
        Dim names() As String = Nothing
        Dim values1() As String = Nothing
        Dim OrigPt As New PointDouble
        Dim font As New Font("宋体", 10)
        If thNumber <> "" Then
            ImgPublicClass.DrawBitMap(thNumber, bmp, False, ps, rate, names, values1, OrigPt)
            Dim g As Graphics = Graphics.FromImage(bmp)
            '从文档中读取设置值
            Dim ds As New DataSet
            Dim dbbsql As String = "select * from gj_dg_item_param where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tableId)
            g_db.QueryInterfacePara(dbbsql, ds, "")
            '创建一个标注区，用来读取MDB文件中读出的含有参数的标注区
            Dim dctNameValue As New Dictionary(Of String, String)
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim str_value As String = ds.Tables(0).Rows(i).Item("value")
                Dim str_Keyname As String = ds.Tables(0).Rows(i).Item("name").ToString
                ' When a name repeats, the first row's value wins.
                If Not dctNameValue.ContainsKey(str_Keyname) Then dctNameValue.Add(str_Keyname, str_value)
            Next

            If ps IsNot Nothing Then
                For i = 0 To ps.Length - 1
                    ' Labels reuse the drawing's rate and origin, so each label's top-left corner
                    ' sits on its annotation point.
                    Dim ptBmp As PointDouble = TransPoint(ps(i), OrigPt, rate, bmp)
                    Dim rectf As New RectangleF(PointDblToPoint(ptBmp).X, PointDblToPoint(ptBmp).Y, 100, 50)

                    If dctNameValue.ContainsKey(names(i)) Then
                        g.DrawString(dctNameValue(names(i)), font, Brushes.Black, New PointF(PointDblToPoint(ptBmp).X, PointDblToPoint(ptBmp).Y))
                    Else
                        ' Names without a stored value show 0, wrapped in a 100x50 box.
                        g.DrawString(0, font, Brushes.Black, rectf)
                    End If


                Next i
            End If
            g.Dispose()
        End If
        font.Dispose()
    End Sub
    ' 在图片中绘制换算单位后的数值标注（thNumber 构件名编码  imgqz 记录的值的单位  imglengDw 图片中的单位  lengchange 转换比例）
    Public Shared Sub DrawBitMapValuetran(ByVal thNumber As String, ByVal tableId As String, ByRef bmp As Bitmap, ByVal imgqz As String, ByVal imglengDw As String, ByVal lengchange As String)
        Dim ps As CadLib.PointDouble() = Nothing
        Dim rate As Double = 0
        Dim names() As String = Nothing
        Dim values1() As String = Nothing
        Dim OrigPt As New PointDouble
        Dim font As New Font("宋体", 8)
        If thNumber <> "" Then
            ImgPublicClass.DrawBitMap(thNumber, bmp, False, ps, rate, names, values1, OrigPt)
            Dim g As Graphics = Graphics.FromImage(bmp)
            '从文档中读取设置值
            Dim ds As New DataSet
            Dim dbbsql As String = "select * from gj_dg_item_param where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tableId)
            g_db.QueryInterfacePara(dbbsql, ds, "")
            '创建一个标注区，用来读取MDB文件中读出的含有参数的标注区
            Dim dctNameValue As New Dictionary(Of String, String)
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim str_value As String = ds.Tables(0).Rows(i).Item("value")
                ' The conversion runs for every row before the duplicate check, so the first row
                ' per name supplies the converted value.
                str_value = PublicClass.GetLengthValue(str_value, imgqz, imglengDw, lengchange).ToString
                Dim str_Keyname As String = ds.Tables(0).Rows(i).Item("name").ToString
                If Not dctNameValue.ContainsKey(str_Keyname) Then dctNameValue.Add(str_Keyname, str_value)
            Next

            If ps IsNot Nothing Then
                For i = 0 To ps.Length - 1
                    Dim ptBmp As PointDouble = TransPoint(ps(i), OrigPt, rate, bmp)
                    Dim rectf As New RectangleF(PointDblToPoint(ptBmp).X, PointDblToPoint(ptBmp).Y, 300, 50)

                    If dctNameValue.ContainsKey(names(i)) Then
                        g.DrawString(dctNameValue(names(i)), font, Brushes.Black, New PointF(PointDblToPoint(ptBmp).X, PointDblToPoint(ptBmp).Y))
                    Else
                        ' Names without a stored value show 0.
                        g.DrawString(0, font, Brushes.Black, rectf)
                    End If


                Next i
            End If
            g.Dispose()
        End If
        font.Dispose()
    End Sub

End Class
