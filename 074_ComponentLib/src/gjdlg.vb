' Runs a modal drawing dialog on a CadCore canvas. Lines and arcs are drawn onto layer fno, offset
' lines with end ticks go onto fno+1, and text labels go onto fno+2; all three are written to the
' database when OK is pressed. On Load, InitForm builds the canvas, DrawAxes rebuilds the layers
' and draws a grid spaced 100 units apart, and a DrawAreaModleClass instance collects line input.
' The Eventtype field, set by the toolbar buttons through SetEvent, picks which branch the shared
' click, key and mouse-move handlers run. Savedate reads each object back from the three layers
' and inserts rows keyed by one new id.
Imports CadLib
Imports Cad3DLib
Imports CADIntoLib
Imports System.Windows.Forms

Public Class gjdlg

    ''' <summary>
    ''' Canvas created by InitForm; every other method here assumes it exists, so nothing may run on
    ''' it before Load.
    ''' </summary>
    Public srcCad As CadLib.CadCore

    ''' <summary>
    ''' Current input mode chosen by the handlers' Select Case: 1 draws lines through DrawAreaObj, 2
    ''' places offset tick lines, 3 places labels, and 0 (or any other value) does nothing except
    ''' reset the canvas on a key press.
    ''' </summary>
    Private Eventtype As Integer = 0

    ''' <summary>
    ''' Base layer number, never reassigned here; the drawing, tick-line and label layers are fno,
    ''' fno+1 and fno+2, that is 80, 81 and 82, the same numbers InitLayer2 creates.
    ''' </summary>
    Private fno As Integer = 80
    ''' <summary>
    ''' Layer the grid lines and the grid label go to; DrawAxes overwrites the initial value with
    ''' what GetRealFno(1, 98) returns.
    ''' </summary>
    Private zwfno As Integer = 98
    ''' <summary>
    ''' Paper id used in the prj_layer_set queries and in the layer number InitLayer1 builds.
    ''' </summary>
    Private curPaper As Integer = 1

    ''' <summary>
    ''' gjname and gjid form the header row Savedate writes; gjid is replaced by a fresh table id on
    ''' each save and then keys every child row.
    ''' </summary>
    Private gjname As String = ""
    Private gjid As Integer = 0
    ''' <summary>
    ''' Target bitmap whose size TransPoint uses to centre converted points; it must be set before
    ''' TransPoint runs.
    ''' </summary>
    Private bmp As Bitmap

    ''' <summary>
    ''' Line/arc input helper for mode 1; SetDrawLineInitState replaces it with a new instance so
    ''' each drawing starts empty.
    ''' </summary>
    Private DrawAreaObj As DrawAreaModleClass

    ''' <summary>
    ''' Saves before closing, so rows are already inserted when the caller sees DialogResult.OK.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Savedate()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without calling Savedate, so nothing drawn in this session reaches the database.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes the seven layers fno to fno+6, passing False to DelLayer, then runs the full rebuild
    ''' for the layer name and default data folder passed on the next line.
    ''' </summary>
    Private Sub InitLayer(ByVal fno As Integer)
        srcCad.DelLayer(fno, False)
        srcCad.DelLayer(fno + 1, False)
        srcCad.DelLayer(fno + 2, False)
        srcCad.DelLayer(fno + 3, False)
        srcCad.DelLayer(fno + 4, False)
        srcCad.DelLayer(fno + 5, False)
        srcCad.DelLayer(fno + 6, False)

        InitLayer(srcCad, "钢筋", sysPath & "data\default\")
    End Sub

    ''' <summary>
    ''' Binds a new CadCore to the given form and panel, loads the empty background layer and
    ''' subscribes the four mouse/key handlers; if the background layer fails, a message is shown
    ''' and no handlers are attached.
    ''' </summary>
    Private Function InitForm(ByRef drawForm As System.Windows.Forms.Form, ByRef drawPanel As System.Windows.Forms.Panel) As Boolean

        srcCad = New CadLib.CadCore
        srcCad.SetGraphyObj(drawForm, drawPanel, -1)
        srcCad.statusTip = New ToolStripStatusLabel

        ' The background file is looked up under sysPath; without it the canvas has no base layer
        ' to draw on.
        If srcCad.AddLayer(sysPath & "\data\default\CadEmpty.DAM", "back", 10000, -1) = False Then
            MsgBox("Add CadEmpty Layer error")

            Return False

        End If

        ' These subscriptions are what route canvas input to the Eventtype-driven handlers below.
        AddHandler srcCad.ComponentLeftClick, AddressOf ComponentLeftClick

        AddHandler srcCad.ComponentRightClick, AddressOf ComponentRightClick

        AddHandler srcCad.ComponentKeyPress, AddressOf ComponentKeyPress

        AddHandler srcCad.ComponentMouseMove, AddressOf ComponentMouseMove

        drawPanel.Focus()

    End Function

    ''' <summary>
    ''' Rebuild order matters: the old grid and drawing layers are deleted first, the prj_layer_set
    ''' record is cleared so InitLayer1 does not skip, then InitLayer1 adds the styled layer and
    ''' InitLayer2 adds the three drawing layers.
    ''' </summary>
    Private Sub InitLayer(ByVal srcCad As CadLib.CadCore, ByVal layerName As String, ByVal ProjectPath As String)

        srcCad.DelLayer(zwfno, True)
        srcCad.DelLayer(zwfno + 1, True)

        srcCad.DelLayer(fno, True)
        srcCad.DelLayer(fno + 1, True)
        srcCad.DelLayer(fno + 2, True)

        ' Without this delete, InitLayer1 would find the record written by an earlier load and
        ' exit without adding its layer.
        UpdataPrj_Layer_set()

        InitLayer1(srcCad, layerName, ProjectPath)
        InitLayer2(ProjectPath)

    End Sub

    ''' <summary>
    ''' Removes the prj_layer_set row for curPaper and the fixed layer name that DrawAxes passes in,
    ''' so the layer setup in InitLayer1 runs again on every load.
    ''' </summary>
    Private Sub UpdataPrj_Layer_set()
        Dim SQL As String

        SQL = ""
        SQL = "delete  from prj_layer_set  where paperid=? and layername='临时图层' "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curPaper, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(SQL, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Creates layer files 80, 81 and 82 under projectPath and adds each with one colour entry and
    ''' the same GLayer settings.
    ''' </summary>
    Public Sub InitLayer2(ByVal projectPath As String)
        Dim layer As GLayer
        Dim fno As Integer

        ' One GLayer instance is shared by all three SetLayerInfo calls, so all three layers get
        ' size 1, selected, no layer style.
        layer = New GLayer

        layer.GraphySize = 1
        layer.Selected = True
        layer.UseLayerStyle = False

        fno = 0


        ' This local fno shadows the field; 80, 81 and 82 match the field's fno, fno+1 and fno+2,
        ' which the mode handlers and Savedate read.
        fno = 80

        srcCad.CreateLayerFile(projectPath, fno)
        ' A failure shows the message and stops, so the layers after the failing one are not added
        ' either.
        If srcCad.AddLayer(projectPath & fno & ".DAM", fno, fno, -1) = False Then
            MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
            Exit Sub
        Else
            srcCad.AddLayerColor(fno, 0, 255, 0, 0, 1)
            srcCad.SetLayerInfo(fno, layer)
        End If


        fno = 81
        srcCad.CreateLayerFile(projectPath, fno)
        If srcCad.AddLayer(projectPath & fno & ".DAM", fno, fno, -1) = False Then
            MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
            Exit Sub
        Else
            srcCad.AddLayerColor(fno, 0, 0, 255, 0, 1)
            srcCad.SetLayerInfo(fno, layer)
        End If


        fno = 82
        srcCad.CreateLayerFile(projectPath, fno)
        If srcCad.AddLayer(projectPath & fno & ".DAM", fno, fno, -1) = False Then
            MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
            Exit Sub
        Else
            srcCad.AddLayerColor(fno, 0, 0, 255, 255, 1)
            srcCad.SetLayerInfo(fno, layer)
        End If

    End Sub


    ''' <summary>
    ''' Adds one styled layer for curPaper and LayerName from prj_layer_style, prj_layer_pen and
    ''' prj_layer_brush, then records it in prj_layer_set so a later call with the same paper and
    ''' name does nothing.
    ''' </summary>
    Private Sub InitLayer1(ByVal srcCad As CadLib.CadCore, ByVal LayerName As String, ByVal ProjectPath As String)
        Dim fno As Integer
        Dim Rs As DataSet = Nothing
        Dim styleRs As DataSet = Nothing
        Dim ipen As Integer
        Dim stylefno As Integer
        Dim layer As CadLib.GLayer

        Dim penRs As DataSet = Nothing
        Dim i As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", Rs, "查询实际图层信息不成功") = False Then
            Exit Sub
        End If
        ' An existing record means the layer was already set up for this paper; returning here
        ' also skips the insert at the end.
        If Rs.Tables(0).Rows.Count > 0 Then Exit Sub

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", Rs, "查询图层信息不成功") = False Then Exit Sub

        layer = New CadLib.GLayer

        ' Runs once with ipen 98; the 84–86 and 81 branches below are not reached with this value.
        For i = 0 To 0
            ipen = 98
            ' Local fno shadows the field: paper 1 and pen 98 give 1 * 100000 + 98 = 100098.
            fno = curPaper * 100000 + ipen
            srcCad.CreateLayerFile(ProjectPath, fno)
            ' An existing .DAM file is loaded; otherwise the .MAP file with the same number is
            ' used.
            If System.IO.File.Exists(ProjectPath & fno & ".DAM") Then
                If srcCad.AddLayer(ProjectPath & fno & ".DAM", fno, fno, -1) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                If srcCad.AddLayer(ProjectPath & fno & ".MAP", fno, fno, -1) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            ' Pens 84, 85 and 86 share the style rows of 83; other pens, including 98, use their
            ' own number.
            stylefno = ipen
            If ipen = 84 Or ipen = 85 Or ipen = 86 Then
                stylefno = 83
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(stylefno, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", styleRs, "查询图层信息不成功") = False Then Exit Sub
            ' With no style row the method exits before SetLayerInfo and before the prj_layer_set
            ' insert, so the next call tries again.
            If styleRs.Tables(0).Rows.Count = 0 Then Exit Sub
            If CInt(styleRs.Tables(0).Rows(0).Item("selected")) = 1 Then
                layer.Selected = True
            Else
                layer.Selected = False
            End If

            ' usestyle = 1 takes pen, brush, size and font colour straight from the style row;
            ' otherwise colours come from the per-row pen and brush tables below.
            If CInt(styleRs.Tables(0).Rows(0).Item("usestyle")) = 1 Then
                layer.UseLayerStyle = True
                layer.GraphyPenWidth = CInt(styleRs.Tables(0).Rows(0).Item("penwidth"))
                layer.GraphyPenColor = CInt(styleRs.Tables(0).Rows(0).Item("pencolor"))
                layer.BrushPattern = CInt(styleRs.Tables(0).Rows(0).Item("brushpattern"))
                layer.BrushForeColor = CInt(styleRs.Tables(0).Rows(0).Item("brushforecolor"))
                layer.BrushBackColor = CInt(styleRs.Tables(0).Rows(0).Item("brushbackcolor"))
                layer.GraphySize = CInt(styleRs.Tables(0).Rows(0).Item("GraphySize"))
                layer.GraphyFontColor = CInt(styleRs.Tables(0).Rows(0).Item("GraphyFontColor"))
                layer.Captured = True
            Else
                layer.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(stylefno, Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", penRs, "查询图层信息不成功") = False Then Exit Sub
                ' Colours alternate by row id: pen 86 and the default case switch on odd or even
                ' id, while pen 81 picks by id 1, id 3 and all others.
                If ipen = 86 Then
                    For Each row As DataRow In penRs.Tables(0).Rows
                        If CInt(row.Item("id")) Mod 2 = 1 Then
                            srcCad.AddLayerColor(fno, 0, 255, 255, 255, 1)
                        Else
                            srcCad.AddLayerColor(fno, 0, 0, 255, 0, 1)
                        End If
                    Next
                ElseIf ipen = 81 Then
                    For Each row As DataRow In penRs.Tables(0).Rows
                        If CInt(row.Item("id")) = 1 Then
                            srcCad.AddLayerColor(fno, 0, 214, 214, 214, 1)
                        ElseIf CInt(row.Item("id")) = 3 Then
                            srcCad.AddLayerColor(fno, 0, 0, 255, 255, 1)
                        Else
                            srcCad.AddLayerColor(fno, 0, 0, 0, 255, 1)
                        End If

                    Next
                Else
                    For Each row As DataRow In penRs.Tables(0).Rows
                        If CInt(row.Item("id")) Mod 2 = 1 Then
                            srcCad.AddLayerColor(fno, 0, 255, 255, 0, 1)
                        Else
                            srcCad.AddLayerColor(fno, 0, 0, 255, 0, 1)
                        End If
                    Next
                End If


                ' Brush rows reuse penRs and alternate two colours by odd or even id, the same way
                ' as the pens.
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(stylefno, Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", penRs, "查询图层信息不成功") = False Then Exit Sub
                For Each row As DataRow In penRs.Tables(0).Rows
                    If CInt(row.Item("id")) Mod 2 = 1 Then
                        srcCad.AddLayerBrush(fno, 0, 2, 255, 255, 0, 0, 0, 0)
                    Else
                        srcCad.AddLayerBrush(fno, 0, 2, 0, 255, 0, 0, 0, 0)
                    End If
                Next
            End If
            ' Label colour, font and size are read only when labelneed is 1.
            If CInt(styleRs.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                layer.NeedLabel = True
                layer.LabelColor = CInt(styleRs.Tables(0).Rows(0).Item("LabelColor"))
                layer.LabelFont = CStr(styleRs.Tables(0).Rows(0).Item("LabelFont"))
                layer.LabelSize = CInt(styleRs.Tables(0).Rows(0).Item("LabelSize"))
            Else
                layer.NeedLabel = False
            End If

            srcCad.SetLayerInfo(fno, layer)

        Next


        ' Writes the record that makes the check near the start of this method exit on later
        ' calls; any earlier failure leaves no record.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(curPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then Exit Sub

    End Sub


    ''' <summary>
    ''' Rebuilds the layers for the project folder taken from the connection string, fixes the view,
    ''' then draws the grid and its spacing label from the panel's current size.
    ''' </summary>
    Private Sub DrawAxes()
        Dim spt As CadLib.PointDouble
        Dim ept As CadLib.PointDouble
        Dim tmppos1 As CadLib.PointDouble
        Dim tmppos2 As CadLib.PointDouble
        Dim projectPath As String

        ' Grid layer number comes from the canvas for paper 1 and pen 98, the same pair InitLayer1
        ' uses to build its layer number.
        zwfno = srcCad.GetRealFno(1, 98)

        projectPath = g_db.m_cn.ConnectionString
        ' The project folder is the text between the first '=' and the last \ or / of the
        ' connection string, with a backslash added. "X=D:\p\q.db" gives "D:\p\". If no separator
        ' follows the '=', the length goes negative and Substring throws.
        projectPath = projectPath.Substring(projectPath.IndexOf("="c) + 1, projectPath.LastIndexOfAny("\/".ToCharArray()) - projectPath.IndexOf("="c) - 1) & "\"

        zwfno = srcCad.GetRealFno(1, 98)
        InitLayer(srcCad, "临时图层", projectPath)

        ' The view must be set before the SrcToReal calls below, because those conversions depend
        ' on it.
        srcCad.SetCurView(5000000, 5000000, 1 / 4)

        ' Grid corners are the panel's screen points inset 100 pixels from each edge, converted to
        ' real coordinates.
        spt = srcCad.SrcToReal(New Point(100, 100))
        ept = srcCad.SrcToReal(New Point(pnlsrc.Size.Width - 100, pnlsrc.Size.Height - 100))

        ' The label segment starts 100 units below the grid's first corner and runs 100 units to
        ' the right; CalcLabPos centres the text over it.
        tmppos1 = spt
        tmppos2 = spt

        tmppos1.X = tmppos1.X
        tmppos1.Y = tmppos1.Y - 100

        tmppos2.X = tmppos1.X + 100
        tmppos2.Y = tmppos1.Y

        AddFont(tmppos1, tmppos2)

        DrawWidthLine(spt, ept)
        DrawHeightLine(spt, ept)

    End Sub


    Private Sub DrawWidthLine(ByVal bpt As PointDouble, ByVal ept As PointDouble)
        Dim num As Integer
        Dim spt As PointDouble
        Dim tmpept As PointDouble
        Dim i As Integer

        ' Integer assignment rounds: a span of 1000 gives num 10, so the loop draws 9 lines at
        ' bpt.X+100 to bpt.X+900; num of 1 or less draws none.
        num = (ept.X - bpt.X) / 100
        spt = bpt
        tmpept = ept
        For i = 0 To num - 2
            spt.X = spt.X + 100
            tmpept.X = spt.X
            AddLine(zwfno, spt, tmpept)
        Next

    End Sub


    Private Sub DrawHeightLine(ByVal bpt As PointDouble, ByVal ept As PointDouble)
        Dim num As Integer
        Dim spt As PointDouble
        Dim tmpept As PointDouble
        Dim i As Integer

        ' A height of 700 gives num 7 and 6 lines at ept.Y+100 to ept.Y+600.
        num = (bpt.Y - ept.Y) / 100
        spt = bpt
        tmpept = ept
        For i = 0 To num - 2
            tmpept.Y = tmpept.Y + 100
            spt.Y = tmpept.Y
            AddLine(zwfno, spt, tmpept)
        Next

    End Sub

    ''' <summary>
    ''' Wraps a collection of blocks into one UnionBlock on layer fno, so they select and save as a
    ''' group.
    ''' </summary>
    Public Function AddUnion(ByVal fno As Integer, ByVal Objs As Collection) As CadLib.UnionBlock
        Dim newrec As CadLib.GraphyRec
        Dim union As CadLib.UnionBlock

        newrec = New CadLib.GraphyRec
        ' A fid is taken even when the union is not appended; with Nothing or an empty collection
        ' the returned union is not on any layer.
        newrec.fid = ProjFid.NextVal()

        union = New CadLib.UnionBlock
        If Objs Is Nothing = False Then
            If Objs.Count > 0 Then
                union.PenCode = 1
                union.data = Objs
                srcCad.AppendObject(fno, union, newrec)


            End If

        End If

        Return union

    End Function

    ''' <summary>
    ''' Appends a two-point polyline with a fresh fid to the given layer.
    ''' </summary>
    Private Sub AddLine(ByVal fno As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim pline As CadLib.PolyLineBlock
        Dim dpts(1) As CadLib.PointDouble
        Dim bmp As CadLib.GraphicsBlock
        Dim newrec As CadLib.GraphyRec

        pline = New CadLib.PolyLineBlock
        pline.PenCode = 1
        ' Arrays are reference types, so filling dpts after this assignment still fills pline.ps.
        pline.ps = dpts

        dpts(0) = pt1
        dpts(1) = pt2

        newrec = New CadLib.GraphyRec
        newrec.fid = ProjFid.NextVal()

        srcCad.AppendObject(fno, pline, newrec)


        bmp = srcCad.GetObjValue(fno, newrec.fid)
        If bmp Is Nothing Then
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Appends an arc given by centre, radius and angles; the angles are stored mirrored.
    ''' </summary>
    Public Sub AddArc(ByVal fno As Integer, ByVal Orig As PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim arc As ArcBlock
        Dim newrec As GraphyRec

        arc = New ArcBlock
        arc.PenCode = 1
        ' Start 30 and end 120 are stored as StartAng 240 and EndAng 330; Savedate applies the
        ' same 360-minus swap to get 30 and 120 back.
        arc.StartAng = 360 - EndAngle
        arc.EndAng = 360 - StartAngle
        ' The bounding box is the square of side 2r around the centre, which is how Savedate
        ' recovers centre and radius.
        arc.DblMbr.XMin = Orig.X - r
        arc.DblMbr.YMin = Orig.Y - r
        arc.DblMbr.XMax = Orig.X + r
        arc.DblMbr.YMax = Orig.Y + r

        newrec = New GraphyRec
        newrec.fid = ProjFid.NextVal()
        srcCad.AppendObject(fno, arc, newrec)
    End Sub

    ''' <summary>
    ''' Adds the fixed grid-spacing label to the grid layer, placed over the segment pt1–pt2 with a
    ''' 200-unit lift.
    ''' </summary>
    Private Sub AddFont(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim txt As TextObjectBlock
        Dim newrec As GraphyRec

        txt = New TextObjectBlock
        txt.TextSize = 50
        txt.TextStr = "100"
        txt.PenCode = 1

        CalcLabPos(txt, pt1, pt2, 200)

        newrec = New GraphyRec
        newrec.fid = ProjFid.NextVal()
        newrec.caption = "栅格间距100"
        srcCad.AppendObject(zwfno, txt, newrec)

    End Sub

    ''' <summary>
    ''' Adds a text label to the given layer; the caption equals the text so GetbzName can read
    ''' numbers back from it.
    ''' </summary>
    Private Sub AddFont(ByVal fno As Integer, ByVal pt As PointDouble, ByVal name As String)
        Dim txt As CadLib.TextObjectBlock
        Dim newrec As CadLib.GraphyRec

        txt = New CadLib.TextObjectBlock
        txt.TextSize = 50
        txt.TextStr = name
        txt.PenCode = 1

        ' Both ends are the click point and no lift is added, so the text centre moves only half
        ' the text height from that point.
        CalcLabPos(txt, pt, pt, 0)

        newrec = New CadLib.GraphyRec
        newrec.fid = ProjFid.NextVal()
        newrec.caption = name
        srcCad.AppendObject(fno, txt, newrec)

    End Sub

    ''' <summary>
    ''' Sets the text's angle and position so it sits centred beside the segment pt1–pt2, lifted by
    ''' half its measured height plus Hight.
    ''' </summary>
    Public Sub CalcLabPos(ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim labwidth As Double
        Dim labheight As Double
        Dim labDegree As Double
        Dim centerpt As PointDouble
        Dim p As Drawing2D.GraphicsPath
        Dim mbr As RectangleF
        Dim sizeObj As New SizeF
        Dim degreex As Double
        Dim rdegree As Double

        p = New Drawing2D.GraphicsPath

        ' The text is measured as an outline path in Arial at its TextSize, and the bounds give
        ' the width and height used below.
        Using ff As New FontFamily("arial")
            p.AddString(obj.TextStr, ff, 2, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        End Using
        mbr = p.GetBounds()
        p.Dispose()


        sizeObj.Width = mbr.Width
        sizeObj.Height = mbr.Height


        labwidth = sizeObj.Width
        labheight = sizeObj.Height / 2 + Hight

        labDegree = 0

        ' The stored text angle is folded so it never reads upside down: 30 becomes -30, 120
        ' becomes 60, and 210 first becomes 30 and then -30.
        obj.Angle = Func.ComponentMath.GetLineAngle(pt1, pt2)
        If obj.Angle = 360 Then
            obj.Angle = 0
        End If
        labDegree = obj.Angle

        If obj.Angle > 180 AndAlso obj.Angle < 360 Then

            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle < 90 Then
            obj.Angle = -obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If


        ' Offset direction is the segment angle plus 90, folded into 0 to 179: 0 gives 90, and 120
        ' gives 210, which folds to 30.
        labDegree = labDegree + 90
        If labDegree >= 360 Then
            labDegree = labDegree - 360
        ElseIf labDegree >= 180 Then
            labDegree = labDegree - 180
        End If

        rdegree = labDegree * Math.PI / 180

        centerpt.X = (pt1.X + pt2.X) / 2
        centerpt.Y = (pt1.Y + pt2.Y) / 2

        centerpt.X = centerpt.X + labheight * Math.Cos(rdegree)
        ' The Y offset is made non-negative, so the label goes to the larger-Y side of the
        ' segment.
        centerpt.Y = centerpt.Y + System.Math.Abs(labheight * Math.Sin(rdegree))


        ' The text's left edge starts half its width left of the centre, then is turned about the
        ' centre by labDegree - 90; a horizontal segment turns by 0.
        obj.X = centerpt.X - labwidth / 2
        obj.Y = centerpt.Y

        degreex = labDegree - 90
        Dim pt As New PointDouble(obj.X, obj.Y)
        Func.ComponentMath.RotatePoint(pt, degreex, centerpt)
        obj.X = pt.X
        obj.Y = pt.Y


    End Sub

    ''' <summary>
    ''' Order matters: the canvas must exist before DrawAxes draws, and DrawAreaObj needs srcCad
    ''' before it is created.
    ''' </summary>
    Public Sub DefindAreaDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        InitForm(Me, Me.pnlsrc)

        DrawAxes()

        DrawAreaObj = New DrawAreaModleClass
        DrawAreaObj.subInit(srcCad, False)

        srcCad.Repaint(1)

    End Sub

    ''' <summary>
    ''' A right click ends the current step: mode 1 commits the drawn shapes, mode 2 resets
    ''' selection, mode 3 returns to mode 0.
    ''' </summary>
    Public Sub ComponentRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim i As Integer
        Dim SpointD As PointDouble
        Dim EpointD As PointDouble
        Dim j As Integer
        Dim OrgPoint As PointDouble
        Dim SpointD1 As PointDouble
        Dim EpointD1 As PointDouble

        Select Case Eventtype
            Case 1
                Dim LineObjs() As LineShape = Nothing
                Dim arcObjs() As ArcShape = Nothing
                ' The shapes collected by DrawAreaObj become real objects on layer fno: each line
                ' as a polyline, each arc through AddArc.
                DrawAreaObj.GetLineArcObjs(LineObjs, arcObjs)
                If LineObjs Is Nothing = False Then
                    For i = 0 To LineObjs.Length - 1
                        SpointD = LineObjs(i).Pt1
                        EpointD = LineObjs(i).Pt2

                        AddLine(fno, SpointD, EpointD)
                    Next
                End If

                If arcObjs Is Nothing = False Then
                    For j = 0 To arcObjs.Length - 1
                        SpointD1 = Func.ComponentMath.GetExtendPt(arcObjs(j).OriginPt, arcObjs(j).StartAngle, arcObjs(j).Radius)
                        EpointD1 = Func.ComponentMath.GetExtendPt(arcObjs(j).OriginPt, arcObjs(j).EndAngle, arcObjs(j).Radius)
                        OrgPoint = Func.ComponentMath.GetExtendPt(arcObjs(j).OriginPt, (arcObjs(j).StartAngle + arcObjs(j).EndAngle) / 2, arcObjs(j).Radius)

                        AddArc(fno, arcObjs(j).OriginPt, arcObjs(j).Radius, arcObjs(j).StartAngle, arcObjs(j).EndAngle)

                    Next

                End If
                srcCad.Repaint(1)

                ' A fresh DrawAreaObj is created, so the next drawing starts empty and
                ' already-committed shapes are not added again.
                SetEvent(1)
                SetDrawLineInitState()

            Case 2
                SetEvent(2)
                SetBZLineInitState()
            Case 3
                SetEvent(0)
        End Select

    End Sub

    ''' <summary>
    ''' The left-click action depends on Eventtype: mode 1 passes the click on, mode 2 builds a tick
    ''' line from the selected segment, mode 3 places the next numbered label.
    ''' </summary>
    Public Sub ComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        Select Case Eventtype
            Case 1
                DrawAreaObj.subLeftClick(X, Y, ret)
            Case 2
                ' With nothing selected, this click only selects and switches to the point tool;
                ' the next click then finds the selection and builds the line.
                If srcCad.SelectFno Is Nothing Then
                    srcCad.GetSelectedObj()
                    srcCad.SetTool(ToolInfo.WallColumn, Nothing, True)
                    Exit Sub
                End If

                Dim bmp As GraphicsBlock
                bmp = srcCad.GetObjValue(srcCad.SelectFno(0), srcCad.SelectFid(0))
                If TypeOf (bmp) Is CadLib.PolyLineBlock Then
                    Dim OrgPoint As PointDouble
                    Dim SpointD As PointDouble
                    Dim EpointD As PointDouble

                    Dim degree As Double

                    Dim wallOrigPt As PointDouble
                    Dim walllen As Double

                    Dim pt1 As PointDouble
                    Dim pt2 As PointDouble
                    Dim pt3 As PointDouble
                    Dim pt4 As PointDouble

                    Dim pts() As PointDouble
                    Dim objs As Collection

                    pt1 = Nothing
                    pt2 = Nothing
                    ' The offset distance is the trace point's distance from the foot of its
                    ' perpendicular on the selected segment.
                    bmp.GetBegEndPoint(pt1, pt2)
                    wallOrigPt = srcCad.TraceReal(0)

                    OrgPoint = Func.ComponentMath.NormalLineInterSect(wallOrigPt, pt1, pt2)

                    walllen = Func.ComponentMath.CalcDistance(OrgPoint, wallOrigPt)
                    degree = Func.ComponentMath.GetLineAngle(wallOrigPt, OrgPoint)


                    ' Both ends move by that distance along the angle from the trace point to the
                    ' foot, so the new line is parallel to the segment.
                    SpointD = Func.ComponentMath.GetExtendPt(pt1, degree, walllen)
                    EpointD = Func.ComponentMath.GetExtendPt(pt2, degree, walllen)

                    ReDim pts(1)
                    pts(0) = SpointD
                    pts(1) = EpointD


                    degree = Func.ComponentMath.GetLineAngle(pts(0), pts(1))

                    ' Each end gets a tick 40 units long, 20 to each side, at right angles to the
                    ' new line.
                    pt1 = Func.ComponentMath.GetExtendPt(pts(0), degree + 90, 20)
                    pt2 = Func.ComponentMath.GetExtendPt(pts(0), degree - 90, 20)

                    pt3 = Func.ComponentMath.GetExtendPt(pts(1), degree + 90, 20)
                    pt4 = Func.ComponentMath.GetExtendPt(pts(1), degree - 90, 20)

                    objs = New Collection
                    objs.Add(Func.LayerObjectClass.ConstructGraphy(pts(0), pts(1)))
                    objs.Add(Func.LayerObjectClass.ConstructGraphy(pt1, pt2))
                    objs.Add(Func.LayerObjectClass.ConstructGraphy(pt3, pt4))
                    ' The line and both ticks go to layer fno+1 as one union, so Savedate writes
                    ' them as a group of ccline rows.
                    AddUnion(fno + 1, objs)
                    srcCad.Repaint(1)



                ElseIf TypeOf (bmp) Is CadLib.ArcBlock Then

                End If
                SetEvent(2)
                SetBZLineInitState()
            Case 3
                Dim Name As String
                Name = GetbzName()
                AddFont(fno + 2, srcCad.TraceReal(0), Name)
                srcCad.Repaint(1)
        End Select
    End Sub
    ''' <summary>
    ''' Returns the next label name: "L" plus one more than the largest number after the first
    ''' character of any caption on fno+2.
    ''' </summary>
    Private Function GetbzName() As String
        Dim objids() As Integer = Nothing
        srcCad.GetAllObjs(fno + 2, objids)

        If objids Is Nothing Then
            Return "L1"
        End If

        Dim retindex As Integer = 0
        Dim Mrec As CadLib.GraphyRec
        Dim MName As String
        For i As Integer = 0 To objids.Length - 1

            Mrec = New CadLib.GraphyRec

            srcCad.GetObjValue(fno + 2, objids(i), Mrec)
            ' Captions shorter than two characters or with a non-numeric tail are ignored: "L1",
            ' "L4" and "X" give "L5", and an empty layer gives "L1".
            If Mrec.caption IsNot Nothing AndAlso Mrec.caption.Length > 1 Then
                MName = Mrec.caption.Substring(1, Mrec.caption.Length - 1)
                If IsNumeric(MName) Then
                    If CInt(MName) > retindex Then
                        retindex = CInt(MName)
                    End If
                End If

            End If

        Next


        Return "L" & (retindex + 1).ToString()
    End Function


    ''' <summary>
    ''' Key presses reach DrawAreaObj in mode 1, re-select in mode 2, do nothing in mode 3, and
    ''' reset the canvas in any other mode.
    ''' </summary>
    Public Sub ComponentKeyPress(ByVal key As Integer)
        Select Case Eventtype
            Case 1
                DrawAreaObj.subKeyPress(key)
            Case 2
                srcCad.GetSelectedObj()
            Case 3

            Case Else
                SetNoneState()
        End Select
    End Sub

    ''' <summary>
    ''' Mouse moves draw previews straight onto the canvas graphics: the tick line in green for mode
    ''' 2 and a square cursor in red for mode 3.
    ''' </summary>
    Public Sub ComponentMouseMove(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim OrgPoint As PointDouble
        Dim SpointD As PointDouble
        Dim EpointD As PointDouble
        Dim wallOrigPt As PointDouble
        Dim walllen As Double
        Dim degree As Double
        Dim pt1 As PointDouble
        Dim pt2 As PointDouble
        Dim pt3 As PointDouble
        Dim pt4 As PointDouble

        Select Case Eventtype
            Case 1
                DrawAreaObj.subMouseMove(New Point(X, Y))
            Case 2
                ' The preview repeats the left-click geometry, but it uses the live cursor
                ' position instead of the stored trace point.
                If srcCad.SelectFid Is Nothing = False Then
                    Dim bmp As GraphicsBlock
                    bmp = srcCad.GetObjValue(srcCad.SelectFno(0), srcCad.SelectFid(0))
                    If TypeOf (bmp) Is CadLib.PolyLineBlock Then
                        Dim SRpt1 As PointDouble
                        Dim SRpt2 As PointDouble
                        bmp.GetBegEndPoint(SRpt1, SRpt2)
                        wallOrigPt = srcCad.SrcToReal(New Point(X, Y))
                        OrgPoint = Func.ComponentMath.NormalLineInterSect(wallOrigPt, SRpt1, SRpt2)
                        walllen = Func.ComponentMath.CalcDistance(OrgPoint, wallOrigPt)
                        degree = Func.ComponentMath.GetLineAngle(wallOrigPt, OrgPoint)

                        SpointD = Func.ComponentMath.GetExtendPt(SRpt1, degree, walllen)
                        EpointD = Func.ComponentMath.GetExtendPt(SRpt2, degree, walllen)

                        ' The six points, drawn as one connected polyline, trace the start tick,
                        ' the main line and the end tick in turn.
                        Dim pts(5) As PointDouble
                        pts(0) = SpointD
                        pts(1) = EpointD


                        degree = Func.ComponentMath.GetLineAngle(pts(0), pts(1))

                        pt1 = Func.ComponentMath.GetExtendPt(SpointD, degree + 90, 20)
                        pt2 = Func.ComponentMath.GetExtendPt(SpointD, degree - 90, 20)

                        pt3 = Func.ComponentMath.GetExtendPt(EpointD, degree + 90, 20)
                        pt4 = Func.ComponentMath.GetExtendPt(EpointD, degree - 90, 20)
                        pts(0) = pt1
                        pts(1) = pt2
                        pts(2) = SpointD
                        pts(3) = EpointD
                        pts(4) = pt3
                        pts(5) = pt4

                        DrawSrc(pts, Pens.Green)
                    ElseIf TypeOf (bmp) Is CadLib.ArcBlock Then

                    End If

                End If

            ' A closed 100-by-100 square centred on the cursor; the fifth point repeats the first
            ' to close it.
            Case 3
                Dim pts(4) As PointDouble
                Dim ptr As PointDouble
                ptr = srcCad.SrcToReal(New Point(X, Y))
                pts(0).X = ptr.X - 50
                pts(0).Y = ptr.Y + 50
                pts(1).X = ptr.X - 50
                pts(1).Y = ptr.Y - 50
                pts(2).X = ptr.X + 50
                pts(2).Y = ptr.Y - 50
                pts(3).X = ptr.X + 50
                pts(3).Y = ptr.Y + 50

                pts(4) = pts(0)
                DrawSrc(pts, Pens.Red)

        End Select
    End Sub

    ''' <summary>
    ''' Clears tip, cursor, selection and tool, then repaints.
    ''' </summary>
    Private Sub SetNoneState()
        srcCad.SetTipInfo(CadLib.TipType.None, "", "")
        srcCad.SetCursor(CadLib.CursorType.None)
        srcCad.ClearSelected(True)
        srcCad.SetTool(CadLib.ToolInfo.None, Nothing, True)

        srcCad.Repaint(1)
    End Sub

    ''' <summary>
    ''' Restricts picking to layer fno and sets Eventtype back to 0.
    ''' </summary>
    Private Sub SetInitState()
        srcCad.SetTool(CadLib.ToolInfo.Cell, New Integer() {fno}, True)
        srcCad.SetTipInfo(CadLib.TipType.MouseMove, "按顺序选择钢筋", "")
        srcCad.SetCursor(CadLib.CursorType.Default)

        srcCad.ClearSelected(True)

        Eventtype = 0
    End Sub

    ''' <summary>
    ''' Switches to the point-picking tool used for placing labels in mode 3.
    ''' </summary>
    Private Sub SetBZInitState()
        srcCad.SetTool(CadLib.ToolInfo.WallColumn, Nothing, True)
        srcCad.SetTipInfo(CadLib.TipType.MouseMove, "选择插入点", "")
        srcCad.SetCursor(CadLib.CursorType.None)
    End Sub

    ''' <summary>
    ''' Restricts picking to layer fno, so only drawn segments can be chosen for a tick line.
    ''' </summary>
    Private Sub SetBZLineInitState()

        srcCad.SetTool(CadLib.ToolInfo.Cell, New Integer() {fno}, True)
        srcCad.SetTipInfo(CadLib.TipType.MouseMove, "选择钢筋段", "")
        srcCad.SetCursor(CadLib.CursorType.Default)

        ' Clearing the trace points makes TraceReal(0) on the next click the newly picked point.
        srcCad.ResetTracePS()
        srcCad.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' Replaces DrawAreaObj and switches to the polyline tool for mode 1.
    ''' </summary>
    Private Sub SetDrawLineInitState()

        DrawAreaObj = New DrawAreaModleClass
        DrawAreaObj.subInit(srcCad, False)

        srcCad.SetTool(CadLib.ToolInfo.PLineTool, Nothing, True)
        srcCad.SetTipInfo(CadLib.TipType.MouseMove, "绘制线", "")
        srcCad.SetCursor(CadLib.CursorType.None)

    End Sub

    ''' <summary>
    ''' Draws consecutive points as connected segments after converting them to screen pixels; fewer
    ''' than two points draws nothing.
    ''' </summary>
    Public Sub DrawSrc(ByVal ps() As PointDouble, ByVal srcPen As Pen)
        If ps Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To ps.Length - 2
            Dim SpointD As Point
            Dim EpointD As Point
            SpointD = Func.ComponentMath.PointDblToPoint(srcCad.RealToSrc(ps(i)))
            EpointD = Func.ComponentMath.PointDblToPoint(srcCad.RealToSrc(ps(i + 1)))

            srcCad.g.DrawLine(srcPen, SpointD, EpointD)

        Next


    End Sub
    ''' <summary>
    ''' Draws an arc in screen space from a real centre, radius and angles, using the same mirrored
    ''' angles as AddArc.
    ''' </summary>
    Public Sub DrawSrc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal userpen As Pen)
        Dim PsAng As Double
        Dim nP As PointDouble

        nP = New PointDouble
        ' The screen radius is the converted distance from the centre to a point one radius to its
        ' left, which keeps it correct at any zoom.
        nP.X = OriginPt.X - Radius
        nP.Y = OriginPt.Y

        OriginPt = srcCad.RealToSrc(OriginPt)
        nP = srcCad.RealToSrc(nP)
        Radius = Func.ComponentMath.CalcDistance(nP, OriginPt)

        If Radius = 0 Then
            Exit Sub
        End If

        ' Start 30 and end 120 become start 240 with a sweep of 90.
        PsAng = 0
        PsAng = 360 - eAng
        eAng = 360 - sAng
        sAng = PsAng
        PsAng = eAng - sAng


        srcCad.g.DrawArc(userpen, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(sAng), CSng(PsAng))

    End Sub

    ''' <summary>
    ''' Writes one header row, then one row per line or arc on fno, per union member on fno+1, and
    ''' per label on fno+2, all keyed by the new gjid.
    ''' </summary>
    Private Sub Savedate()

        ' The header row is inserted first, so every child row has a gjid to refer to.
        gjid = Func.DBOperationClass.GetTableNextID("pub_cpt_zdygjname")

        Insertpub_cpt_zdygjname(gjid, gjname)

        Dim objids() As Integer = Nothing
        Dim i As Integer
        Dim obj As CadLib.GraphicsBlock
        Dim pts() As CadLib.PointDouble
        Dim objs As Collection
        Dim j As Integer
        Dim objline As CadLib.GraphicsBlock
        Dim pt1 As CadLib.PointDouble
        Dim pt2 As CadLib.PointDouble

        Dim pt3 As CadLib.PointDouble
        Dim p As CadLib.PointDouble

        ' A union is expanded into its members; lines become IsLine 1 rows with two points, and
        ' arcs become IsLine 0 rows with start, end and mid points.
        srcCad.GetAllObjs(fno, objids)
        If objids Is Nothing = False Then
            For i = 0 To objids.Length - 1
                obj = srcCad.GetObjValue(fno, objids(i))
                If TypeOf obj Is CadLib.UnionBlock Then
                    objs = CType(obj, CadLib.UnionBlock).data
                Else
                    ' A lone line or arc is saved as the only member of its own list.
                    objs = New Collection
                    objs.Add(obj)
                End If
                For j = 1 To objs.Count
                    objline = CType(objs(j), CadLib.GraphicsBlock)
                    If TypeOf objline Is CadLib.PolyLineBlock Then
                        pt1 = Nothing
                        pt2 = Nothing
                        objline.GetBegEndPoint(pt1, pt2)
                        Insertpub_cpt_ZDYgjgraphy(gjid, 1, pt1.X, pt1.Y, pt2.X, pt2.Y)
                    ElseIf TypeOf objline Is CadLib.ArcBlock Then
                        ' Centre and radius come from the bounding box, and the angles undo
                        ' AddArc's mirror: StartAng 240 and EndAng 330 give 30 and 120, with the
                        ' midpoint at 75.
                        pt1 = Func.ComponentMath.GetOriginPtByMbr(objline.DblMbr)
                        Dim Radius As Double = Func.ComponentMath.GetRadiusByMbr(objline.DblMbr)
                        Dim startAng As Double = 360 - CType(objline, CadLib.ArcBlock).EndAng
                        Dim endAng As Double = 360 - CType(objline, CadLib.ArcBlock).StartAng

                        pt2 = Func.ComponentMath.GetExtendPt(pt1, startAng, Radius)
                        pt3 = Func.ComponentMath.GetExtendPt(pt1, endAng, Radius)
                        p = Func.ComponentMath.GetExtendPt(pt1, (startAng + endAng) / 2, Radius)
                        Insertpub_cpt_ZDYgjgraphy(gjid, 0, pt2.X, pt2.Y, pt3.X, pt3.Y, p.X, p.Y)

                    End If

                Next

            Next


        End If

        objids = Nothing
        ' Only union members are saved from this layer; a lone polyline's points are read but no
        ' row is written for it.
        srcCad.GetAllObjs(fno + 1, objids)
        If objids Is Nothing = False Then
            For i = 0 To objids.Length - 1
                obj = srcCad.GetObjValue(fno + 1, objids(i))
                If TypeOf obj Is CadLib.PolyLineBlock Then
                    pts = CType(obj, CadLib.PolyLineBlock).ps
                ElseIf TypeOf obj Is CadLib.ArcBlock Then
                    ' Stand-alone arcs on this layer are skipped.
                    Continue For
                ElseIf TypeOf obj Is CadLib.UnionBlock Then
                    objs = CType(obj, CadLib.UnionBlock).data
                    For j = 1 To objs.Count
                        objline = CType(objs(j), CadLib.GraphicsBlock)
                        If TypeOf objline Is CadLib.PolyLineBlock Then
                            pt1 = Nothing
                            pt2 = Nothing
                            objline.GetBegEndPoint(pt1, pt2)
                            Insertpub_cpt_ZDYgjccline(gjid, 1, pt1.X, pt1.Y, pt2.X, pt2.Y)
                        ElseIf TypeOf objline Is CadLib.ArcBlock Then
                            pt1 = Func.ComponentMath.GetOriginPtByMbr(objline.DblMbr)
                            Dim Radius As Double = Func.ComponentMath.GetRadiusByMbr(objline.DblMbr)
                            Dim startAng As Double = 360 - CType(objline, CadLib.ArcBlock).EndAng
                            Dim endAng As Double = 360 - CType(objline, CadLib.ArcBlock).StartAng

                            pt2 = Func.ComponentMath.GetExtendPt(pt1, startAng, Radius)
                            pt3 = Func.ComponentMath.GetExtendPt(pt1, endAng, Radius)
                            p = Func.ComponentMath.GetExtendPt(pt1, (startAng + endAng) / 2, Radius)
                            Insertpub_cpt_ZDYgjccline(gjid, 0, pt2.X, pt2.Y, pt3.X, pt3.Y, p.X, p.Y)

                        End If
                    Next
                End If

            Next
        End If

            objids = Nothing
            ' Each text object is saved with its string as the name, an empty value and its
            ' position.
            srcCad.GetAllObjs(fno + 2, objids)
            Dim txt As CadLib.TextObjectBlock
            Dim textpt As CadLib.PointDouble
            Dim tname As String
            If objids Is Nothing = False Then
                For i = 0 To objids.Length - 1
                    txt = srcCad.GetObjValue(fno + 2, objids(i))
                    textpt = New CadLib.PointDouble(txt.X, txt.Y)
                    tname = txt.TextStr
                    Insertpub_cpt_ZDYgjblname(gjid, tname, "", textpt.X, textpt.Y)
                Next
            End If


    End Sub


    ''' <summary>
    ''' Inserts the header row; the parameters must follow the table's column order, since the
    ''' statement has no column list.
    ''' </summary>
    Private Sub Insertpub_cpt_zdygjname(ByVal id As Integer, ByVal name As String)
        Dim Sql As String
        Sql = "insert into pub_cpt_zdygjname values (?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)

        If g_db.ExecSQLPara(Sql, True, "保存自定义截面图形类型出错！", CommandType.Text) = False Then Exit Sub
    End Sub

    ''' <summary>
    ''' Coordinates are Integer parameters, so Double values are rounded on the call, with ties
    ''' going to the even number (12.5 becomes 12); lines leave x3 and y3 at 0.
    ''' </summary>
    Private Sub Insertpub_cpt_ZDYgjccline(ByVal Pid As Integer, ByVal IsLine As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, Optional ByVal x3 As Integer = 0, Optional ByVal y3 As Integer = 0)
        Dim Sql As String
        Sql = "insert into pub_cpt_ZDYgjccline values (?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(IsLine, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x2, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y2, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x3, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y3, Nothing, Nothing, Nothing)

        If g_db.ExecSQLPara(Sql, True, "保存自定义截面信息出错！", CommandType.Text) = False Then Exit Sub
    End Sub
    ''' <summary>
    ''' Same layout and rounding as the ccline insert, but into the shape table used for layer fno.
    ''' </summary>
    Private Sub Insertpub_cpt_ZDYgjgraphy(ByVal Pid As Integer, ByVal IsLine As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, Optional ByVal x3 As Integer = 0, Optional ByVal y3 As Integer = 0)
        Dim Sql As String
        Sql = "insert into pub_cpt_ZDYgjgraphy values (?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(IsLine, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x2, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y2, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x3, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y3, Nothing, Nothing, Nothing)

        If g_db.ExecSQLPara(Sql, True, "保存自定义截面信息出错！", CommandType.Text) = False Then Exit Sub
    End Sub

    ''' <summary>
    ''' Label row: parent id, name, value and integer position, in table column order.
    ''' </summary>
    Private Sub Insertpub_cpt_ZDYgjblname(ByVal Pid As Integer, ByVal name As String, ByVal value As String, ByVal x As Integer, ByVal y As Integer)
        Dim Sql As String
        Sql = "insert into pub_cpt_ZDYgjblname values (?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(x, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(y, Nothing, Nothing, Nothing)

        If g_db.ExecSQLPara(Sql, True, "保存自定义截面信息出错！", CommandType.Text) = False Then Exit Sub
    End Sub

    ''' <summary>
    ''' Only changes the mode; callers also call a Set...State method to set the matching tool and
    ''' cursor.
    ''' </summary>
    Public Sub SetEvent(ByVal type As Integer)
        Eventtype = type
    End Sub

    ''' <summary>
    ''' Enters mode 1 with an empty line-drawing helper.
    ''' </summary>
    Private Sub ToolStripBtngj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtngj.Click
        SetEvent(1)
        SetDrawLineInitState()
    End Sub

    ''' <summary>
    ''' Enters mode 2 and restricts picking to layer fno.
    ''' </summary>
    Private Sub ToolStripBtnbz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnbz.Click
        SetEvent(2)
        SetBZLineInitState()
    End Sub

    ''' <summary>
    ''' Enters mode 3 with the point tool.
    ''' </summary>
    Private Sub ToolStripBtnbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnbl.Click
        SetEvent(3)
        SetBZInitState()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub


    ''' <summary>
    ''' Collects endpoints of every line and the end points of every arc, then sets mbr to their
    ''' bounding rectangle.
    ''' </summary>
    Private Sub GetRectArea(ByVal Lineobjs() As LineShape, ByVal ArcObjs() As ArcShape, ByRef mbr As CadLib.MBRVar)
        Dim ptmp() As CadLib.PointDouble = Nothing
        Dim k As Integer
        Dim i As Integer
        If Lineobjs Is Nothing = False Then
            For k = 0 To Lineobjs.Length - 1
                If ptmp Is Nothing Then
                    ReDim ptmp(1)
                Else
                    ' The array grows by two slots for each shape: after one line it holds 2
                    ' points, after two it holds 4.
                    ReDim Preserve ptmp(ptmp.Length + 1)
                End If
                ptmp(ptmp.Length - 2) = Lineobjs(k).Pt1
                ptmp(ptmp.Length - 1) = Lineobjs(k).pt2
            Next
        End If
        If ArcObjs Is Nothing = False Then
            For i = 0 To ArcObjs.Length - 1
                If ptmp Is Nothing Then
                    ReDim ptmp(1)
                Else
                    ReDim Preserve ptmp(ptmp.Length + 1)
                End If
                ptmp(ptmp.Length - 2) = Func.ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ptmp(ptmp.Length - 1) = Func.ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).EndAngle, ArcObjs(i).Radius)

            Next
        End If


        ' With no shapes at all, mbr is left as passed in.
        If ptmp Is Nothing Then
            Exit Sub
        End If

        Func.LayerObjectClass.GetMbrValue(ptmp, mbr)
    End Sub

    ''' <summary>
    ''' Computes the scale and centre that fit the shapes' bounding box into bmp with 60 pixels of
    ''' horizontal margin and 40 of vertical.
    ''' </summary>
    Private Sub Drawbmp(ByVal lineObjs As LineShape(), ByVal arcObjs As ArcShape(), ByVal bmp As Bitmap)
        Dim mbr As New CadLib.MBRVar
        GetRectArea(lineObjs, arcObjs, mbr)

        Dim orign As PointDouble
        Dim width As Integer
        Dim height As Integer

        width = mbr.XMax - mbr.XMin
        height = mbr.YMax - mbr.YMin

        Dim rate As Double
        Dim rate1 As Single

        ' The larger ratio wins: a 600×200 box in a 360×240 bitmap gives 600/300 = 2 and 200/200 =
        ' 1, so the rate is 2.
        rate = CSng(width / (bmp.Width - 60))
        rate1 = height / (bmp.Height - 40)

        If rate1 > rate Then
            rate = rate1
        End If

        orign.X = (mbr.XMax + mbr.XMin) / 2
        orign.Y = (mbr.YMax + mbr.YMin) / 2


    End Sub

    ''' <summary>
    ''' Maps a real point to bitmap pixels with OrigPt at the bitmap centre, dividing by Rate and
    ''' flipping Y: with Rate 2, a 360×240 bitmap and origin (100,100), the point (160,120) becomes
    ''' (210,110).
    ''' </summary>
    Private Function TransPoint(ByVal RealPt As PointDouble, ByVal OrigPt As PointDouble, ByVal Rate As Double) As PointDouble
        Dim nPoint As PointDouble
        nPoint.X = CSng((RealPt.X - OrigPt.X) / Rate + bmp.Width / 2)
        nPoint.Y = CSng(-(RealPt.Y - OrigPt.Y) / Rate + bmp.Height / 2)

        TransPoint = nPoint
        Return TransPoint
    End Function

End Class
