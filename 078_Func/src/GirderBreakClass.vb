' Keeps a CAD layer of line and arc pieces cut at every crossing. Each line or arc given to
' DrawLine or DrawArc first trims or removes existing pieces it overlaps (YCLLine, YCLArc). It is
' then cut at its crossings with the other objects in its bounding box, and those objects are cut
' at the same points (LineBreak, ArcBreak). ApendGirder writes every resulting piece as a new
' object and only then deletes the originals. The cutting works on per-call buffers shared by
' these methods and emptied by SetInitState, and it needs CadObj and fno set first, by Init or by
' a DrawObj overload.
Imports CadLib

Public Class GirderBreakClass

    ''' <summary>
    ''' Line pieces under work, two entries per piece: piece k runs from MediPs(2k) to MediPs(2k+1)
    ''' and matches SelectFids(k) and SelectTypes(k).
    ''' </summary>
    Public MediPs() As PointDouble = Nothing
    Public SelectTypes() As Integer = Nothing
    ''' <summary>
    ''' Per line piece: -1 marks a piece of the newly drawn line, a positive value is the fid of the
    ''' existing line it came from (several pieces may share one), and 0 is skipped by ApendGirder.
    ''' </summary>
    Public SelectFids() As Integer = Nothing
    ''' <summary>
    ''' Arc pieces in working angles (StartAngle = 360 - stored EndAng, EndAngle = 360 - stored
    ''' StartAng), matching ArcSelectFids and ArcSelectTypes index for index, with the same -1 / fid
    ''' / 0 meaning as the line buffers.
    ''' </summary>
    Public MidArcs() As ArcShape = Nothing
    Public ArcSelectFids() As Integer = Nothing
    Public ArcSelectTypes() As Integer = Nothing
    ''' <summary>
    ''' The arc being drawn, in working angles, set by DrawArc and read by YCLArc, ArcBreak and the
    ''' arc cutting steps.
    ''' </summary>
    Public rArcs As New ArcShape
    ''' <summary>
    ''' Crossing points of the new line or arc with existing pieces, held once each within
    ''' IsSamePoint by SaveCrossPS; the new object is cut at these points.
    ''' </summary>
    Public CrossPS As New ArrayList
    ''' <summary>
    ''' Layer number that every read, append, edit and delete in the drawing methods goes to.
    ''' </summary>
    Public fno As Integer = 0
    ''' <summary>
    ''' Ends of the new line; after NewLineBreak finds crossings it holds consecutive endpoint
    ''' pairs, one pair per piece.
    ''' </summary>
    Public rPS() As PointDouble = Nothing
    Public CadObj As CadCore
    ''' <summary>
    ''' Counter behind GetNextFid; the first fid handed out is 101 and it only grows for the life of
    ''' the instance.
    ''' </summary>
    Public AreaFid As Integer = 100       '增加实体最大fid
    ''' <summary>
    ''' Sets fno before anything else because UpdataPrj_Layer_set and InitLayer both read it.
    ''' Deleting the temporary layer's prj_layer_set row first keeps InitLayer1 from returning early
    ''' on its already-set check, so the layer is rebuilt on each Init.
    ''' </summary>
    Public Sub Init(ByVal CadObj As CadCore, ByVal outfno As Integer, ByVal path As String)
        fno = outfno
        CadObj.DelLayer(fno, True)
        UpdataPrj_Layer_set()
        ' Keeps the text after the first "=" up to the last backslash and adds a backslash:
        ' "X=C:\prj\a.mdb" gives "C:\prj\". With no backslash the length goes negative and
        ' Substring throws.
        path = path.Substring(path.IndexOf("="c) + 1, path.LastIndexOf(CChar("\")) - path.IndexOf("="c) - 1) + "\"
        ' This is the same layer name whose marker row UpdataPrj_Layer_set has just deleted.
        InitLayer(CadObj, "临时图层", path)
    End Sub
    ''' <summary>
    ''' Sets up layer fno from a DAM file created in a Data\Default folder beside the running
    ''' assembly and gives it one fixed style; it reads no style rows and does not set fno, so fno
    ''' must already hold the layer number.
    ''' </summary>
    Public Sub InitLayer2(ByVal reCadObj As CadCore, ByVal layerName As String, ByVal ProjectPath As String)
        CadObj = reCadObj
        CadObj.DelLayer(fno, True)
        Dim paperid As Integer = LayerObjectClass.GetPaperIdByFno(fno)
        Dim layerinfo As New GLayer
        ' Location ends in the assembly's file name, so "\..\" steps back to its folder:
        ' C:\app\x.dll\..\Data\Default\ resolves to C:\app\Data\Default\.
        Dim DefPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location + "\..\Data\Default\"
        CadObj.CreateLayerFile(DefPath, fno)
        ' On failure a message is shown and the style below is never applied.
        If CadObj.AddLayer(DefPath & fno & ".DAM", fno, fno, -1) = False Then
            MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
            Exit Sub
        End If

        layerinfo.Selected = True
        layerinfo.UseLayerStyle = True
        layerinfo.GraphyPenWidth = 1
        layerinfo.GraphyPenColor = 0
        layerinfo.BrushPattern = 0
        layerinfo.BrushForeColor = 0
        layerinfo.BrushBackColor = 0
        layerinfo.GraphySize = 1
        layerinfo.GraphyFontColor = 1
        layerinfo.Captured = True
        CadObj.SetLayerInfo(fno, layerinfo)
    End Sub
    ''' <summary>
    ''' Replaces the CadObj field and drops layer fno, then passes the paper id derived from fno to
    ''' InitLayer1.
    ''' </summary>
    Public Sub InitLayer(ByVal reCadObj As CadCore, ByVal layerName As String, ByVal ProjectPath As String)
        CadObj = reCadObj
        CadObj.DelLayer(fno, True)
        Dim Paperid As Integer = LayerObjectClass.GetPaperIdByFno(fno)
        InitLayer1(Paperid, layerName, ProjectPath)
    End Sub
    ''' <summary>
    ''' Builds the layers registered under LayerName for one paper, once: the prj_layer_set row
    ''' inserted at the end marks the pair as done, and the first query returns at once when that
    ''' row already exists.
    ''' </summary>
    Private Sub InitLayer1(ByVal Paperid As Integer, ByVal LayerName As String, ByVal ProjectPath As String)
        Dim ds As DataSet = Nothing, DStyle As DataSet = Nothing, DPen As DataSet = Nothing
        ' This local fno shadows the field, so the layers made here are numbered per row and the
        ' field stays unchanged.
        Dim fno As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Paperid)
        g_db.SqlParameters.Add(LayerName)
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", ds, "查询实际图层信息不成功") = False Then Return
        ' A marker row exists, so the layers for this paper and name are taken as already built.
        If ds.Tables(0).Rows.Count > 0 Then Return
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName)
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", ds, "查询图层信息不成功") = False Then Return
        ' One GLayer serves every row, so a property a row does not set (Captured, or the pen and
        ' brush fields when usestyle is not 1) keeps what an earlier row put there.
        Dim layerinfo As New GLayer
        For Each dr As DataRow In ds.Tables(0).Rows
            ' Full layer number is the paper id times 100000 plus the registered number: paper 3
            ' and registered fno 12 give 300012.
            fno = Paperid * 100000 + CInt(dr.Item("fno"))
            CadObj.CreateLayerFile(ProjectPath, fno)
            ' A .DAM file of that number is loaded when present, otherwise the .MAP file of the
            ' same number.
            If IO.File.Exists(ProjectPath & fno & ".DAM") = True Then
                If CadObj.AddLayer(ProjectPath & fno & ".DAM", fno, fno, -1) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                If CadObj.AddLayer(ProjectPath & fno & ".MAP", fno, fno, -1) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dr.Item("fno"))
            ' Any failed query or missing style row returns before the marker inserts, so the next
            ' call tries the whole set again.
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", DStyle, "查询图层信息不成功") = False Then Return
            If DStyle.Tables(0).Rows.Count = 0 Then Return
            If CInt(DStyle.Tables(0).Rows(0).Item("selected")) = 1 Then
                layerinfo.Selected = True
            Else
                layerinfo.Selected = False
            End If
            ' With usestyle 1 one pen, brush and font apply to the whole layer; otherwise pen and
            ' brush entries are added from their own tables in id order.
            If CInt(DStyle.Tables(0).Rows(0).Item("usestyle")) = 1 Then
                layerinfo.UseLayerStyle = True
                layerinfo.GraphyPenWidth = CInt(DStyle.Tables(0).Rows(0).Item("penwidth"))
                layerinfo.GraphyPenColor = CInt(DStyle.Tables(0).Rows(0).Item("pencolor"))
                layerinfo.BrushPattern = CInt(DStyle.Tables(0).Rows(0).Item("brushpattern"))
                layerinfo.BrushForeColor = CInt(DStyle.Tables(0).Rows(0).Item("brushforecolor"))
                layerinfo.BrushBackColor = CInt(DStyle.Tables(0).Rows(0).Item("brushbackcolor"))
                layerinfo.GraphySize = CInt(DStyle.Tables(0).Rows(0).Item("GraphySize"))
                layerinfo.GraphyFontColor = CInt(DStyle.Tables(0).Rows(0).Item("GraphyFontColor"))
                layerinfo.Captured = True
            Else
                layerinfo.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dr.Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", DPen, "查询图层信息不成功") = False Then Return
                For Each drPen As DataRow In DPen.Tables(0).Rows
                    ' Colours are stored as separate red, green and blue columns; CByte throws for
                    ' a value outside 0 to 255.
                    CadObj.AddLayerColor(fno, 0, CByte(drPen.Item("pencolorr")), CByte(drPen.Item("pencolorg")), CByte(drPen.Item("pencolorb")), CInt(drPen.Item("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dr.Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", DPen, "查询图层信息不成功") = False Then Return
                For Each drPen As DataRow In DPen.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(drPen.Item("brushpattern")), CByte(drPen.Item("brushforecolorr")), CByte(drPen.Item("brushforecolorg")), CByte(drPen.Item("brushforecolorb")), CByte(drPen.Item("brushbackcolorr")), CByte(drPen.Item("brushbackcolorg")), CByte(drPen.Item("brushbackcolorb")))
                Next
            End If
            ' Label settings are read only when labelneed is 1; otherwise labels are turned off
            ' for the layer.
            If CInt(DStyle.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                layerinfo.NeedLabel = True
                layerinfo.LabelColor = CInt(DStyle.Tables(0).Rows(0).Item("LabelColor"))
                layerinfo.LabelFont = CStr(DStyle.Tables(0).Rows(0).Item("LabelFont"))
                layerinfo.LabelSize = CInt(DStyle.Tables(0).Rows(0).Item("LabelSize"))
            Else
                layerinfo.NeedLabel = False
            End If

            CadObj.SetLayerInfo(fno, layerinfo)
        Next

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Paperid)
        g_db.SqlParameters.Add(LayerName)
        ' Marker rows for both the 2D and 3D settings record that this paper and name are built.
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then Return

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Paperid)
        g_db.SqlParameters.Add(LayerName)
        If g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then Return

    End Sub

    ''' <summary>
    ''' Replaces CadObj and fno, then sends every arc of both arc arrays and after them every line
    ''' of both line arrays through the break process with type 0; because arcs go first, each line
    ''' is cut against arcs already written. Only the first two vertices of each polyline are used.
    ''' </summary>
    Public Sub DrawObj(ByVal reCadObj As CadCore, ByVal refno As Integer, ByVal LineObjs1() As PolyLineBlock, ByVal ArcObjs1() As ArcBlock, ByVal LineObjs2() As PolyLineBlock, ByVal ArcObjs2() As ArcBlock)
        Dim i As Integer
        Dim OriginPt As PointDouble, Radius As Double, StartAngle As Double, EndAngle As Double
        CadObj = reCadObj
        fno = refno
        Dim Angle As Double
        If ArcObjs1 IsNot Nothing Then
            For i = 0 To ArcObjs1.Length - 1
                OriginPt = GetOriginPtByMbr(ArcObjs1(i).DblMbr)
                Radius = GetRadiusByMbr(ArcObjs1(i).DblMbr)
                ' Converts stored angles to working ones: stored StartAng 30 and EndAng 90 become
                ' 270 to 330, the form DrawArc expects.
                EndAngle = 360 - ArcObjs1(i).EndAng
                Angle = 360 - ArcObjs1(i).StartAng
                DrawArc(OriginPt, Radius, EndAngle, Angle, 0)
            Next
        End If
        If ArcObjs2 IsNot Nothing Then
            For i = 0 To ArcObjs2.Length - 1
                OriginPt = GetOriginPtByMbr(ArcObjs2(i).DblMbr)
                Radius = GetRadiusByMbr(ArcObjs2(i).DblMbr)
                StartAngle = 360 - ArcObjs2(i).EndAng
                Angle = 360 - ArcObjs2(i).StartAng
                DrawArc(OriginPt, Radius, StartAngle, Angle, 0)
            Next
        End If
        If LineObjs1 IsNot Nothing Then
            For i = 0 To LineObjs1.Length - 1
                DrawLine(LineObjs1(i).ps(0), LineObjs1(i).ps(1), 0)
            Next
        End If
        If LineObjs2 IsNot Nothing Then

            For i = 0 To LineObjs2.Length - 1
                DrawLine(LineObjs2(i).ps(0), LineObjs2(i).ps(1), 0)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Finds a line on the layer that passes over the area of obj and records in plps where obj's
    ''' box centre meets it. pb is what NormalLineInterSect gives for the centre against the line's
    ''' ends; the method returns after the first line it splits.
    ''' </summary>
    Public Sub DrawPL(ByVal obj As GraphicsBlock, ByVal type As Integer, ByRef plps As ArrayList)
        Dim mbr As MBRVar = Nothing
        LayerObjectClass.GetMbrValue(obj, mbr)
        Dim pt As PointDouble = GetOriginPtByMbr(obj.DblMbr)
        Dim fids() As Integer = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If fids Is Nothing Then Exit Sub
        For i As Integer = 0 To fids.Length - 1
            Dim rec As New GraphyRec
            Dim bobj As GraphicsBlock = CadObj.GetObjValue(fno, fids(i), rec)
            If OverlayClass.IsLineOverAreaGraphy(bobj, obj) = True Then
                Dim p1 As New PointDouble, p2 As New PointDouble
                bobj.GetBegEndPoint(p1, p2)
                Dim pb As PointDouble = NormalLineInterSect(pt, p1, p2)
                Dim dd1 As Double = CalcDistance(pb, p1)
                Dim dd2 As Double = CalcDistance(pb, p2)
                ' Within 10 units of exactly one end that end is recorded, within 10 of both
                ' nothing is recorded, else the line is split at pb: dd1 = 4 and dd2 = 120 records
                ' p1, dd1 = 50 and dd2 = 60 splits.
                If dd1 < 10 OrElse dd2 < 10 Then
                    If dd1 < 10 AndAlso dd2 < 10 Then

                    ElseIf dd1 < 10 Then
                        plps.Add(p1)
                    Else
                        plps.Add(p2)
                    End If
                Else
                    ' The old line's record, with only its fid replaced, is reused for both
                    ' halves, so they keep its type.
                    DeleteObj(fids(i))
                    rec.fid = GetNextFid()
                    AddLine(fno, rec, pb, p1)
                    rec.fid = GetNextFid()
                    AddLine(fno, rec, pb, p2)
                    plps.Add(pb)
                    Return
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sends one object through the break process: each member of a UnionBlock, each consecutive
    ''' vertex pair of a polyline, an ellipse as a full 0 to 360 circle whose radius comes from its
    ''' box, or an arc in working angles.
    ''' </summary>
    Public Sub DrawObj(ByVal Obj As GraphicsBlock, ByVal type As Integer)
        Dim Angle As Double
        If Obj Is Nothing Then Return
        If TypeOf Obj Is UnionBlock Then
            ' data is indexed from 1 here; any member that is not a PolyLineBlock is cast to
            ' ArcBlock, which throws for other types.
            For i As Integer = 1 To CType(Obj, UnionBlock).data.Count
                Dim Gobj As GraphicsBlock = CType(Obj, UnionBlock).data(i)
                If TypeOf Gobj Is PolyLineBlock Then
                    DrawLine(CType(Gobj, PolyLineBlock).ps(0), CType(Gobj, PolyLineBlock).ps(1), type)
                Else
                    Dim OriginPt As PointDouble = GetOriginPtByMbr(Gobj.DblMbr)
                    Dim Radius As Double = GetRadiusByMbr(Gobj.DblMbr)
                    Dim EndAngle As Double = 360 - CType(Gobj, ArcBlock).EndAng
                    Angle = 360 - CType(Gobj, ArcBlock).StartAng
                    DrawArc(OriginPt, Radius, EndAngle, Angle, type)
                End If
            Next
        ElseIf TypeOf Obj Is PolyLineBlock Then
            ' A polyline of n vertices gives n - 1 segments, each drawn on its own, so later
            ' segments are cut against earlier ones.
            For i As Integer = 0 To CType(Obj, PolyLineBlock).ps.Length - 2
                DrawLine(CType(Obj, PolyLineBlock).ps(i), CType(Obj, PolyLineBlock).ps(i + 1), type)
            Next
        ElseIf TypeOf Obj Is EllipseBlock Then
            Dim OriginPt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
            Dim Radius As Double = GetRadiusByMbr(Obj.DblMbr)
            DrawArc(OriginPt, Radius, 0, 360, type)
        ElseIf TypeOf Obj Is ArcBlock Then
            Dim OriginPt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
            Dim Radius As Double = GetRadiusByMbr(Obj.DblMbr)
            Dim EndAngle As Double = 360 - CType(Obj, ArcBlock).EndAng
            Angle = 360 - CType(Obj, ArcBlock).StartAng
            DrawArc(OriginPt, Radius, EndAngle, Angle, type)
        End If
    End Sub
    ''' <summary>
    ''' Like the four-array overload but for one mixed array; any element that is not a
    ''' PolyLineBlock is cast to ArcBlock.
    ''' </summary>
    Public Sub DrawObj(ByVal reCadObj As CadCore, ByVal refno As Integer, ByVal Objs() As GraphicsBlock)
        Dim i As Integer
        Dim OriginPt As PointDouble, Radius As Double, StartAngle As Double, EndAngle As Double
        CadObj = reCadObj
        fno = refno
        Dim Angle As Double
        If Objs Is Nothing = False Then
            For i = 0 To Objs.Length - 1
                If TypeOf Objs(i) Is PolyLineBlock Then
                    Dim Line As PolyLineBlock = Objs(i)
                    DrawLine(Line.ps(0), Line.ps(1), 0)
                Else
                    Dim Arc As ArcBlock = Objs(i)
                    OriginPt = GetOriginPtByMbr(Arc.DblMbr)
                    Radius = GetRadiusByMbr(Arc.DblMbr)
                    EndAngle = 360 - Arc.EndAng
                    Angle = 360 - Arc.StartAng
                    DrawArc(OriginPt, Radius, EndAngle, Angle, 0)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Deletes the temporary layer's marker row for the paper of the current fno, which lets
    ''' InitLayer1 build that layer again.
    ''' </summary>
    Public Sub UpdataPrj_Layer_set()
        Dim str1 As String = ""
        str1 = "delete  from prj_layer_set  where paperid=? and layername='临时图层' "
        Dim paperid As Integer = LayerObjectClass.GetPaperIdByFno(fno)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperid)
        g_db.ExecSQLPara(str1, True, "")
    End Sub

    ''' <summary>
    ''' Empties every per-call buffer after a draw so the next DrawLine or DrawArc starts with no
    ''' pieces, fids or crossings left over.
    ''' </summary>
    Private Sub SetInitState()
        MediPs = Nothing
        SelectFids = Nothing
        SelectTypes = Nothing
        MidArcs = Nothing
        ArcSelectFids = Nothing
        ArcSelectTypes = Nothing
        rArcs = Nothing
        CrossPS.Clear()
        rPS = Nothing
    End Sub
    ''' <summary>
    ''' Reads an existing object from the layer given here and sends it through the break process
    ''' with its own record type; the pieces are written to the field fno layer, which this
    ''' parameter shadows but does not change.
    ''' </summary>
    Public Sub GirderLines(ByVal fno As Integer, ByVal fid As Integer)
        Dim Bobj As GraphicsBlock = Nothing
        Dim Rec As New GraphyRec
        Bobj = CadObj.GetObjValue(fno, fid, Rec)
        If Bobj Is Nothing Then Exit Sub
        If TypeOf Bobj Is PolyLineBlock Then
            DrawLine(CType(Bobj, PolyLineBlock).ps(0), CType(Bobj, PolyLineBlock).ps(1), Rec.type)
        ElseIf TypeOf Bobj Is ArcBlock Then
            DrawArc(GetOriginPtByMbr(Bobj.DblMbr), GetRadiusByMbr(Bobj.DblMbr), 360 - CType(Bobj, ArcBlock).EndAng, 360 - CType(Bobj, ArcBlock).StartAng, Rec.type)
        End If
    End Sub
    ''' <summary>
    ''' Same for a list of fids; missing fids and objects that are neither lines nor arcs are
    ''' skipped, and one GraphyRec is refilled for each object.
    ''' </summary>
    Public Sub GirderLines(ByVal fno As Integer, ByVal fids() As Integer)
        If fids Is Nothing Then Exit Sub
        Dim Bobj As GraphicsBlock = Nothing
        Dim Rec As New GraphyRec
        For j As Integer = 0 To fids.Length - 1
            Bobj = CadObj.GetObjValue(fno, fids(j))
            If Bobj Is Nothing Then Continue For
            If TypeOf Bobj Is PolyLineBlock Then
                CadObj.GetRecByfid(fno, fids(j), Rec)
                DrawLine(CType(Bobj, PolyLineBlock).ps(0), CType(Bobj, PolyLineBlock).ps(1), Rec.type)
            ElseIf TypeOf Bobj Is ArcBlock Then
                CadObj.GetRecByfid(fno, fids(j), Rec)
                DrawArc(GetOriginPtByMbr(Bobj.DblMbr), GetRadiusByMbr(Bobj.DblMbr), 360 - CType(Bobj, ArcBlock).EndAng, 360 - CType(Bobj, ArcBlock).StartAng, Rec.type)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Before the new arc is cut, finds arcs in its bounding box that IsArcParallel accepts against
    ''' it and lets ArcParallel trim, split or delete the parts the new arc covers.
    ''' </summary>
    Private Sub YCLArc()
        Dim mbr As New MBRVar
        Dim dblmbr As MBRDoubleVar = OverlayClass.GetMbrByArc(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle)
        LayerObjectClass.SetMbrByDblmbr(dblmbr, mbr)
        Dim Fids() As Integer = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Fids, True)
        Dim i As Integer
        If Fids Is Nothing Then Exit Sub
        If Fids.Length = 0 Then Exit Sub
        Dim bobj As GraphicsBlock = Nothing
        For i = 0 To Fids.Length - 1
            bobj = Nothing
            bobj = CadObj.GetObjValue(fno, Fids(i))
            If bobj Is Nothing Then Continue For
            If TypeOf bobj Is ArcBlock Then
                If IsArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, GetOriginPtByMbr(bobj.DblMbr), GetRadiusByMbr(bobj.DblMbr)) = True Then
                    ArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, bobj, Fids(i))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Before the new line is cut, trims existing lines that Parallel finds lying along it and
    ''' existing arcs that IsLineOnArc matches; for such an arc the angles of the line's ends about
    ''' its centre become a sweep for ArcParallel.
    ''' </summary>
    Private Sub YCLLine(ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(pt1, pt2, mbr)
        Dim Fids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(CadObj, mbr, fno, Fids)
        Dim i As Integer
        If Fids Is Nothing Then Exit Sub
        If Fids.Length = 0 Then Exit Sub
        Dim bObj As GraphicsBlock = Nothing
        For i = 0 To Fids.Length - 1
            bObj = CadObj.GetObjValue(fno, Fids(i))
            If bObj Is Nothing Then Continue For
            If TypeOf bObj Is PolyLineBlock Then
                Dim p1 As New PointDouble, p2 As New PointDouble
                With CType(bObj, PolyLineBlock)
                    p1 = .ps(0)
                    p2 = .ps(1)
                End With
                Parallel(pt1, pt2, p1, p2, Fids(i))
            ElseIf TypeOf bObj Is ArcBlock Then
                If IsLineOnArc(pt1, pt2, bObj) = True Then
                    Dim Angle As Double, Angle1 As Double = 0, Angle2 As Double = 0
                    Dim OriginPt As PointDouble = GetOriginPtByMbr(bObj.DblMbr)
                    Dim Radius As Double = GetRadiusByMbr(bObj.DblMbr)
                    Angle1 = GetLineAngle(pt1, OriginPt)
                    Angle2 = GetLineAngle(pt2, OriginPt)
                    ' crosspt is the point on the arc's circle in the direction of the segment's
                    ' midpoint; comparing the two angles from GetTowLinesAngle decides which way
                    ' round the sweep runs.
                    Angle = GetLineAngle(New PointDouble With {.X = (pt1.X + pt2.X) / 2, .Y = (pt1.Y + pt2.Y) / 2}, OriginPt)
                    Dim crosspt As PointDouble = GetExtendPt(OriginPt, Angle, Radius)
                    ' Each branch leaves Angle1 below Angle2: Angle1 350 and Angle2 10 in the
                    ' first give 350 to 370; Angle1 10 and Angle2 350 in the second swap and add
                    ' 360 to give 350 to 370; otherwise the two are simply swapped.
                    If GetTowLinesAngle(pt1, pt2, OriginPt) > GetTowLinesAngle(pt1, crosspt, OriginPt) Then
                        If Angle1 > Angle2 Then
                            Angle2 = Angle2 + 360
                        End If
                    ElseIf Angle2 > Angle1 Then
                        Dim t As Double = Angle2
                        Angle2 = Angle1 + 360
                        Angle1 = t
                    Else
                        Dim t As Double = Angle2
                        Angle2 = Angle1
                        Angle1 = t
                    End If
                    ArcParallel(OriginPt, Radius, Angle1, Angle2, bObj, Fids(i))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes fid from layer fno; the object must exist, since GetBegEndPoint is called on it
    ''' before the delete.
    ''' </summary>
    Private Sub DeleteObj(ByVal fid As Integer)
        Dim Pt1 As PointDouble, pt2 As PointDouble
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Obj.GetBegEndPoint(Pt1, pt2)
        CadObj.DeleteObject(fno, fid)
    End Sub
    ''' <summary>
    ''' Supplies the fid of every appended piece: with AreaFid at 100 successive calls return 101,
    ''' 102 and so on.
    ''' </summary>
    Private Function GetNextFid() As Integer
        AreaFid += 1
        Return AreaFid
    End Function
    ''' <summary>
    ''' Replaces line fid by two lines, Opt1-Npt1 and Opt2-Npt2, both carrying the old record under
    ''' new fids; a zero-length part is dropped by AddLine.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal Opt1 As PointDouble, ByVal Npt1 As PointDouble, ByVal Opt2 As PointDouble, ByVal Npt2 As PointDouble)
        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        CadObj.DeleteObject(fno, fid)
        Rec.fid = GetNextFid()
        AddLine(fno, Rec, Opt1, Npt1)
        Rec.fid = GetNextFid()
        AddLine(fno, Rec, Opt2, Npt2)
    End Sub
    '添加线对象
    Private Sub AddLine(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        ' Lines whose ends match within IsSamePoint are never written. ps is placed in Line.ps
        ' before it is filled; as an array it is shared, so the filled points are what gets
        ' appended.
        If IsSamePoint(pt1, pt2) = True Then Exit Sub
        Dim Line As New PolyLineBlock
        Dim ps(1) As PointDouble
        Line.ps = ps
        ps(0) = pt1
        ps(1) = pt2
        CadObj.AppendObject(fno, CType(Line, GraphicsBlock), rec)
    End Sub
    '添加弧对象
    Private Sub AddArc(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        ' Converts working angles back to stored ones: working 270 to 330 is stored as 30 to 90.
        ' The box is the full circle's square, from which centre and radius are taken again later:
        ' pt (10, 20) and r 5 give X 5 to 15 and Y 15 to 25.
        Dim Arc As New ArcBlock
        Arc.StartAng = 360 - EndAngle
        Arc.EndAng = 360 - StartAngle
        Arc.DblMbr.XMin = pt.X - r
        Arc.DblMbr.YMin = pt.Y - r
        Arc.DblMbr.XMax = pt.X + r
        Arc.DblMbr.YMax = pt.Y + r
        Cadobj.AppendObject(fno, CType(Arc, GraphicsBlock), rec)
    End Sub
    '修改线对象
    Private Sub EditLine(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        ' Overwrites object Rec.fid in place with a two-point line, keeping its fid and record.
        Dim Line As New PolyLineBlock
        Dim ps(1) As PointDouble
        Line.ps = ps
        ps(0) = pt1
        ps(1) = pt2
        CadObj.EditObject(fno, Rec.fid, CType(Line, GraphicsBlock), Rec)
    End Sub
    '修改弧对象
    Private Sub EditArc(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        ' Same stored-angle conversion and full-circle box as AddArc, but overwrites object
        ' Rec.fid in place.
        Dim Arc As New ArcBlock
        Arc.StartAng = 360 - EndAng
        Arc.EndAng = 360 - StartAng
        Arc.DblMbr.XMin = pt.X - r
        Arc.DblMbr.YMin = pt.Y - r
        Arc.DblMbr.XMax = pt.X + r
        Arc.DblMbr.YMax = pt.Y + r
        CadObj.EditObject(fno, Rec.fid, CType(Arc, GraphicsBlock), Rec)
    End Sub
    ''' <summary>
    ''' Reshapes line fid to run from pt1 to pt2, keeping its fid and record.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        EditLine(fno, Rec, CadObj, pt1, pt2)
    End Sub
    ''' <summary>
    ''' Keeps the arc's centre and radius from its box and gives it a new working sweep.
    ''' </summary>
    Private Sub EditArcObj(ByVal fid As Integer, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim Obj As GraphicsBlock
        Dim Rec As New GraphyRec
        Obj = CadObj.GetObjValue(fno, fid, Rec)
        EditArc(fno, Rec, CadObj, GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), StartAngle, EndAngle)
    End Sub
    ''' <summary>
    ''' Splits arc fid into two arcs on the given circle, StartAngle1 to EndAngle1 and StartAngle2
    ''' to EndAngle2, appended under new fids with the old record before the old arc is deleted.
    ''' </summary>
    Private Sub EditArcObj(ByVal fid As Integer, ByVal Orig As PointDouble, ByVal r As Double, ByVal StartAngle1 As Double, ByVal EndAngle1 As Double, ByVal StartAngle2 As Double, ByVal EndAngle2 As Double)
        Dim Obj As GraphicsBlock
        Dim Rec As New GraphyRec
        Obj = CadObj.GetObjValue(fno, fid, Rec)
        Rec.fid = GetNextFid()
        AddArc(fno, Rec, CadObj, Orig, r, StartAngle1, EndAngle1)
        Rec.fid = GetNextFid()
        AddArc(fno, Rec, CadObj, Orig, r, StartAngle2, EndAngle2)
        CadObj.DeleteObject(fno, fid)
    End Sub
    ''' <summary>
    ''' Trims existing line fid (line2) where the new line (line1) lies along it, and does nothing
    ''' unless IsParallel accepts the pair. When the lines share an end and point the same way from
    ''' it, the old line is deleted if the new one is at least as long, else cut back to start at
    ''' the new line's far end.
    ''' </summary>
    Private Sub Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then Exit Sub
        ' Example: shared end (0,0), new far end (5,0), old far end (8,0): the old line becomes
        ' (5,0)-(8,0).
        If IsSamePoint(line1pt1, line2pt1) = True Then
            Dim angle1 As Double = GetLineAngle(line1pt2, line1pt1)
            Dim angle2 As Double = GetLineAngle(line2pt2, line2pt1)
            If ComponentMath.IsSameAngle1(angle1, angle2) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt2)
                End If
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) = True Then
            Dim angle1 As Double = GetLineAngle(line1pt2, line1pt1)
            Dim Angle2 As Double = GetLineAngle(line2pt1, line2pt2)
            If ComponentMath.IsSameAngle1(angle1, Angle2) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt1)
                End If
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) = True Then
            Dim angle1 As Double = GetLineAngle(line1pt1, line1pt2)
            Dim angle2 As Double = GetLineAngle(line2pt2, line2pt1)
            If ComponentMath.IsSameAngle1(angle1, angle2) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt2)
                End If
            End If
        ElseIf IsSamePoint(line1pt2, line2pt2) = True Then
            Dim angle1 As Double = GetLineAngle(line1pt1, line1pt2)
            Dim angle2 As Double = GetLineAngle(line2pt1, line2pt2)
            If ComponentMath.IsSameAngle1(angle1, angle2) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt1)
                End If
            End If
        Else
            ' Without a shared end the lines count as one line only when line1pt1 lies under 1
            ' unit from line2.
            Dim Dist As Double = GetPtToLine(line2pt1, line2pt2, line1pt1)
            If Dist >= 1 Then Exit Sub
            If Math.Abs(Dist - 0) < 1 Then
                Dim p1 As PointDouble, p2 As New PointDouble
                ' PtCross1 and PtCross2 are what NormalLineInterSect gives for the new line's two
                ' ends against the old line.
                Dim PtCross1 As PointDouble = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                Dim PtCross2 As PointDouble = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                ' Both new ends on the old line: the old line loses its middle and keeps two outer
                ' parts, each paired with the nearer cut; old (0,0)-(10,0) and new (3,0)-(6,0)
                ' leave (0,0)-(3,0) and (10,0)-(6,0).
                If IsBreakLine(line2pt1, line2pt2, PtCross1) = True AndAlso IsBreakLine(line2pt1, line2pt2, PtCross2) = True Then
                    If CalcDistance(PtCross1, line2pt1) < CalcDistance(PtCross2, line2pt1) Then
                        EditObj(fid, line2pt1, PtCross1, line2pt2, PtCross2)
                    Else
                        EditObj(fid, line2pt1, PtCross2, line2pt2, PtCross1)
                    End If
                    Exit Sub
                ElseIf IsBreakLine(line2pt1, line2pt2, PtCross1) = True Then
                    p2 = PtCross1
                ElseIf IsBreakLine(line2pt1, line2pt2, PtCross2) = True Then
                    p2 = PtCross2
                Else
                    ' No new end on the old line: if the old start falls on the new line, the new
                    ' line covers the whole old one and it is deleted; otherwise the two do not
                    ' overlap.
                    PtCross1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If IsBreakLine(line1pt1, line1pt2, PtCross1) = True Then DeleteObj(fid) : Return
                    Exit Sub
                End If
                Dim p3 As New PointDouble

                ' The old start lying on the new line means that side is covered, so the kept part
                ' runs from the old end line2pt2.
                PtCross1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                If IsBreakLine(line1pt1, line1pt2, PtCross1) = True Then
                    p3 = line2pt2
                Else
                    p3 = line2pt1
                End If
                EditObj(fid, p3, p2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Trims existing arc fid where the new arc, Start to End on circle Orign/Radius, covers it.
    ''' crosspt1 and crosspt2 are the old arc's ends; which of them IsBreakArc puts on the new arc
    ''' picks between deleting, cutting back one end, or splitting in two.
    ''' </summary>
    Public Sub ArcParallel(ByVal Orign As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ArcObj As ArcBlock, ByVal fid As Integer)
        If IsArcParallel(Orign, Radius, StartAngle, EndAngle, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr)) = False Then Exit Sub
        Dim Ps(1) As PointDouble
        GetArcTowPs(Orign, Radius, StartAngle, EndAngle, Ps)
        Dim pt1 As PointDouble = Ps(0)
        Dim pt2 As PointDouble = Ps(1)
        Dim Angle1 As Double = 360 - ArcObj.EndAng
        Dim Angle2 As Double = 360 - ArcObj.StartAng
        Dim OriginPt As PointDouble = GetOriginPtByMbr(ArcObj.DblMbr)
        Dim Radius1 As Double = GetRadiusByMbr(ArcObj.DblMbr)
        Dim crosspt1 As PointDouble = GetExtendPt(OriginPt, Angle1, Radius1)
        Dim crosspt2 As PointDouble = GetExtendPt(OriginPt, Angle2, Radius1)
        If IsBreakArc(Orign, Radius, StartAngle, EndAngle, crosspt1) = True Then
            If IsBreakArc(Orign, Radius, StartAngle, EndAngle, crosspt2) = True Then
                ' Both ends covered: the old arc is deleted only when its middle is covered too;
                ' old 100 to 140 inside new 90 to 150 has middle 120 covered, so it goes.
                Dim CrossPt As PointDouble = GetExtendPt(OriginPt, (Angle1 + Angle2) / 2, Radius1)
                If IsBreakArc(Orign, Radius, StartAngle, EndAngle, CrossPt) = True Then
                    DeleteObj(fid)
                End If
            Else
                Dim Angle As Double
                ' Old start covered: the old arc now begins where the new one ends, at that
                ' point's angle about the old centre.
                Dim crosspt3 As PointDouble = GetExtendPt(Orign, EndAngle, Radius)
                Angle = GetLineAngle(crosspt3, OriginPt)
                EditArcObj(fid, Angle, Angle2)
            End If
        Else
            If IsBreakArc(Orign, Radius, StartAngle, EndAngle, crosspt2) = True Then
                Dim Angle As Double
                ' Old end covered: the old arc now stops where the new one starts.
                Dim CrossPt As PointDouble = GetExtendPt(Orign, StartAngle, Radius)
                Angle = GetLineAngle(CrossPt, OriginPt)
                EditArcObj(fid, Angle1, Angle)
            Else
                ' Neither end covered but the new arc's end lies within the old angles: the old
                ' arc is split around the new one, so old 0 to 180 with new 60 to 120 becomes 0 to
                ' 60 and 120 to 180.
                If IsBreakArc(Orign, Radius, Angle1, Angle2, pt2) = True Then
                    If IsBreakArc(Orign, Radius, Angle1, Angle2, pt2) = True Then
                        Dim Angle, Angle11, Angle3 As Double
                        Dim crosspt3 As PointDouble = GetExtendPt(Orign, StartAngle, Radius)
                        Angle = GetLineAngle(crosspt3, OriginPt)
                        Dim crosspt As PointDouble = GetExtendPt(Orign, EndAngle, Radius)
                        Angle11 = GetLineAngle(crosspt, OriginPt)
                        EditArcObj(fid, Orign, Radius, Angle1, Angle, Angle11, Angle2)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws LineShapes then ArcShapes with type 0; arc angles are taken as already in working
    ''' form, with no 360 conversion.
    ''' </summary>
    Public Sub AddLineArc(ByVal lines() As LineShape, ByVal Arcs() As ArcShape)
        Dim i As Integer
        If lines IsNot Nothing Then
            For i = 0 To lines.Length - 1
                DrawLine(lines(i).Pt1, lines(i).pt2, 0)
            Next
        End If
        If Arcs IsNot Nothing Then
            For i = 0 To Arcs.Length - 1
                DrawArc(Arcs(i).OriginPt, Arcs(i).Radius, Arcs(i).StartAngle, Arcs(i).EndAngle, 0)
            Next
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs one new line through overlap trimming, cutting, writing and buffer reset in that order.
    ''' YCLLine must come first: the line crossing search treats parallel lines as having no
    ''' crossing, so an overlap left in place would not be cut.
    ''' </summary>
    Public Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        ReDim rPS(1)
        rPS(0) = pt1
        rPS(1) = pt2
        YCLLine(rPS(0), rPS(1))
        ' A line whose ends coincide adds nothing and only resets the buffers.
        If IsSamePoint(rPS(0), rPS(1)) = True Then SetInitState() : Exit Sub '有重合对象
        LineBreak(type)
        ApendGirder()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Same sequence for an arc given in working angles; there is no zero-length check here.
    ''' </summary>
    Public Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)
        rArcs.OriginPt = OriginPt
        rArcs.Radius = Radius
        rArcs.StartAngle = StartAngle
        rArcs.EndAngle = EndAngle
        YCLArc()
        ArcBreak(type)
        ApendGirder()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Writes every buffered piece as a new object with a fresh fid and its buffered type, then
    ''' deletes each original with a positive fid. Every old object caught in the box is rewritten
    ''' under a new fid even when it was not cut, and since the shared GraphyRec carries only fid
    ''' and type, other record fields are not carried over.
    ''' </summary>
    Private Sub ApendGirder()
        Dim rec As New GraphyRec
        Dim i As Integer
        If SelectFids IsNot Nothing AndAlso SelectFids.Length > 0 Then
            For i = 0 To SelectFids.Length - 1
                ' j = 2i: piece 3 uses MediPs(6) and MediPs(7).
                Dim j As Integer = i * 2
                If SelectFids(i) = 0 Then Continue For
                If SelectFids(i) = -1 Then
                    rec.fid = GetNextFid()
                    rec.type = SelectTypes(i)
                    AddLine(fno, rec, MediPs(j), MediPs(j + 1))
                ElseIf SelectFids(i) > 0 Then
                    rec.fid = GetNextFid()
                    rec.type = SelectTypes(i)
                    AddLine(fno, rec, MediPs(j), MediPs(j + 1))
                End If
            Next
            ' Deletion follows all appends, and a fid shared by several pieces is passed to
            ' DeleteObject once per piece.
            For i = 0 To SelectFids.Length - 1
                If SelectFids(i) > 0 Then
                    CadObj.DeleteObject(fno, SelectFids(i))
                End If
            Next
        End If

        If ArcSelectFids IsNot Nothing AndAlso ArcSelectFids.Length > 0 Then
            For i = 0 To ArcSelectFids.Length - 1
                If ArcSelectFids(i) = 0 Then Continue For
                Dim pt1 As PointDouble = ComponentMath.GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).StartAngle, MidArcs(i).Radius)
                Dim pt2 As PointDouble = ComponentMath.GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).EndAngle, MidArcs(i).Radius)
                ' Arc pieces whose start is past their end are not written.
                If MidArcs(i).StartAngle > MidArcs(i).EndAngle Then Continue For
                If ArcSelectFids(i) = -1 Then
                    rec.fid = GetNextFid()
                    rec.type = ArcSelectTypes(i)
                    AddArc(fno, rec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle)
                ElseIf ArcSelectFids(i) > 0 Then
                    rec.fid = GetNextFid()
                    rec.type = ArcSelectTypes(i)
                    AddArc(fno, rec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle)
                End If
            Next
            For i = 0 To ArcSelectFids.Length - 1
                If ArcSelectFids(i) > 0 Then
                    CadObj.DeleteObject(fno, ArcSelectFids(i))
                End If
            Next
        End If
        rec = Nothing
    End Sub

    ''' <summary>
    ''' Cuts the new arc at the gathered crossings: ComminuteNewArc orders them from the arc start
    ''' to its end, and each consecutive pair becomes a new arc piece with fid -1. With no crossings
    ''' the whole arc is one piece.
    ''' </summary>
    Private Sub NewArcBreak(ByVal type As Integer)
        '新弧断裂 
        Dim Ps() As PointDouble, ps1() As PointDouble = Nothing
        If CrossPS IsNot Nothing AndAlso CrossPS.Count > 0 Then  '新弧与其它对象有交点
            ReDim Ps(CrossPS.Count - 1)
            For i As Integer = 0 To CrossPS.Count - 1
                Ps(i) = CType(CrossPS(i), PointDouble)
            Next
            ComminuteNewArc(Ps, ps1)
            Dim ishead As Boolean = True
            Dim istail As Boolean = True
            Dim Angle1 As Double = 0, Angle2 As Double = 0
            If ishead = True AndAlso istail = True Then
                For i As Integer = 0 To ps1.Length - 2
                    Angle1 = GetLineAngle(ps1(i), rArcs.OriginPt)
                    Angle2 = GetLineAngle(ps1(i + 1), rArcs.OriginPt)
                    ' A pair whose end angle is below its start wraps past 0: 350 and 10 become
                    ' 350 to 370.
                    If Angle2 < Angle1 Then Angle2 = Angle2 + 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, Angle1, Angle2, type)
                Next
            ElseIf ishead = True Then
                For i As Integer = 0 To ps1.Length - 3
                    Angle1 = GetLineAngle(ps1(i), rArcs.OriginPt)
                    Angle2 = GetLineAngle(ps1(i + 1), rArcs.OriginPt)
                    If Angle2 < Angle1 Then Angle2 = Angle2 + 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, Angle1, Angle2, type)
                Next
            ElseIf istail = True Then
                For i As Integer = 1 To ps1.Length - 2
                    Angle1 = GetLineAngle(ps1(i), rArcs.OriginPt)
                    Angle2 = GetLineAngle(ps1(i + 1), rArcs.OriginPt)
                    If Angle2 < Angle1 Then Angle2 = Angle2 + 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, Angle1, Angle2, type)
                Next
            Else
                If ps1.Length = 3 Then
                    Exit Sub
                Else
                    For i As Integer = 1 To ps1.Length - 3
                        Angle1 = GetLineAngle(ps1(i), rArcs.OriginPt)
                        Angle2 = GetLineAngle(ps1(i + 1), rArcs.OriginPt)
                        If Angle2 < Angle1 Then Angle2 = Angle2 + 360
                        CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, Angle1, Angle2, type)
                    Next
                End If
            End If
        Else                                                     '新弧与其它对象没有交点
            CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, type)
        End If
    End Sub
    ''' <summary>
    ''' Cuts the new line at the gathered crossings into consecutive pieces and records each one of
    ''' non-zero length with fid -1.
    ''' </summary>
    Private Sub NewLineBreak(ByVal type As Integer)
        '断新线
        Dim Ps() As PointDouble, ps1() As PointDouble
        If CrossPS IsNot Nothing AndAlso CrossPS.Count > 0 Then  '新线与其它对象有交点
            ' ps1 keeps the two-point array the line arrived in, while rPS is rebuilt below.
            ps1 = rPS
            ReDim Ps(0)
            Ps(0) = rPS(0)

            For i As Integer = 0 To CrossPS.Count - 1
                ' A crossing within IsSamePoint of an end replaces that end, so the pieces meet
                ' the old objects at the exact crossing.
                If IsSamePoint(CType(CrossPS(i), PointDouble), rPS(0)) = True Then
                    Ps(0) = CType(CrossPS(i), PointDouble)
                ElseIf IsSamePoint(CType(CrossPS(i), PointDouble), rPS(1)) = True Then
                    rPS(1) = CType(CrossPS(i), PointDouble)
                Else
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = CType(CrossPS(i), PointDouble)
                End If
            Next
            ReDim Preserve Ps(Ps.Length)
            Ps(Ps.Length - 1) = rPS(1)
            ' A line whose ends differ in X by under 3 units is ordered with MinPointToY, others
            ' with MinPointToX.
            If Math.Abs(ps1(0).X - ps1(1).X) < 3 Then
                MinPointToY(Ps)
            Else
                MinPointToX(Ps)
            End If
            ' n points give n - 1 pieces in 2(n - 1) slots: (0,0), (4,0), (7,0), (10,0) become
            ' (0,0)-(4,0), (4,0)-(7,0), (7,0)-(10,0).
            ReDim rPS((Ps.Length - 1) * 2 - 1)
            For i As Integer = 0 To Ps.Length - 2
                rPS(i * 2) = Ps(i)
                rPS(i * 2 + 1) = Ps(i + 1)
            Next
        End If
        ' Also runs when there were no crossings, recording the line whole.
        For i As Integer = 0 To rPS.Length - 1 Step 2
            If CalcDistance(rPS(i), rPS(i + 1)) = 0 Then Continue For
            CalNewLineInfo(rPS(i), rPS(i + 1), type)
        Next
    End Sub
    ''' <summary>
    ''' Returns in Ps the arc start, the crossings not at either end, and the arc end. Each point is
    ''' then followed by the remaining crossing reached first along the arc from it; Ps(0) stays the
    ''' arc start and the arc end stays last.
    ''' </summary>
    Private Sub ComminuteNewArc(ByVal CrossPts() As PointDouble, ByRef Ps() As PointDouble)
        '新弧断裂
        Dim ps1() As PointDouble = Nothing
        GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, ps1)
        ReDim Ps(0)
        Ps(0) = ps1(0)
        For i As Integer = 0 To CrossPts.Length - 1
            If IsSamePoint(CrossPts(i), ps1(0)) = False AndAlso IsSamePoint(CrossPts(i), ps1(1)) = False Then
                ReDim Preserve Ps(Ps.Length)
                Ps(Ps.Length - 1) = CrossPts(i)
            End If
        Next
        ReDim Preserve Ps(Ps.Length)
        Ps(Ps.Length - 1) = ps1(1)
        Dim dist As Double = 1000, dist1 As Double = 0
        Dim tempPt As New PointDouble
        ' Example: arc start at 0, end at 90 and crossings at 60 then 20 give 0, 60, 20, 90; from
        ' 0 the sweep to 20 beats the one to 60, so they swap to 0, 20, 60, 90.
        For i As Integer = 0 To Ps.Length - 3
            dist = GetArcSweep(rArcs.OriginPt, GetLineAngle(Ps(i), rArcs.OriginPt), Ps(i + 1))
            For j As Integer = i + 2 To Ps.Length - 2
                dist1 = GetArcSweep(rArcs.OriginPt, GetLineAngle(Ps(i), rArcs.OriginPt), Ps(j))
                If dist1 < dist Then
                    dist = dist1
                    tempPt = Ps(i + 1)
                    Ps(i + 1) = Ps(j)
                    Ps(j) = tempPt
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Gathers every object in the new line's box into the buffers, cuts old lines and arcs at
    ''' their crossings with it, then cuts the new line. If the box holds nothing, the preset single
    ''' entry with fid -1 stands and the line is written whole.
    ''' </summary>
    Private Sub LineBreak(ByVal type As Integer)
        SelectFids = New Integer() {-1}
        SelectTypes = New Integer() {type}
        ReDim MediPs(1)
        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(MediPs, mbr)
        Dim Fids() As Integer = Nothing
        LayerObjectClass.GetMbrValue(MediPs, mbr)
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Fids, True)
        If Fids Is Nothing Then Exit Sub
        If Fids.Length = 0 Then Exit Sub
        ' From here the buffers hold only old pieces; the new line's pieces are added by
        ' NewLineBreak.
        MediPs = Nothing
        MidArcs = Nothing
        For i As Integer = 0 To Fids.Length - 1
            Dim bobj As GraphicsBlock = CadObj.GetObjValue(fno, Fids(i))
            If bobj Is Nothing Then Continue For
            If TypeOf bobj Is PolyLineBlock Then
                GetOldLineInfoByfid(Fids(i))
            Else
                GetOldArcInfoByfid(Fids(i))
            End If
        Next
        ' Old pieces are cut before the new line so that every crossing is in CrossPS when
        ' NewLineBreak reads it.
        OldLineBreakByLine()
        OldArcBreakByLine()
        NewLineBreak(type)
    End Sub
    ''' <summary>
    ''' Arc counterpart of LineBreak: presets the whole new arc as one piece with fid -1, which
    ''' stands when the box holds nothing, else gathers old objects, cuts them, then cuts the new
    ''' arc.
    ''' </summary>
    Private Sub ArcBreak(ByVal type As Integer)
        ReDim MidArcs(0)
        ArcSelectFids = New Integer() {-1}
        ArcSelectTypes = New Integer() {type}
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle
        Dim dblmbr As MBRDoubleVar = OverlayClass.GetMbrByArc(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle, MidArcs(0).EndAngle)
        Dim mbr As New MBRVar
        LayerObjectClass.SetMbrByDblmbr(dblmbr, mbr)
        Dim Fids() As Integer = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, Fids, True)
        If Fids Is Nothing Then Exit Sub
        If Fids.Length = 0 Then Exit Sub
        MediPs = Nothing
        SelectFids = Nothing
        MidArcs = Nothing
        ArcSelectFids = Nothing
        For i As Integer = 0 To Fids.Length - 1
            Dim bobj As GraphicsBlock = CadObj.GetObjValue(fno, Fids(i))
            If bobj Is Nothing Then Continue For
            If TypeOf bobj Is PolyLineBlock Then
                GetOldLineInfoByfid(Fids(i))
            Else
                GetOldArcInfoByfid(Fids(i))
            End If
        Next
        ' Old pieces are cut before the new arc so that NewArcBreak sees every crossing in
        ' CrossPS.
        OldLineBreakByArc()
        OldArcBreakByArc()
        NewArcBreak(type)
    End Sub
    ''' <summary>
    ''' Cuts each old line piece where the new arc crosses it. A crossing inside the piece splits it
    ''' through SaveOldLineInfo; one at an end only goes into CrossPS, so that the new arc is cut
    ''' there.
    ''' </summary>
    Private Sub OldLineBreakByArc()              ''老线与新弧求交
        If MediPs Is Nothing Then Exit Sub
        Dim CrossPts() As PointDouble = Nothing
        Dim ishead As Boolean, istail As Boolean, IsDeduc As Integer
        For i As Integer = 0 To MediPs.Length - 1 Step 2
            ComponentMath.GetArcLineIntersectPt(MediPs(i), MediPs(i + 1), rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, CrossPts)
            If CrossPts Is Nothing OrElse CrossPts.Length = 0 Then Continue For
            ' The crossing farthest from the piece's first end is handled first, so a nearer one
            ' still lies on the shortened piece.
            Dim headPt As PointDouble = MediPs(i)
            Array.Sort(CrossPts, Function(a As PointDouble, b As PointDouble) CalcDistance(headPt, b).CompareTo(CalcDistance(headPt, a)))
            For j As Integer = 0 To CrossPts.Length - 1
                ishead = True : istail = True
                If IsArcLineBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MediPs(i), MediPs(i + 1), CrossPts(j)) = True Then
                    If IsSamePoint(MediPs(i), CrossPts(j)) = True Then
                        ishead = False
                    ElseIf IsSamePoint(MediPs(i + 1), CrossPts(j)) = True Then
                        istail = False
                    Else
                        ishead = True : istail = True
                    End If
                    If ishead = True AndAlso istail = True Then
                        SaveOldLineInfo(i, CrossPts(j))
                        SaveCrossPS(CrossPts(j))
                    ElseIf istail = True Then
                        ' Crossing at the piece's first end: the piece is stored reversed with its
                        ' geometry unchanged; with farthest-first order this crossing, at distance
                        ' 0, comes last for the piece.
                        MediPs(i) = MediPs(i + 1)
                        MediPs(i + 1) = CrossPts(j)
                        SaveCrossPS(CrossPts(j))
                    ElseIf ishead = True Then
                        ' Crossing at the second end: the piece stays as it is and only the
                        ' crossing is recorded.
                        IsDeduc = 0
                        MediPs(i) = MediPs(i)
                        MediPs(i + 1) = CrossPts(j)
                        SaveCrossPS(CrossPts(j))
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Cuts each old arc piece where the new arc crosses it; crossings at the piece's own ends are
    ''' only recorded.
    ''' </summary>
    Private Sub OldArcBreakByArc()      '老弧与新弧求交
        If MidArcs Is Nothing Then Exit Sub
        Dim crossPts() As PointDouble = Nothing, crossPts1() As PointDouble
        Dim Angle As Double
        For i As Integer = 0 To MidArcs.Length - 1
            ComponentMath.GetTowArcIntersectPt(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, crossPts)
            If crossPts Is Nothing Then Continue For
            ' The crossing farthest along the piece is handled first, so an earlier one still lies
            ' on the shortened piece.
            Dim arcOrg As PointDouble = MidArcs(i).OriginPt
            Dim arcStart As Double = MidArcs(i).StartAngle
            Array.Sort(crossPts, Function(a As PointDouble, b As PointDouble) GetArcSweep(arcOrg, arcStart, b).CompareTo(GetArcSweep(arcOrg, arcStart, a)))
            crossPts1 = Nothing
            GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, crossPts1)
            For j As Integer = 0 To crossPts.Length - 1
                If IsArcArcBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, crossPts(j)) = True Then
                    If IsSamePoint(crossPts1(0), crossPts(j)) = True Or IsSamePoint(crossPts1(1), crossPts(j)) = True Then
                        SaveCrossPS(crossPts(j))
                    Else
                        Angle = GetLineAngle(crossPts(j), MidArcs(i).OriginPt)
                        ' Lifts the angle by 360 for a piece that runs past 360: piece 300 to 420
                        ' and a crossing at 30 give 390, inside, so the piece splits into 300 to
                        ' 390 and 390 to 420.
                        If MidArcs(i).EndAngle > 360 AndAlso Angle < MidArcs(i).StartAngle Then Angle = Angle + 360
                        If Angle <= MidArcs(i).EndAngle Then
                            If Angle >= MidArcs(i).StartAngle Then
                                SaveOldArcInfo(i, crossPts(j))
                                SaveCrossPS(crossPts(j))
                            Else
                                Continue For
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Two straight lines cross at most once, so each old piece is cut at most once; For bounds are
    ''' fixed at loop start, so pieces appended by SaveOldLineInfo are not checked again.
    ''' </summary>
    Private Sub OldLineBreakByLine()
        '断老线（直线） ,只能断一条
        If MediPs Is Nothing Then Exit Sub
        Dim Crossp As New PointDouble
        For i As Integer = 0 To MediPs.Length - 1 Step 2
            Crossp = GetTowLineIntersecPt(rPS(0), rPS(1), MediPs(i), MediPs(i + 1))
            If IsPtDblNothing(Crossp) = True Then Continue For '平行（包含重叠）
            If IsLineLineBreak(rPS(0), rPS(1), MediPs(i), MediPs(i + 1), Crossp) = True Then
                ' A crossing at an end of the old piece is only recorded, to cut the new line
                ' there.
                If IsSamePoint(MediPs(i + 1), Crossp) = True Or IsSamePoint(MediPs(i), Crossp) = True Then
                    SaveCrossPS(Crossp)
                Else
                    SaveOldLineInfo(i, Crossp)
                    SaveCrossPS(Crossp)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Cuts each old arc piece where the new line crosses it, up to twice. Crosspts(0) is judged
    ''' into IsArcHead and Crosspts(1) into IsArcTail; two equal points count as one touching
    ''' crossing.
    ''' </summary>
    Private Sub OldArcBreakByLine()
        '断老弧（直线）,只能断一个
        If MidArcs Is Nothing Then Exit Sub

        Dim Crosspts() As PointDouble = Nothing
        Dim IsArcHead As Boolean, IsArcTail As Boolean
        Dim Pt1 As PointDouble, pt2 As PointDouble
        For i As Integer = 0 To MidArcs.Length - 1
            ComponentMath.GetArcLineIntersectPt(rPS(0), rPS(1), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, Crosspts)
            If Crosspts Is Nothing Then Continue For
            IsArcHead = False : IsArcTail = False
            If Crosspts.Length = 1 Then
                IsArcHead = IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), Crosspts(0))
            Else
                If IsSamePoint(Crosspts(0), Crosspts(1)) = True Then '重合
                    IsArcHead = IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), Crosspts(0))
                    IsArcTail = False
                Else '两个点
                    IsArcHead = IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), Crosspts(0))
                    IsArcTail = IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), Crosspts(1))
                End If
            End If
            If IsArcHead = True AndAlso IsArcTail = True Then '弧在中断，则断两次
                Dim ps(1) As PointDouble
                GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ps)
                Pt1 = ps(0)
                pt2 = ps(1)
                ' Both crossings valid: when one sits on an end of the piece it is cut only at the
                ' other, when they sit on both ends nothing is cut, and otherwise it is cut at
                ' both.
                If IsSamePoint(pt2, Crosspts(0)) Then
                    If IsSamePoint(Pt1, Crosspts(1)) Then Continue For
                    Dim Angle1 As Double = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(1))
                    SaveCrossPS(Crosspts(1))
                ElseIf IsSamePoint(Pt1, Crosspts(0)) Then
                    If IsSamePoint(pt2, Crosspts(1)) Then Continue For
                    Dim Angle1 As Double = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(1))
                    SaveCrossPS(Crosspts(1))
                ElseIf IsSamePoint(pt2, Crosspts(1)) Then
                    Dim Angle1 As Double = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(0))
                    SaveCrossPS(Crosspts(0))
                ElseIf IsSamePoint(Pt1, Crosspts(1)) Then
                    Dim Angle1 As Double = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(0))
                    SaveCrossPS(Crosspts(0))
                Else
                    ' A crossing whose angle, compared without lifting by 360, exceeds EndAngle
                    ' leaves the piece uncut.
                    Dim Angle1 As Double = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    Dim Angle2 As Double = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    If Angle2 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(0), Crosspts(1))
                    SaveCrossPS(Crosspts(0))
                    SaveCrossPS(Crosspts(1))
                End If
            ElseIf IsArcHead = True Then
                Dim ps(1) As PointDouble
                GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ps)
                Pt1 = ps(0)
                pt2 = ps(1)
                ' A single crossing at an end of the piece snaps that end's angle to the crossing
                ' and records it; an end angle falling below the start gains 360.
                If IsSamePoint(pt2, Crosspts(0)) Then
                    MidArcs(i).StartAngle = MidArcs(i).StartAngle
                    MidArcs(i).EndAngle = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    If MidArcs(i).StartAngle > MidArcs(i).EndAngle Then
                        MidArcs(i).EndAngle += 360
                    End If
                    SaveCrossPS(Crosspts(0))
                ElseIf IsSamePoint(Pt1, Crosspts(0)) Then
                    MidArcs(i).StartAngle = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    MidArcs(i).EndAngle = MidArcs(i).EndAngle
                    SaveCrossPS(Crosspts(0))
                Else
                    Dim Angle1 As Double = GetLineAngle(Crosspts(0), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(0))
                    SaveCrossPS(Crosspts(0))
                End If

            ElseIf IsArcTail = True Then
                Dim ps(1) As PointDouble
                GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ps)
                Pt1 = ps(0)
                pt2 = ps(1)
                If IsSamePoint(pt2, Crosspts(1)) Then
                    MidArcs(i).StartAngle = MidArcs(i).StartAngle
                    MidArcs(i).EndAngle = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    If MidArcs(i).StartAngle > MidArcs(i).EndAngle Then
                        MidArcs(i).EndAngle += 360
                    End If
                    SaveCrossPS(Crosspts(1))
                ElseIf IsSamePoint(Pt1, Crosspts(1)) Then
                    MidArcs(i).StartAngle = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    MidArcs(i).EndAngle = MidArcs(i).EndAngle
                    SaveCrossPS(Crosspts(1))

                Else
                    Dim Angle1 As Double = GetLineAngle(Crosspts(1), MidArcs(i).OriginPt)
                    If Angle1 > MidArcs(i).EndAngle Then Continue For
                    SaveOldArcInfo(i, Crosspts(1))
                    SaveCrossPS(Crosspts(1))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends a new-line piece with fid -1, growing MediPs by two and SelectFids and SelectTypes
    ''' by one, so MediPs.Length stays twice SelectFids.Length.
    ''' </summary>
    Private Sub CalNewLineInfo(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)
            ReDim Preserve SelectFids(SelectFids.Length)
            ReDim Preserve SelectTypes(SelectTypes.Length)
        End If
        SelectFids(SelectFids.Length - 1) = -1
        SelectTypes(SelectTypes.Length - 1) = type
        MediPs(MediPs.Length - 2) = pt1
        MediPs(MediPs.Length - 1) = pt2

    End Sub
    ''' <summary>
    ''' Appends a new-arc piece with fid -1, growing the three arc buffers together so they stay
    ''' index for index.
    ''' </summary>
    Private Sub CalNewArcInfo(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer)
        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        End If
        ArcSelectFids(ArcSelectFids.Length - 1) = -1
        ArcSelectTypes(ArcSelectTypes.Length - 1) = type
        MidArcs(MidArcs.Length - 1).OriginPt = OriginPt
        MidArcs(MidArcs.Length - 1).Radius = Radius
        MidArcs(MidArcs.Length - 1).StartAngle = StartAngle
        MidArcs(MidArcs.Length - 1).EndAngle = EndAngle

    End Sub
    ''' <summary>
    ''' Adds an existing arc to the arc buffers under its fid and type, converting its stored angles
    ''' to working ones. Arcs whose record type is -1 are left out, so they are neither cut nor
    ''' rewritten.
    ''' </summary>
    Private Sub GetOldArcInfoByfid(ByVal fid As Integer)
        Dim Arc As ArcBlock
        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        If Rec.type = -1 Then Exit Sub '过桥不打断桥梁
        If MidArcs Is Nothing Then
            ReDim MidArcs(0)
            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)
        Else
            ReDim Preserve MidArcs(MidArcs.Length)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        End If
        ArcSelectFids(ArcSelectFids.Length - 1) = fid
        ArcSelectTypes(ArcSelectTypes.Length - 1) = Rec.type
        Arc = New ArcBlock
        If CadObj.GetObjValue(CType(Arc, GraphicsBlock), fno, fid) Then
            MidArcs(MidArcs.Length - 1).OriginPt = GetOriginPtByMbr(Arc.DblMbr)
            MidArcs(MidArcs.Length - 1).Radius = GetRadiusByMbr(Arc.DblMbr)
            MidArcs(MidArcs.Length - 1).StartAngle = 360 - Arc.EndAng
            MidArcs(MidArcs.Length - 1).EndAngle = 360 - Arc.StartAng
        End If

    End Sub
    ''' <summary>
    ''' Adds an existing line to the line buffers under its fid and type, taking its first two
    ''' vertices; unlike arcs, no record type is left out.
    ''' </summary>
    Private Sub GetOldLineInfoByfid(ByVal fid As Integer)
        Dim PolyLine As PolyLineBlock
        Dim Rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim SelectFids(0)
            ReDim SelectTypes(0)
        Else
            ReDim Preserve MediPs(MediPs.Length + 1)
            ReDim Preserve SelectFids(SelectFids.Length)
            ReDim Preserve SelectTypes(SelectTypes.Length)
        End If
        SelectFids(SelectFids.Length - 1) = fid
        SelectTypes(SelectTypes.Length - 1) = Rec.type
        PolyLine = New PolyLineBlock
        If CadObj.GetObjValue(CType(PolyLine, GraphicsBlock), fno, fid) Then     'MediPs可不为四个点，PolyLine.ps只有两个点。
            MediPs(MediPs.Length - 2) = PolyLine.ps(0)
            MediPs(MediPs.Length - 1) = PolyLine.ps(1)
        End If
    End Sub
    ''' <summary>
    ''' Splits the line piece starting at MediPs(index), index being even, at Crosspt: the piece
    ''' keeps head to Crosspt, and a new piece with the same fid and type, stored as tail then
    ''' Crosspt, is appended. index / 2 gives a whole Double for an even index: index 4 is piece 2.
    ''' (0,0)-(10,0) cut at (4,0) leaves (0,0)-(4,0) and (10,0)-(4,0).
    ''' </summary>
    Private Sub SaveOldLineInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
        ReDim Preserve SelectFids(SelectFids.Length)
        ReDim Preserve SelectTypes(SelectTypes.Length)
        ReDim Preserve MediPs(MediPs.Length + 1)
        SelectFids(SelectFids.Length - 1) = SelectFids(index / 2)
        SelectTypes(SelectTypes.Length - 1) = SelectTypes(index / 2)
        MediPs(MediPs.Length - 2) = MediPs(index + 1)
        MediPs(MediPs.Length - 1) = Crosspt
        MediPs(index + 1) = Crosspt
    End Sub
    ''' <summary>
    ''' Splits arc piece index at Crosspt: it keeps Start to the crossing's angle, and an appended
    ''' piece with the same fid and type takes that angle to End. For a piece running past 360 the
    ''' angle is lifted when that keeps it inside: piece 300 to 420 and a crossing at 20 give 380,
    ''' so 300 to 380 and 380 to 420.
    ''' </summary>
    Private Sub SaveOldArcInfo(ByVal index As Integer, ByVal Crosspt As PointDouble)
        ReDim Preserve ArcSelectFids(ArcSelectFids.Length)
        ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length)
        ReDim Preserve MidArcs(MidArcs.Length)
        ArcSelectFids(ArcSelectFids.Length - 1) = ArcSelectFids(index)
        ArcSelectTypes(ArcSelectTypes.Length - 1) = ArcSelectTypes(index)
        MidArcs(MidArcs.Length - 1).OriginPt = MidArcs(index).OriginPt
        MidArcs(MidArcs.Length - 1).Radius = MidArcs(index).Radius
        Dim angle As Double = GetLineAngle(Crosspt, MidArcs(index).OriginPt)
        If MidArcs(index).EndAngle > 360 AndAlso angle < MidArcs(index).StartAngle AndAlso angle + 360 < MidArcs(index).EndAngle Then angle += 360
        MidArcs(MidArcs.Length - 1).StartAngle = angle
        MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
        MidArcs(index).EndAngle = angle
    End Sub
    ''' <summary>
    ''' Splits into three pieces: the original keeps Start to the lower angle, and two appended
    ''' pieces take lower to higher and higher to End, whichever order the points come in. Piece 0
    ''' to 180 with crossings at 120 and 60 gives 0 to 60, 60 to 120 and 120 to 180.
    ''' </summary>
    Private Sub SaveOldArcInfo(ByVal index As Integer, ByVal Crosspt1 As PointDouble, ByVal CrossPt2 As PointDouble)
        ReDim Preserve ArcSelectFids(ArcSelectFids.Length + 1)
        ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length + 1)
        ReDim Preserve MidArcs(MidArcs.Length + 1)
        ArcSelectFids(ArcSelectFids.Length - 2) = ArcSelectFids(index)
        ArcSelectTypes(ArcSelectTypes.Length - 2) = ArcSelectTypes(index)
        ArcSelectFids(ArcSelectFids.Length - 1) = ArcSelectFids(index)
        ArcSelectTypes(ArcSelectTypes.Length - 1) = ArcSelectTypes(index)
        MidArcs(MidArcs.Length - 2).OriginPt = MidArcs(index).OriginPt
        MidArcs(MidArcs.Length - 2).Radius = MidArcs(index).Radius
        MidArcs(MidArcs.Length - 1).OriginPt = MidArcs(index).OriginPt
        MidArcs(MidArcs.Length - 1).Radius = MidArcs(index).Radius
        Dim angle1 As Double = GetLineAngle(Crosspt1, MidArcs(index).OriginPt)
        Dim angle2 As Double = GetLineAngle(CrossPt2, MidArcs(index).OriginPt)
        If MidArcs(index).EndAngle > 360 Then
            If angle1 < MidArcs(index).StartAngle Then angle1 = angle1 + 360
            If angle2 < MidArcs(index).StartAngle Then angle2 = angle2 + 360
        End If
        If angle1 > angle2 Then
            MidArcs(MidArcs.Length - 2).StartAngle = angle2
            MidArcs(MidArcs.Length - 2).EndAngle = angle1
            MidArcs(MidArcs.Length - 1).StartAngle = angle1
            MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
            MidArcs(index).EndAngle = angle2
        Else
            MidArcs(MidArcs.Length - 2).StartAngle = angle1
            MidArcs(MidArcs.Length - 2).EndAngle = angle2
            MidArcs(MidArcs.Length - 1).StartAngle = angle2
            MidArcs(MidArcs.Length - 1).EndAngle = MidArcs(index).EndAngle
            MidArcs(index).EndAngle = angle1
        End If

    End Sub
    ''' <summary>
    ''' Equality is by IsSamePoint, so points within its tolerance are stored once.
    ''' </summary>
    Private Sub SaveCrossPS(ByVal CrossPt As PointDouble)
        Dim Index As Integer = CrossPS.IndexOf(CrossPt)
        If CrossPsContains(CrossPt) Then Exit Sub
        CrossPS.Add(CrossPt)
    End Sub
    Private Function CrossPsContains(ByVal CPt As PointDouble) As Boolean
        For i As Integer = 0 To CrossPS.Count - 1
            If IsSamePoint(CPt, CType(CrossPS(i), PointDouble)) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Angle swept in the increasing direction from FromAngle to Pt about OriginPt, in 0 to 360.
    ''' </summary>
    Private Function GetArcSweep(ByVal OriginPt As PointDouble, ByVal FromAngle As Double, ByVal Pt As PointDouble) As Double
        ' VB Mod keeps the sign of the dividend, hence the fix-up: from 350 to a point at 10 gives
        ' -340, then 20.
        Dim sweep As Double = (GetLineAngle(Pt, OriginPt) - FromAngle) Mod 360
        If sweep < 0 Then sweep += 360
        Return sweep
    End Function
    ''' <summary>
    ''' Returns the first parameter value of the component's public instance, or 0 for type 0, for
    ''' "栏杆", on a failed query, or when no rows come back.
    ''' </summary>
    Private Function GetPlyByType(ByVal Type As Integer) As Integer
        If Type = 0 Then
            Return 0
        End If
        Dim TypeName As String = ""
        Dim DS As DataSet = Nothing
        Dim str As String = ""
        TypeName = MemoryProperDataClass.GetClassName(Type)
        If TypeName = "栏杆" Then
            Return 0
        Else
            DS = Nothing
            str = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Type)
            If g_db.QueryInterfacePara(str, DS, "构件公共实例图形参数不成功！") = False Then Return 0
            If DS.Tables(0).Rows.Count = 0 Then Return 0
            Dim Width As Integer = 0
            ' For "条形基础(桩承台)" the result is the first value plus twice the second: 600 and 100
            ' give 800; this case needs at least two rows.
            If TypeName = "条形基础(桩承台)" Then
                Width = Width + CInt(DS.Tables(0).Rows(0).Item("value")) '桩承台宽度
                Width = Width + CInt(DS.Tables(0).Rows(1).Item("value")) * 2      'D
                Return Width
            Else
                Return CInt(DS.Tables(0).Rows(0).Item("value"))
            End If
        End If

    End Function
End Class
