' Lets the user name and sketch a closed outline on a grid canvas, then pick an insertion point,
' and stores the outline's lines and arcs in the database as offsets from that point. Load builds
' the canvas, a temporary grid layer and the name prompt. CadCore input events are then routed
' here, and the flags IsEnterName and IsEnterPt decide whether input becomes the name, goes to the
' DrawAreaModleClass sketcher, or gives the insertion point. A right click closes the outline and
' rejects it when CreateArea returns more than one region; otherwise it copies the outline into
' the lines and Arcs fields. The next left click saves the geometry through Drawbmp, then removes
' the temporary layer, saves, releases the canvas and sets the dialog result to OK.
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Imports Func.DBOperationClass
Imports Func.ZDYAreaClass

Public Class DefindAreaDlg
    ''' <summary>
    ''' Canvas created by InitForm and shared by every handler; it is set to Nothing once the
    ''' insertion point has been saved.
    ''' </summary>
    Private srcCad As CadLib.CadCore
    Public InsFno As Integer
    ''' <summary>
    ''' Layer number of the temporary grid layer, taken from GetRealFno in DrawAxes. Grid lines, the
    ''' spacing label and the outline preview are appended to it, and it is deleted before the
    ''' canvas is saved.
    ''' </summary>
    Private fno As Integer = 0
    ''' <summary>
    ''' Closed outline copied out by GetLinesArcs on a right click. GetLinesArcs only appends, so
    ''' SetInitState resets both arrays to Nothing to keep an earlier outline from being extended.
    ''' </summary>
    Private lines() As LineShape = Nothing
    Private Arcs() As ArcShape = Nothing
    ''' <summary>
    ''' Real coordinates of the final left click. Every stored offset in SaveLine and SaveArc is
    ''' measured from this point, and SetDefindAreaObj may rotate it together with the outline.
    ''' </summary>
    Private InsertPt As New PointDouble
    ''' <summary>
    ''' Name typed at the first text prompt; Drawbmp writes it with the new graphic record.
    ''' </summary>
    Dim areaName As String = ""
    ''' <summary>
    ''' Input state. While IsEnterName is True, text becomes the name and clicks are ignored;
    ''' IsEnterPt turns the next left click into the insertion point.
    ''' </summary>
    Private IsEnterName As Boolean = True
    Private IsEnterPt As Boolean = False
    ''' <summary>
    ''' Only Width and Height are read: they set the scale in Drawbmp and the centre in TransPoint.
    ''' </summary>
    Dim bmp As Bitmap = New Bitmap(300, 200)
    Dim DrawAreaObj As DrawAreaModleClass
    ''' <summary>
    ''' Offsets already written under MapId, one entry per distinct value and axis (IsX 0 for Y, 1
    ''' for X), so that repeated coordinates reuse one id.
    ''' </summary>
    Dim Param() As ZDYPapram = Nothing
    ''' <summary>
    ''' Id of the graphic record created in Drawbmp; it is the pid of every parameter row and of
    ''' every id lookup.
    ''' </summary>
    Dim MapId As Integer = 0
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here. InitForm creates srcCad, which subInit, DrawAxes and SetInitState all
    ''' use, and DrawAxes reads the panel size only after InitForm has bound the canvas to the
    ''' panel.
    ''' </summary>
    Private Sub DefindAreaDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Boolean result is not checked, and InitForm returns False on both of its exits.
        InitForm(Me, pnlSrc)
        DrawAreaObj = New DrawAreaModleClass
        DrawAreaObj.subInit(srcCad, True)
        DrawAxes()

        SetInitState()
        srcCad.Repaint(1)
    End Sub

    Private Sub DrawAxes()
        ' The project folder is the text between the first '=' and the last \ or / of the
        ' connection string, plus a trailing backslash. "Data Source=C:\prj\a.mdb" gives
        ' "C:\prj\".
        Dim dirpath As String = g_db.m_cn.ConnectionString
        dirpath = dirpath.Substring(dirpath.IndexOf("="c) + 1, _
                                dirpath.LastIndexOfAny("\/".ToCharArray()) - dirpath.IndexOf("="c) - 1) & "\"
        ' The layer number is fetched before InitLayer, which deletes any layer already holding
        ' that number before the temporary layer is rebuilt.
        fno = srcCad.GetRealFno(1, 98)
        InitLayer(Me.srcCad, "临时图层", dirpath)
        ' The view is set before the two panel corners are converted, so bpt and ept are real
        ' coordinates under this view.
        srcCad.SetCurView(5000000, 5000000, 0.25)


        ' bpt and ept are the panel corners inset by 100 pixels. DrawHeightLine takes bpt.Y -
        ' ept.Y as the height, so it expects bpt to map to the larger real Y.
        Dim bpt As PointDouble = Me.srcCad.SrcToReal(New Point(100, 100))
        Dim ept As PointDouble = Me.srcCad.SrcToReal(New Point(Me.pnlSrc.Size.Width - 100, Me.pnlSrc.Size.Height - 100))

        ' The label's base segment runs 100 units along X, 100 units below bpt; CalcLabPos then
        ' lifts the text off that segment.
        Dim fontbpt As PointDouble = New PointDouble(bpt.X, bpt.Y - 100)
        Dim fontept As PointDouble = New PointDouble(bpt.X + 100, bpt.Y - 100)

        AddFont(fontbpt, fontept)

        DrawWidthLine(bpt, ept)

        DrawHeightLine(bpt, ept)
    End Sub

    ''' <summary>
    ''' fontwidth counts whole 100-unit columns, with CInt rounding half to even. fontwidth - 1
    ''' vertical lines are drawn at bpt.X + 100, + 200 and so on, each running from bpt.Y to ept.Y.
    ''' For example, a width of 450 gives CInt(4.5) = 4 and lines at +100, +200 and +300; the
    ''' region's own edges are not drawn.
    ''' </summary>
    Private Sub DrawWidthLine(ByVal bpt As PointDouble, ByVal ept As PointDouble)
        Dim fontwidth As Integer = CInt((ept.X - bpt.X) / (100))
        Dim bptW As PointDouble = bpt
        Dim eptW As PointDouble = ept
        For j As Integer = 0 To fontwidth - 2
            bptW.X = bptW.X + 100
            eptW.X = bptW.X

            AddLine(bptW, eptW)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of DrawWidthLine for rows: fontHeight - 1 horizontal lines from bpt.X to ept.X at
    ''' ept.Y + 100, + 200 and so on. For example, a height of 300 draws rows at ept.Y + 100 and
    ''' ept.Y + 200.
    ''' </summary>
    Private Sub DrawHeightLine(ByVal bpt As PointDouble, ByVal ept As PointDouble)
        Dim fontHeight As Integer = CInt((bpt.Y - ept.Y) / 100)
        Dim bptH As PointDouble = bpt
        Dim eptH As PointDouble = ept
        For j As Integer = 0 To fontHeight - 2
            eptH.Y = eptH.Y + 100
            bptH.Y = eptH.Y
            AddLine(bptH, eptH)
        Next
    End Sub

    ''' <summary>
    ''' Appends one two-point polyline with pen code 1 to the temporary layer, under a fresh fid
    ''' from ProjFid.
    ''' </summary>
    Private Sub AddLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim pts(1) As PointDouble
        Dim blk As New PolyLineBlock
        blk.PenCode = 1
        blk.ps = pts
        pts(0) = pt1
        pts(1) = pt2
        Dim obj As CadLib.GraphicsBlock

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        Me.srcCad.AppendObject(Me.fno, blk, rec)
        obj = Me.srcCad.GetObjValue(Me.fno, rec.fid)
        If obj Is Nothing Then Exit Sub
    End Sub

    ''' <summary>
    ''' Adds the text "100" at size 50, angled and offset 200 units from the pt1-pt2 segment by
    ''' CalcLabPos. Its record caption names the grid spacing.
    ''' </summary>
    Private Sub AddFont(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim blk As New TextObjectBlock
        blk.TextSize = 50
        blk.TextStr = "100"
        blk.PenCode = 1
        CalcLabPos(blk, pt1, pt2, 200)

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        rec.caption = "栅格间距100"
        Me.srcCad.AppendObject(Me.fno, blk, rec)
    End Sub

    ''' <summary>
    ''' Places a text block beside the segment pt1-pt2. The text is measured with an Arial italic
    ''' GraphicsPath at obj.TextSize, and the angle is folded so that it never exceeds 90 degrees
    ''' either way. The anchor then moves from the segment midpoint along the segment's normal by
    ''' half the text height plus Hight, and shifts left by half the text width. Trace for a segment
    ''' at angle 0: Angle stays 0, RotateAngle is 90, the anchor rises by ry, and the final rotation
    ''' is by 0.
    ''' </summary>
    Public Sub CalcLabPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim rx As Double
        Dim ry As Double
        Dim a As Double = 0
        Dim RotateAngle As Double

        Dim g As Drawing2D.GraphicsPath
        Dim p As PointDouble

        Dim rcWord As PointDouble

        g = New Drawing2D.GraphicsPath
        Dim r As RectangleF
        Dim s As SizeF = New SizeF

        ' Only the bounds are used: a is the text width, and s.Height / 2 feeds the offset ry.
        g.AddString(obj.TextStr, New FontFamily("arial"), FontStyle.Italic, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        r = g.GetBounds
        s.Width = r.Width
        s.Height = r.Height

        a = s.Width
        ry = s.Height / 2 + Hight
        rx = 0

        obj.Angle = CInt(GetLineAngle(pt1, pt2))
        ' A full turn is treated as 0, so the folding below sees a value in 0..359.
        If obj.Angle = 360 Then obj.Angle = 0

        ' rx keeps the unfolded angle; below it becomes the normal direction.
        rx = obj.Angle
        ' Folds the angle into -89..90: 30 gives -30, 120 gives 60, 200 gives -20 and 270 gives
        ' 90.
        If obj.Angle > 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle < 90 Then
            obj.Angle = -(obj.Angle)
        Else
            obj.Angle = 180 - obj.Angle
        End If

        ' The normal direction is reduced to 0..179: 30 gives 120, 120 gives 30 and 300 gives 30.
        rx = rx + 90
        If rx >= 360.0 Then
            rx = rx - 360
        ElseIf rx >= 180 Then
            rx = rx - 180
        End If
        RotateAngle = rx

        rx = rx * Math.PI / 180
        p.X = (pt1.X + pt2.X) / 2
        p.Y = (pt1.Y + pt2.Y) / 2

        p.X = p.X + ry * Math.Cos(rx)
        ' Abs keeps the offset toward larger Y whatever the sign of the normal, while the X shift
        ' follows the cosine.
        p.Y = p.Y + Math.Abs(ry * Math.Sin(rx))
        obj.X = p.X - a / 2
        obj.Y = p.Y

        rcWord = New PointDouble(obj.X, obj.Y)

        ' The corner turns about the offset point by RotateAngle - 90. This is 0 for a horizontal
        ' segment and -60 for a segment at 120 degrees.
        RotatePoint(rcWord, RotateAngle - 90, p)

        obj.X = rcWord.X
        obj.Y = rcWord.Y
    End Sub

    '初始化工作区窗体
    Public Function InitForm(ByRef drawForm As Form, ByRef drawPanel As Panel) As Boolean
        ' Creates the canvas and binds it to the form and panel before any layer or handler is
        ' added. If the empty background layer fails to load, the method stops before the event
        ' handlers are attached.
        srcCad = New CadLib.CadCore
        srcCad.SetGraphyObj(drawForm, drawPanel, -1)
        srcCad.statusTip = stsPos1
        '加入空的背景图层
        If Not srcCad.AddLayer(sysPath & "\data\default\CadEmpty.DAM", "back", 10000, -1) Then
            MsgBox("Add CadEmpty Layer error")
            Return False
        End If

        ' These handlers drive the whole dialog: text, clicks, keys and mouse moves from the
        ' canvas arrive here and are routed by IsEnterName and IsEnterPt.
        AddHandler srcCad.ComponentTextEnter, AddressOf ComponentTextEnter
        AddHandler srcCad.ComponentLeftClick, AddressOf ComponentLeftClick
        AddHandler srcCad.ComponentRightClick, AddressOf ComponentRightClick
        AddHandler srcCad.ComponentKeyPress, AddressOf ComponentKeyPress
        AddHandler srcCad.ComponentMouseMove, AddressOf ComponentMouseMove

        drawPanel.Focus()
        srcCad.Repaint(1)
        Return False
    End Function

    ''' <summary>
    ''' Removes layer Me.fno from CadObj and the temporary layer's table rows, then rebuilds.
    ''' Deleting the rows is what lets InitLayer1 get past its existence check when layerName is the
    ''' temporary layer.
    ''' </summary>
    Public Sub InitLayer(ByVal CadObj As CadLib.CadCore, ByVal layerName As String, ByVal ProjectPath As String)

        CadObj.DelLayer(Me.fno, True)
        UpdataPrj_Layer_set()
        InitLayer1(CadObj, layerName, ProjectPath)
    End Sub
    ''' <summary>
    ''' Deletes the temporary layer's rows for paper 1 from both the 2D and the 3D layer-setting
    ''' tables. g_db.SqlParameters is cleared before each statement so that no parameters from an
    ''' earlier call are passed.
    ''' </summary>
    Public Sub UpdataPrj_Layer_set()
        Dim strsql As String = ""

        strsql = "delete  from prj_layer_set  where paperid=1 and layername='临时图层' "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strsql, True, "", CommandType.Text)
        strsql = "delete  from prj_layer3D_set  where paperid=1 and layername='临时图层' "
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strsql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Registers LayerName for paper 1 unless a prj_layer_set row already exists. For each fno
    ''' listed under the name in prj_layer_fno, in id order, it creates and loads a layer file and
    ''' applies the style from prj_layer_style, either as one layer style or as pen and brush rows,
    ''' plus label settings. It then inserts the name into prj_layer_set and prj_layer3D_set. A
    ''' failed query, a failed load or a missing style row returns at once, so the two inserts are
    ''' skipped.
    ''' </summary>
    Private Sub InitLayer1(ByVal CadObj As CadLib.CadCore, ByVal LayerName As String, ByVal ProjectPath As String)
        Dim dt As DataSet = Nothing
        Dim view As DataSet = Nothing
        Dim gra As DataSet = Nothing
        Dim row As DataRow
        Dim pen_row As DataRow
        Dim layerinfo As GLayer
        ' Inside the loop, this local fno, not the field, holds the CAD layer number.
        Dim fno As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(LayerName)
        If Not g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", dt, "查询实际图层信息不成功") Then
            Return
        End If
        If dt.Tables(0).Rows.Count > 0 Then
            Return
        End If

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName)
        If Not g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", dt, "查询图层信息不成功") Then
            Return
        End If
        layerinfo = New GLayer
        For Each row In dt.Tables(0).Rows
            ' Layer number and file name are the stored fno plus 100000: fno 5 gives layer 100005
            ' and the file 100005.DAM or 100005.MAP in ProjectPath.
            fno = 100000 + CInt(row("fno"))
            CadObj.CreateLayerFile(ProjectPath, CStr(fno))
            ' The .DAM file is loaded when CreateLayerFile left one on disk; otherwise the .MAP
            ' file of the same name is tried.
            If System.IO.File.Exists(ProjectPath & CStr(fno) & ".DAM") Then
                If Not CadObj.AddLayer(ProjectPath & CStr(fno) & ".DAM", CStr(fno), fno, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Return
                End If
            Else
                If Not CadObj.AddLayer(ProjectPath & CStr(fno) & ".MAP", CStr(fno), fno, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Return
                End If
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(row("fno"))
            If Not g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", view, "查询图层信息不成功") Then
                Return
            End If
            ' Only the first style row is read. When there is none, the whole method ends and
            ' later fno rows are not loaded.
            If view.Tables(0).Rows.Count = 0 Then
                Return
            End If
            If CInt(view.Tables(0).Rows(0).Item("selected")) = 1 Then
                layerinfo.Selected = True
            Else
                layerinfo.Selected = False
            End If
            ' usestyle = 1 applies one pen, brush, size and font colour to the whole layer.
            ' Otherwise pens and brushes come from their own tables, in id order.
            If CInt(view.Tables(0).Rows(0).Item("usestyle")) = 1 Then
                layerinfo.UseLayerStyle = True
                layerinfo.GraphyPenWidth = CInt(view.Tables(0).Rows(0).Item("penwidth"))
                layerinfo.GraphyPenColor = CInt(view.Tables(0).Rows(0).Item("pencolor"))
                layerinfo.BrushPattern = CInt(view.Tables(0).Rows(0).Item("brushpattern"))
                layerinfo.BrushForeColor = CInt(view.Tables(0).Rows(0).Item("brushforecolor"))
                layerinfo.BrushBackColor = CInt(view.Tables(0).Rows(0).Item("brushbackcolor"))
                layerinfo.GraphySize = CInt(view.Tables(0).Rows(0).Item("GraphySize"))
                layerinfo.GraphyFontColor = CInt(view.Tables(0).Rows(0).Item("GraphyFontColor"))
                layerinfo.Captured = True
            Else
                layerinfo.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(row("fno"))
                If Not g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", gra, "查询图层信息不成功") Then
                    Return
                End If
                For Each pen_row In gra.Tables(0).Rows
                    ' Each colour component goes through CByte, which throws for values outside 0
                    ' to 255.
                    CadObj.AddLayerColor(fno, 0, CByte(pen_row("pencolorr")), CByte(pen_row("pencolorg")), _
                                 CByte(pen_row("pencolorb")), CInt(pen_row("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(row("fno"))
                If Not g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", gra, "查询图层信息不成功") Then
                    Return
                End If
                For Each pen_row In gra.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(pen_row("brushpattern")), CByte(pen_row("brushforecolorr")), _
                                 CByte(pen_row("brushforecolorg")), CByte(pen_row("brushforecolorb")), _
                                 CByte(pen_row("brushbackcolorr")), CByte(pen_row("brushbackcolorg")), _
                                 CByte(pen_row("brushbackcolorb")))
                Next
            End If
            If CInt(view.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                layerinfo.NeedLabel = True
                layerinfo.LabelColor = CInt(view.Tables(0).Rows(0).Item("LabelColor"))
                layerinfo.LabelFont = CStr(view.Tables(0).Rows(0).Item("LabelFont"))
                layerinfo.LabelSize = CInt(view.Tables(0).Rows(0).Item("LabelSize"))
            Else
                layerinfo.NeedLabel = False
            End If
            CadObj.SetLayerInfo(fno, layerinfo)


        Next

        ' Once these rows exist, a later InitLayer1 call for the same name returns at its first
        ' query, unless UpdataPrj_Layer_set has run first.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(LayerName)
        If Not g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) " _
                   & "values(?, ?, 1, '')", True, "新建图层", CommandType.Text) Then
            Return
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(1)
        g_db.SqlParameters.Add(LayerName)
        If Not g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) " _
                   & "values(?, ?, 1, '')", True, "新建图层", CommandType.Text) Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' The first text entered is taken as the area name and switches the canvas to SegSelect for
    ''' sketching; every later text goes to the sketcher.
    ''' </summary>
    Private Sub ComponentTextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If IsEnterName Then
            areaName = Value1
            IsEnterName = False
            srcCad.SetTool(CadLib.ToolInfo.SegSelect, Nothing, True)
            srcCad.SetTipInfo(CadLib.TipType.SetString, "", "")
            Exit Sub
        End If
        DrawAreaObj.subTextEnter(Value1, Value2)
    End Sub

    ''' <summary>
    ''' Turns the items of one closed collection into LineShape and ArcShape entries appended to
    ''' Lines and Arcs. Items are read from index 2, so item 1 of the 1-based Collection is skipped,
    ''' and an item whose object is gone is passed over. Polylines keep their begin and end points.
    ''' Any other block is cast to ArcBlock and its angles are mirrored: block angles 0 to 90 become
    ''' StartAngle 270 and EndAngle 360.
    ''' </summary>
    Private Sub GetLinesArcs(ByVal colse As Collection, ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        Dim obj As CadLib.GraphicsBlock = Nothing
        Dim i As Integer
        For i = 2 To colse.Count
            obj = Me.srcCad.GetObjValue(CType(colse.Item(i), UserPoint).fno, CType(colse.Item(i), UserPoint).fid)
            If obj Is Nothing Then Continue For
            If TypeOf obj Is PolyLineBlock Then
                Dim ptBegin As PointDouble
                Dim ptEnd As PointDouble
                obj.GetBegEndPoint(ptBegin, ptEnd)
                If Lines Is Nothing Then
                    ReDim Lines(0)
                Else
                    ' Grows the array by one: length 3 becomes length 4, and the new last slot is
                    ' filled below.
                    ReDim Preserve Lines(Lines.Length)
                End If
                Lines(Lines.Length - 1).Pt1 = ptBegin
                Lines(Lines.Length - 1).pt2 = ptEnd
            Else
                If Arcs Is Nothing Then
                    ReDim Arcs(0)
                Else
                    ReDim Preserve Arcs(Arcs.Length)
                End If
                ' Centre and radius are derived from the block's bounding rectangle DblMbr.
                Dim OriginPt As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim Radius As Double = GetRadiusByMbr(obj.DblMbr)
                Dim StartAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim EndAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                Arcs(Arcs.Length - 1).OriginPt = OriginPt
                Arcs(Arcs.Length - 1).Radius = Radius
                Arcs(Arcs.Length - 1).StartAngle = StartAngle
                Arcs(Arcs.Length - 1).EndAngle = EndAngle
            End If

        Next
    End Sub


    ''' <summary>
    ''' Ignored while the name is being entered. If the sketcher rejects the click, the sketch is
    ''' cleared and Escape (27) is sent. If CreateArea yields more than one closed region, the user
    ''' is told the outline crosses itself and everything restarts with a new sketcher. With exactly
    ''' one region, its shapes are stored and previewed, and the dialog waits for the insertion
    ''' point. When closeReturn stays Nothing, the method falls through to the same clear and Escape
    ''' as a rejected click.
    ''' </summary>
    Private Sub ComponentRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsEnterName Then Exit Sub
        Dim closeReturn() As Collection = Nothing
        If DrawAreaObj.subRightClick(X, Y, ret) = False Then
            DrawAreaObj.ClearParam()
            ComponentKeyPress(27)
            Exit Sub
        End If

        DrawAreaObj.CreateArea(closeReturn)
        If Not closeReturn Is Nothing Then
            If closeReturn.Length > 1 Then
                MsgBox("定义的区域有交叉，请重新定义", MsgBoxStyle.Information, "三维算量")
                DrawAreaObj.ClearParam()
                ' The rejected outline's sketcher is replaced by a fresh one; subInit gets False
                ' here, unlike the True passed on load.
                DrawAreaObj = New DrawAreaModleClass
                DrawAreaObj.subInit(srcCad, False)
                SetInitState()
                srcCad.Repaint(1)
                Exit Sub
            End If
            ' Appends to the lines and Arcs fields, which SetInitState clears on every restart.
            GetLinesArcs(closeReturn(0), lines, Arcs)
            DrawAssistan(lines, Arcs)
            srcCad.SetTipInfo(CadLib.TipType.PointAngle, "请输入插入点", "")
            ' From now on a left click gives the insertion point; the FillRec tool and the point
            ' prompt are set for it.
            IsEnterPt = True
            srcCad.SetTool(CadLib.ToolInfo.FillRec, Nothing, True)
            srcCad.Repaint(1)
            Exit Sub

        End If

        DrawAreaObj.ClearParam()
        ComponentKeyPress(27)
    End Sub

    ''' <summary>
    ''' Rebuilds each shape as a block through ConstructGraphy, keeping lines and arcs in array
    ''' order, and hands both arrays to ApendAssistan to be drawn on the temporary layer.
    ''' </summary>
    Public Sub DrawAssistan(ByVal lineObjs() As LineShape, ByVal arcObjs() As ArcShape)
        Dim lineBlk() As PolyLineBlock = Nothing
        Dim arcblk() As ArcBlock = Nothing
        If Not lineObjs Is Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                If lineBlk Is Nothing Then
                    ReDim lineBlk(0)
                Else
                    ReDim Preserve lineBlk(lineBlk.Length)
                End If
                lineBlk(lineBlk.Length - 1) = ConstructGraphy(lineObjs(i).Pt1, lineObjs(i).pt2)
            Next
        End If
        If Not arcObjs Is Nothing Then
            For i As Integer = 0 To arcObjs.Length - 1
                If arcblk Is Nothing Then
                    ReDim arcblk(0)
                Else
                    ReDim Preserve arcblk(arcblk.Length)
                End If
                arcblk(arcblk.Length - 1) = ConstructGraphy(arcObjs(i).OriginPt, arcObjs(i).Radius, _
                                                       arcObjs(i).StartAngle, arcObjs(i).EndAngle)
            Next
        End If
        ApendAssistan(lineBlk, arcblk)
    End Sub

    ''' <summary>
    ''' Nothing is drawn when both arrays are Nothing. Otherwise the whole outline goes in as one
    ''' union object under a single fresh fid, with pen code 0.
    ''' </summary>
    Private Sub ApendAssistan(ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock)
        If lineObjs Is Nothing And ArcObjs Is Nothing Then Exit Sub
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        rec.type = 0
        AddUnion(fno, rec, srcCad, lineObjs, ArcObjs, 0)
    End Sub

    ''' <summary>
    ''' The union's data holds all lines first, then all arcs, each in array order; either array may
    ''' be Nothing.
    ''' </summary>
    Public Sub AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim blk As New UnionBlock
        blk.PenCode = pencode
        blk.PatternCode = PatternCode
        Dim j As Integer
        If Not LineObj Is Nothing Then
            For j = 0 To LineObj.Length - 1
                blk.data.Add(LineObj(j))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For i As Integer = 0 To ArcObj.Length - 1
                blk.data.Add(ArcObj(i))
            Next
        End If
        Cadobj.AppendObject(fno, blk, rec)

    End Sub

    ''' <summary>
    ''' Ignored while naming, and before the point is chosen clicks go to the sketcher. The click
    ''' after a closed outline stores the traced point in InsertPt and runs Drawbmp. It then resets
    ''' the sketcher, removes the temporary layer, saves the canvas, rebinds the panel and drops
    ''' srcCad. Finally it sets DialogResult to OK, which closes the dialog when it is shown
    ''' modally.
    ''' </summary>
    Private Sub ComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsEnterName Then Exit Sub
        If Not IsEnterPt Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        Else
            ' TraceReal(0) gives the real coordinates of the traced point; Drawbmp reads them
            ' through the InsertPt field.
            InsertPt = srcCad.TraceReal(0)
            Drawbmp(lines, Arcs)
            DrawAreaObj.ClearParam()
            DrawAreaObj.InitParam()
            ComponentKeyPress(0)
            srcCad.DelLayer(Me.fno, True)
            srcCad.Save()
            srcCad.ReBindPanel(Me.pnlSrc)
            srcCad = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.OK

        End If
    End Sub

    '处理键盘事件
    Private Sub ComponentKeyPress(ByVal key As Integer)
        If DrawAreaObj Is Nothing Then
            srcCad.SetTool(CadLib.ToolInfo.NoTool, Nothing, True)

            SetInitState()
            Exit Sub
        End If
        If DrawAreaObj.subKeyPress(key) = False Then
            srcCad.SetTool(CadLib.ToolInfo.NoTool, Nothing, True)

            SetInitState()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Every mouse move goes to the sketcher, whatever the input state.
    ''' </summary>
    Private Sub ComponentMouseMove(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim point As New Point(X, Y)
        DrawAreaObj.subMouseMove(point)
    End Sub

    ''' <summary>
    ''' Draws an arc straight onto the canvas graphics with a red pen, using the coordinates as
    ''' given. Angles are mirrored back by the same rule as in GetLinesArcs: StartAngle 270 and
    ''' EndAngle 360 become 0 and 90, with a sweep of 90. A zero radius draws nothing.
    ''' </summary>
    Private Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, _
                                    ByVal EndAngle As Double, ByVal cadobj As CadLib.CadCore)
        Dim sweepAngle As Double
        If Radius = 0.0# Then Exit Sub
        Dim dbAngle As Double = 0.0#
        dbAngle = 360 - EndAngle
        EndAngle = 360 - StartAngle
        StartAngle = dbAngle
        sweepAngle = EndAngle - StartAngle

        cadobj.g.DrawArc(Pens.Red, CSng(OriginPt.X - Radius), _
                         CSng(OriginPt.Y - Radius), _
                         CSng(Radius * 2), CSng(Radius * 2), _
                         CSng(StartAngle), CSng(sweepAngle))
    End Sub
    Private Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal CadObj As CadLib.CadCore)
        CadObj.g.DrawLine(Pens.Red, PointDblToPoint(pt1), PointDblToPoint(pt2))
    End Sub

    ''' <summary>
    ''' Bounds the outline together with InsertPt. Both ends of every line, the start and end points
    ''' of every arc (GetExtendPt at its two angles) and the insertion point go to GetMbrValue; only
    ''' arc ends are sampled. With no shapes, mbr is left as passed in.
    ''' </summary>
    Private Sub GetRectArea(ByVal Lineobjs() As LineShape, ByVal ArcObjs() As ArcShape, _
                  ByVal InsertPt As PointDouble, ByRef mbr As MBRVar)
        Dim ptAll() As PointDouble = Nothing
        If Not Lineobjs Is Nothing Then
            For i As Integer = 0 To Lineobjs.Length - 1

                If ptAll Is Nothing Then
                    ReDim ptAll(1)
                Else
                    ' Grows by two for each shape: length 2 becomes 4, and the two last slots take
                    ' the shape's end points.
                    ReDim Preserve ptAll(ptAll.Length + 1)
                End If
                ptAll(ptAll.Length - 2) = Lineobjs(i).Pt1
                ptAll(ptAll.Length - 1) = Lineobjs(i).pt2

            Next
        End If
        If Not ArcObjs Is Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                If ptAll Is Nothing Then
                    ReDim ptAll(1)
                Else
                    ReDim Preserve ptAll(ptAll.Length + 1)
                End If
                ptAll(ptAll.Length - 2) = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ptAll(ptAll.Length - 1) = GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).EndAngle, ArcObjs(i).Radius)

            Next
        End If

        If ptAll Is Nothing Then Exit Sub
        ' One more slot for InsertPt, so the box always contains the insertion point.
        ReDim Preserve ptAll(ptAll.Length)
        ptAll(ptAll.Length - 1) = InsertPt
        GetMbrValue(ptAll, mbr)
    End Sub

    ''' <summary>
    ''' True only when the class name for the pub id equals this one fixed name; in that case
    ''' Drawbmp writes one extra parameter.
    ''' </summary>
    Private Function IsDLJC(ByVal pubId As Integer) As Boolean
        Dim cptName As String = GetClassNameByPubid(pubId)
        If cptName = "独立基础(桩承台)" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Turns the outline so that a pair of perpendicular lines runs along the axes, changing the
    ''' caller's arrays and InsertPt through ByRef. The first pass leaves everything as it is when a
    ''' line at angle 0 is followed in the union by a line at 90. Otherwise the second pass records
    ''' each line's angle in tempA. At the first line whose angle plus 90 matches an earlier one, it
    ''' rotates the union and InsertPt by minus that angle about the line's first point, rebuilds
    ''' LineShapes and ArcShapes from the rotated union and stops. For example, an earlier angle of
    ''' 120 and a current one of 30 give a turn of -30.
    ''' </summary>
    Private Sub SetDefindAreaObj(ByRef LineShapes() As LineShape, ByRef ArcShapes() As ArcShape, ByRef InsertPt As PointDouble)
        Dim LineBlock() As PolyLineBlock = Nothing
        Dim arcBlks() As ArcBlock
        If Not LineShapes Is Nothing Then
            ReDim LineBlock(LineShapes.Length - 1)
            For i As Integer = 0 To LineShapes.Length - 1
                LineBlock(i) = ConstructGraphy(LineShapes(i).Pt1, LineShapes(i).pt2)
            Next
        End If

        arcBlks = Nothing
        If Not ArcShapes Is Nothing Then
            ReDim arcBlks(ArcShapes.Length - 1)
            For i As Integer = 0 To ArcShapes.Length - 1
                arcBlks(i) = ConstructGraphy(ArcShapes(i).OriginPt, ArcShapes(i).Radius, _
                                             ArcShapes(i).StartAngle, ArcShapes(i).EndAngle)
            Next
        End If
        ' ConstructGraphy joins both arrays into one object; the checks below act only when that
        ' object is a UnionBlock.
        Dim firstObj As CadLib.GraphicsBlock = ConstructGraphy(LineBlock, arcBlks)
        If TypeOf firstObj Is UnionBlock Then
            For i As Integer = 1 To CType(firstObj, UnionBlock).data.Count - 1
                If TypeOf CType(firstObj, UnionBlock).data(i) Is PolyLineBlock Then
                    Dim pt1 As PointDouble = CType(CType(firstObj, UnionBlock).data(i), PolyLineBlock).ps(0)
                    Dim pt2 As PointDouble = CType(CType(firstObj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Dim dbA As Double = GetLineAngle(pt1, pt2)
                    If ComponentMath.IsSameAngle(dbA, 0.0#) Then
                        Dim curObj1 As CadLib.GraphicsBlock = CType(firstObj, UnionBlock).data(i + 1)
                        If TypeOf curObj1 Is PolyLineBlock Then
                            Dim pt3 As PointDouble = CType(curObj1, PolyLineBlock).ps(0)
                            Dim pt4 As PointDouble = CType(curObj1, PolyLineBlock).ps(1)
                            Dim dBB As Double = GetLineAngle(pt3, pt4)
                            If ComponentMath.IsSameAngle(dBB, dbA + 90) Then
                                Exit Sub
                            End If
                        End If

                    End If
                ElseIf TypeOf CType(firstObj, UnionBlock).data(i) Is ArcBlock Then
                End If
            Next

            Dim tempA() As Double = Nothing
            ' The union is rebuilt from the unchanged block arrays, since the first pass only read
            ' it.
            firstObj = ConstructGraphy(LineBlock, arcBlks)
            If TypeOf firstObj Is UnionBlock Then
                For i As Integer = 1 To CType(firstObj, UnionBlock).data.Count
                    If TypeOf CType(firstObj, UnionBlock).data(i) Is PolyLineBlock Then
                        Dim pt1 As PointDouble = CType(CType(firstObj, UnionBlock).data(i), PolyLineBlock).ps(0)
                        Dim pt2 As PointDouble = CType(CType(firstObj, UnionBlock).data(i), PolyLineBlock).ps(1)

                        Dim dbA As Double = GetLineAngle(pt1, pt2)
                        If tempA Is Nothing Then
                            ReDim tempA(0)
                            tempA(0) = dbA
                        Else
                            For j As Integer = 0 To tempA.Length - 1
                                If ComponentMath.IsSameAngle(tempA(j), dbA + 90) Then
                                    firstObj = GetRotateObj(firstObj, -dbA, pt1)
                                    RotatePoint(InsertPt, -dbA, pt1)
                                    LineShapes = Nothing
                                    ArcShapes = Nothing
                                    ' Shapes are rebuilt from the rotated union with the same
                                    ' conversion as in GetLinesArcs, including the mirrored arc
                                    ' angles, so the caller sees rotated coordinates.
                                    For Each [cobj] As CadLib.GraphicsBlock In CType(firstObj, UnionBlock).data
                                        If TypeOf [cobj] Is PolyLineBlock Then
                                            Dim ptbegin As New PointDouble
                                            Dim ptEnd As New PointDouble
                                            [cobj].GetBegEndPoint(ptbegin, ptEnd)
                                            If LineShapes Is Nothing Then
                                                ReDim LineShapes(0)
                                            Else
                                                ReDim Preserve LineShapes(LineShapes.Length)
                                            End If
                                            LineShapes(LineShapes.Length - 1).Pt1 = ptbegin
                                            LineShapes(LineShapes.Length - 1).pt2 = ptEnd
                                        Else
                                            Dim OriginPt As PointDouble = GetOriginPtByMbr([cobj].DblMbr)
                                            Dim Radius As Double = GetRadiusByMbr([cobj].DblMbr)
                                            Dim StartAngle As Double = 360 - CType([cobj], ArcBlock).EndAng
                                            Dim EndAngle As Double = 360 - CType([cobj], ArcBlock).StartAng
                                            If ArcShapes Is Nothing Then
                                                ReDim ArcShapes(0)
                                            Else
                                                ReDim Preserve ArcShapes(ArcShapes.Length)
                                            End If
                                            ArcShapes(ArcShapes.Length - 1).OriginPt = OriginPt
                                            ArcShapes(ArcShapes.Length - 1).Radius = Radius
                                            ArcShapes(ArcShapes.Length - 1).StartAngle = StartAngle
                                            ArcShapes(ArcShapes.Length - 1).EndAngle = EndAngle

                                        End If
                                    Next
                                    Exit Sub
                                End If
                            Next
                            ' An angle without a perpendicular partner is kept for comparison with
                            ' later lines.
                            ReDim Preserve tempA(tempA.Length)
                            tempA(tempA.Length - 1) = dbA
                        End If
                    ElseIf TypeOf CType(firstObj, UnionBlock).data(i) Is ArcBlock Then
                    End If
                Next

            End If
        End If

    End Sub
    ''' <summary>
    ''' Saves the outline relative to InsertPt. SetDefindAreaObj may first rotate lineObjs and the
    ''' InsertPt field; since lineObjs and arcObjs are passed on by reference, every later step uses
    ''' the rotated shapes. The bounding box then sets a scale that fits it into the bitmap less a
    ''' 60 by 40 margin. A new graphic record is created under MapId, and SaveLine and SaveArc write
    ''' each line and arc as parameter rows.
    ''' </summary>
    Private Sub Drawbmp(ByVal lineObjs() As LineShape, ByVal arcObjs() As ArcShape)
        SetDefindAreaObj(lineObjs, arcObjs, InsertPt)
        Dim i As Integer
        Dim isDLJCb As Boolean
        Dim mbr As New MBRVar
        GetRectArea(lineObjs, arcObjs, InsertPt, mbr)
        Dim iwidth As Integer = mbr.XMax - mbr.XMin
        Dim iHight As Integer = mbr.YMax - mbr.YMin
        Dim dblRate As Double

        ' The larger of the two ratios wins, so the box fits both ways. For example, a box 4800
        ' wide and 1600 high gives 4800 / 240 = 20 and 1600 / 160 = 10, so the rate is 20.
        dblRate = CSng(iwidth / (bmp.Width - 60))
        Dim temprate As Single = CSng(iHight / (bmp.Height - 40))
        If temprate > dblRate Then
            dblRate = temprate
        End If
        ' Centre of the box; TransPoint maps it to the bitmap centre (150, 100).
        Dim MbrOrign As New PointDouble
        MbrOrign.X = (mbr.XMax + mbr.XMin) / 2
        MbrOrign.Y = (mbr.YMax + mbr.YMin) / 2

        ' MapId must be set before SaveLine and SaveArc run, because they use it as the pid of
        ' every parameter row and every id lookup.
        MapId = GetZDYGraphyNextId()
        Dim cptType As Integer = GetCptClassID(g_ProperParam.PubID)
        Insertpub_cpt_graphy(cptType, MapId, areaName)

        '保存linedata
        If Not lineObjs Is Nothing Then
            For i = 0 To lineObjs.Length - 1
                SaveLine(MbrOrign, dblRate, lineObjs(i))

            Next
        End If

        '这里不需要画出弧
        If Not arcObjs Is Nothing Then
            For i = 0 To arcObjs.Length - 1
                SaveArc(MbrOrign, dblRate, arcObjs(i))

            Next
        End If
        isDLJCb = IsDLJC(g_ProperParam.PubID)

        ' For that class, one extra parameter of value 200 is stored, and a type 2 row refers to
        ' its id twice.
        If isDLJCb Then

            Dim font As New Font("arial", 10)
            Dim itemtid As Integer = GetNextIdbyPid(MapId)
            Insertpub_cpt_graphy_param(MapId, itemtid, 200)
            Insertpub_cpt_ZDYgraphy_param(MapId, 2, itemtid, itemtid, 0, 0, 0, 0)
        End If
        If Param Is Nothing Then Exit Sub

    End Sub

    ''' <summary>
    ''' Maps a real point into the 300 by 200 bitmap: offset from the box centre, divide by Rate,
    ''' flip Y and add the bitmap centre. With centre (1000, 500) and rate 20, the point (3400,
    ''' 1300) maps to (270, 60).
    ''' </summary>
    Private Function TransPoint(ByVal RealPt As PointDouble, ByVal OrigPt As PointDouble, ByVal Rate As Double) As PointDouble
        Dim tempPt As New PointDouble
        tempPt.X = CSng((RealPt.X - OrigPt.X) / Rate + bmp.Width / 2)
        tempPt.Y = CSng(-(RealPt.Y - OrigPt.Y) / Rate + bmp.Height / 2)
        Return tempPt
    End Function

    ''' <summary>
    ''' Stores an arc as three points: the start, a middle point at the mean angle, and the end.
    ''' Each point is stored as a Y and an X offset from InsertPt. The method then writes one type 0
    ''' row with the six signed ids in the order start X, start Y, middle X, middle Y, end X, end Y.
    ''' </summary>
    Private Sub SaveArc(ByVal origPt As PointDouble, ByVal Rate As Double, ByVal arcObj As ArcShape)
        Dim rPt As PointDouble
        Dim scrPT As PointDouble
        Dim R As Single = CSng(arcObj.Radius / Rate)
        rPt = TransPoint(arcObj.OriginPt, origPt, Rate)
        Dim temppt As PointDouble = GetExtendPt(arcObj.OriginPt, arcObj.StartAngle, arcObj.Radius)
        scrPT = TransPoint(temppt, origPt, Rate)

        '保存起点
        Dim Startyendpos As Integer
        Dim Startxendpos As Integer
        Dim Middleyendpos As Integer
        Dim Middlexendpos As Integer
        Dim Endyendpos As Integer
        Dim Endxendpos As Integer

        Dim value As Single
        Dim InY As Integer = 0
        Dim offset As Integer = 0

        ' Offset rule, used for each coordinate here and in SaveLine. An offset within 0.1 of zero
        ' gives id 0, and one within 0.1 of an earlier Param value on the same axis reuses that
        ' id. Otherwise a new id from GetNextIdbyPid is added to Param and written with the signed
        ' value. The id is negated for a negative offset, so -250 stored as id 7 is referred to as
        ' -7, while +250 gets its own id.
        value = CSng(temppt.Y - InsertPt.Y)
        Startyendpos = 0
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 0, Startyendpos, InY, offset) Then
                If value < 0 Then Startyendpos = -(Startyendpos)
            Else
                Startyendpos = GetNextIdbyPid(MapId)

                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Startyendpos, .IsX = 0, .Value = value}

                Insertpub_cpt_graphy_param(MapId, Startyendpos, value)

                If value < 0 Then Startyendpos = -(Startyendpos)
            End If
        Else
            Startyendpos = 0
        End If

        Startxendpos = 0
        value = CSng(temppt.X - InsertPt.X)

        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 1, Startxendpos, InY, offset) Then
                If value < 0 Then Startxendpos = -(Startxendpos)
            Else
                Startxendpos = GetNextIdbyPid(MapId)

                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Startxendpos, .IsX = 1, .Value = value}

                Insertpub_cpt_graphy_param(MapId, Startxendpos, value)

                If value < 0 Then Startxendpos = -(Startxendpos)
            End If
        Else
            Startxendpos = 0
        End If

        '保存中点
        Dim midAngle As Double = (arcObj.StartAngle + arcObj.EndAngle) / 2
        If arcObj.StartAngle > arcObj.EndAngle Then midAngle = midAngle + 180
        temppt = GetExtendPt(arcObj.OriginPt, midAngle, arcObj.Radius)
        scrPT = TransPoint(temppt, origPt, Rate)

        ' The middle point lies at the mean of StartAngle and EndAngle: 270 and 330 give 300.
        ' When the arc passes through zero, 180 is added: 300 and 30 give 345.
        value = CSng(temppt.Y - InsertPt.Y)
        Middleyendpos = 0
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 0, Middleyendpos, InY, offset) Then
                If value < 0 Then Middleyendpos = -(Middleyendpos)
            Else
                Middleyendpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Middleyendpos, .IsX = 0, .Value = value}
                Insertpub_cpt_graphy_param(MapId, Middleyendpos, value)
                If value < 0 Then Middleyendpos = -(Middleyendpos)
            End If
        Else
            Middleyendpos = 0
        End If

        Middlexendpos = 0
        value = CSng(temppt.X - InsertPt.X)
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 1, Middlexendpos, InY, offset) Then
                If value < 0 Then Middlexendpos = -(Middlexendpos)
            Else
                Middlexendpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Middlexendpos, .IsX = 1, .Value = value}
                Insertpub_cpt_graphy_param(MapId, Middlexendpos, value)

                If value < 0 Then Middlexendpos = -(Middlexendpos)
            End If
        Else
            Middlexendpos = 0
        End If

        '保存终点
        temppt = GetExtendPt(arcObj.OriginPt, arcObj.EndAngle, arcObj.Radius)
        scrPT = TransPoint(temppt, origPt, Rate)

        value = CSng(temppt.Y - InsertPt.Y)
        Endyendpos = 0
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 0, Endyendpos, InY, offset) Then
                If value < 0 Then Endyendpos = -(Endyendpos)
            Else
                Endyendpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Endyendpos, .IsX = 0, .Value = value}
                Insertpub_cpt_graphy_param(MapId, Endyendpos, value)
                If value < 0 Then Endyendpos = -(Endyendpos)
            End If
        Else
            Endyendpos = 0
        End If

        Endxendpos = 0
        value = CSng(temppt.X - InsertPt.X)
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 1, Endxendpos, InY, offset) Then
                If value < 0 Then Endxendpos = -(Endxendpos)
            Else
                Endxendpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = Endxendpos, .IsX = 1, .Value = value}
                Insertpub_cpt_graphy_param(MapId, Endxendpos, value)

                If value < 0 Then Endxendpos = -(Endxendpos)
            End If
        Else
            Endxendpos = 0
        End If

        ' Type 0 is the value used for arcs here, and type 1 is used for lines in SaveLine.
        Insertpub_cpt_ZDYgraphy_param(MapId, 0, Startxendpos, Startyendpos, Middlexendpos, Middleyendpos, _
                                      Endxendpos, Endyendpos)

    End Sub

    ''' <summary>
    ''' Stores a line as two points, each as a Y then an X offset from InsertPt under the offset
    ''' rule in SaveArc. It then writes one type 1 row with start X, start Y, end X, end Y and two
    ''' zeros. Example with Param empty, InsertPt (0, 0) and a line from (0, 500) to (300, 500):
    ''' start Y gets a new id n, start X gives 0, end Y reuses n, and end X gets a new id.
    ''' </summary>
    Private Sub SaveLine(ByVal origPt As PointDouble, ByVal Rate As Double, ByVal LineObj As LineShape)
        Dim bmpPt1 As New PointDouble
        Dim bmpPt2 As New PointDouble

        bmpPt1 = TransPoint(LineObj.Pt1, origPt, Rate)
        bmpPt2 = TransPoint(LineObj.pt2, origPt, Rate)

        '保存起点
        Dim ystartpos As Integer
        Dim yendpos As Integer
        Dim xstartpos As Integer
        Dim xendpos As Integer

        Dim value As Single
        Dim InY As Integer = 0
        Dim offset As Integer = 0

        value = CSng(LineObj.Pt1.Y - InsertPt.Y)
        ystartpos = 0
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 0, ystartpos, InY, offset) = False Then
                ystartpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = ystartpos, .IsX = 0, .Value = value}
                Insertpub_cpt_graphy_param(MapId, ystartpos, value)

                If value < 0 Then ystartpos = -(ystartpos)
            ElseIf value < 0 Then
                ystartpos = -(ystartpos)
            End If
        Else
            ystartpos = 0
        End If

        xstartpos = 0
        value = CSng(LineObj.Pt1.X - InsertPt.X)
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 1, xstartpos, InY, offset) = False Then
                xstartpos = GetNextIdbyPid(MapId)

                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = xstartpos, .IsX = 1, .Value = value}
                Insertpub_cpt_graphy_param(MapId, xstartpos, value)

                If value < 0 Then xstartpos = -(xstartpos)
            ElseIf value < 0 Then
                xstartpos = -(xstartpos)
            End If
        Else
            xstartpos = 0
        End If

        '保存终点
        yendpos = 0
        value = CSng(LineObj.pt2.Y - InsertPt.Y)
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 0, yendpos, InY, offset) = False Then
                yendpos = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = yendpos, .IsX = 0, .Value = value}
                Insertpub_cpt_graphy_param(MapId, yendpos, value)

                If value < 0 Then yendpos = -(yendpos)
            ElseIf value < 0 Then
                yendpos = -(yendpos)
            End If
        Else
            yendpos = 0
        End If

        xendpos = 0
        value = CSng(LineObj.pt2.X - InsertPt.X)
        If Math.Abs(value - 0) > 0.1 Then
            If IsSameValue(Param, value, 1, xendpos, InY, offset) = False Then
                xendpos = GetNextIdbyPid(MapId)

                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = xendpos, .IsX = 1, .Value = value}
                Insertpub_cpt_graphy_param(MapId, xendpos, value)

                If value < 0 Then xendpos = -(xendpos)
            ElseIf value < 0 Then
                xendpos = -(xendpos)
            End If
        Else
            xendpos = 0
        End If

        Insertpub_cpt_ZDYgraphy_param(MapId, 1, xstartpos, ystartpos, xendpos, yendpos, 0, 0)
    End Sub

    ''' <summary>
    ''' Next parameter id under pid: max(id) + 1, or 1 when pid has no rows and max returns DBNull.
    ''' A failed query returns Nothing, which is 0 for an Integer. Each id is written by
    ''' Insertpub_cpt_graphy_param right after it is taken, so the next call sees it; taking two ids
    ''' before inserting would return the same value twice.
    ''' </summary>
    Private Function GetNextIdbyPid(ByVal pid As Integer) As Integer
        Dim strsql As String = " select max(id) from pub_cpt_graphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)


        Dim view As DataSet = Nothing


        If Not g_db.QueryInterfacePara(strsql, view, "") Then
            Return Nothing
        End If
        If Convert.IsDBNull(view.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(view.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' Returns the id of the first Param entry on the same axis whose value is within 0.1 of value.
    ''' When there is no match, id is left unchanged.
    ''' </summary>
    Private Function IsSameValue(ByVal Param() As ZDYPapram, ByVal value As Single, ByVal IsX As Integer, ByRef id As Integer, ByRef x As Integer, ByVal y As Integer) As Boolean

        If Param Is Nothing Then Return False
        If Param.Length = 0 Then Return False
        For j As Integer = 0 To Param.Length - 1
            If IsX = Param(j).IsX AndAlso Math.Abs(value - Param(j).Value) < 0.1 Then
                id = Param(j).Id
                Return True
            End If
        Next
        Return False

    End Function


    ''' <summary>
    ''' Puts the dialog back at the name prompt. It clears the outline, sets both flags for name
    ''' entry, restores the FillRec tool and the arrow cursor, and clears the traced points. Param,
    ''' MapId and areaName keep their values.
    ''' </summary>
    Private Sub SetInitState()
        lines = Nothing
        Arcs = Nothing
        IsEnterName = True
        IsEnterPt = False

        srcCad.SetTool(CadLib.ToolInfo.FillRec, Nothing, True)
        srcCad.SetTipInfo(CadLib.TipType.InputString, "请输入名称", "")
        srcCad.SetCursor(CadLib.CursorType.arrow)
        srcCad.ResetTracePS()
    End Sub
End Class
