Imports CadLib
Imports System.Drawing.Drawing2D
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports RebarFunc

#If NOTUSECADCORECLASS Then
#Else
Imports CadLib.GraphicsBlock
#End If
Imports SqlDbOperating.DBOperationClass
Imports SqlDbOperating.SqlPublicModule
Imports GraphicsMathLib.LayerObjectClass
Imports CadLib.MathClass

''' <summary>
''' MustInherit, so it is only used through derived classes. Its Overridable hooks have empty bodies
''' except Delete and KeyPress, and the drawing helpers all end in CadObj.AppendObject or
''' CadObj.EditObject with a layer number, the graphic and a GraphyRec.
''' </summary>
Public MustInherit Class BaseComponet
    Public Calc As Object
    Public CNOArry() As Integer
    ''' <summary>
    ''' Base numbers of the two temporary layers. DeleteTempDrawing turns them into real layer
    ''' numbers with GetRealCNO: 100099 and 100098 through the one-argument overload, or 500099 and
    ''' 500098 for paper 5.
    ''' </summary>
    Public Shared TCNO As Integer = 99
    Public Shared TFCNO As Integer = 98

    ''' <summary>
    ''' cad总图层号
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared CADFNO As Integer = 1100


    ''' <summary>
    ''' Finds the pub_cpt_class id whose typename equals name and stores it in cpt_id. When several
    ''' rows match, only the first is used; on a failed query or no match it returns False and
    ''' leaves cpt_id as the caller passed it.
    ''' </summary>
    Public Function Getcpt_id(ByRef cpt_id As Integer, ByVal name As String) As Boolean
        Dim g_tb As DataSet = Nothing
        Dim SQLstr As String
        SQLstr = "select a.id from pub_cpt_class a where a.typename=? "

        ' The parameter list is shared, so it is cleared before each query and then filled in the
        ' same order as the ? placeholders; a leftover entry from an earlier call would shift
        ' every binding.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(SQLstr, g_tb, "查询构件类型出错") = False Then
            Return False
        End If
        ' A missing DataSet and an empty first table both count as not found.
        If g_tb Is Nothing OrElse g_tb.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        cpt_id = CInt(g_tb.Tables(0).Rows(0).Item(0))
        g_tb.Dispose()
        g_tb = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Text height for every label built here. All Add*Font and Edit*Font helpers use it, except
    ''' the EditFont overload that takes curfontSize; most arc helpers also pass it on as
    ''' CalcArcLabPos's FontSize argument.
    ''' </summary>
    Private FontSize As Integer = 160


    ''' <summary>
    ''' Loads sys_tipmsg into the shared tipmsgcol once. Each key is a tip name, and each value is
    ''' an inner Collection of message texts keyed by the step number as text. SettipMsg calls this
    ''' first every time, so only the first call reaches the database.
    ''' </summary>
    Public Sub LoadTipMsg()
        ' The collection is created before the query runs, so an empty table still counts as
        ' loaded and later calls do not query again.
        If tipmsgcol Is Nothing Then
            tipmsgcol = New Collection
        Else
            Exit Sub
        End If

        Dim tb As DataSet = Nothing
        Dim SqlStr As String
        SqlStr = "select * from sys_tipmsg"
        g_db.SqlParameters.Clear()
        Call g_db.QueryInterfacePara(SqlStr, tb)
        ' With no rows, tipmsgcol stays an empty collection.
        If tb.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        Dim key As String
        Dim tct As Collection
        For i = 0 To tb.Tables(0).Rows.Count - 1
            key = CStr(tb.Tables(0).Rows(i).Item("name"))
            ' Rows that share a name go into one inner collection: rows (wall, step 1, A) and
            ' (wall, step 2, B) give tipmsgcol("wall") holding A under "1" and B under "2".
            If tipmsgcol.Contains(key) Then
                tct = tipmsgcol.Item(key)
            Else
                tct = New Collection
                tipmsgcol.Add(tct, key)
            End If
            ' A second row with the same name and step repeats the inner key, and Collection.Add
            ' raises an error for a key it already holds.
            tct.Add(CStr(tb.Tables(0).Rows(i).Item("tipMsg")), CStr(tb.Tables(0).Rows(i).Item("step")))
        Next
    End Sub

    ''' <summary>
    ''' Shows the message for operation name at step stepCount on both the status line and the tip
    ''' area, then sets the tool and cursor. The name must be present in tipmsgcol, because
    ''' Collection.Item raises an error for an unknown key; a step with no message just shows an
    ''' empty tip.
    ''' </summary>
    Public Sub SettipMsg(ByVal name As String, ByVal stepCount As Integer, ByVal tiptype As TipType, ByVal tool As ToolInfo, ByVal cursor As CursorType, Optional ByVal fnos() As Integer = Nothing)
        LoadTipMsg()

        Dim tct As Collection
        tct = tipmsgcol.Item(name)
        Dim Tipinfo As String
        Tipinfo = ""
        ' Steps are stored under their decimal text, so stepCount 3 is looked up as "3".
        If tct.Contains(CStr(stepCount)) Then
            Tipinfo = CStr(tct.Item(CStr(stepCount)))
        End If
        CadObj.SetStatusTip(Tipinfo)
        CadObj.SetTipInfo(tiptype, Tipinfo)
        ' For ToolInfo.选择, SetTool is not called, so the current tool stays as it was and fnos is
        ' ignored.
        If tool <> ToolInfo.选择 Then
            CadObj.SetTool(tool, fnos)
        End If
        CadObj.SetCursor(cursor)
    End Sub

    Private Sub SetNoneState()
        CadObj.SetStatusTip("") '状态行
        Call SetPub_cpt_type() '状态
        Call Setpub_cpt_class()
    End Sub


    Private Sub SetPub_cpt_type()
    End Sub


    Private Sub Setpub_cpt_class()

    End Sub


    ''' <summary>
    ''' The base version deletes nothing and returns True, so a derived class that does not override
    ''' it reports every delete as successful.
    ''' </summary>
    Public Overridable Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Init and Leave, like the mouse, text and redraw hooks below, have empty Overridable bodies;
    ''' a derived class that does not override one simply ignores that event.
    ''' </summary>
    Public Overridable Sub Init()
    End Sub
    Public Overridable Sub Leave()

    End Sub


    Public Overridable Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub


    ''' <summary>
    ''' ret is ByRef so an override can hand a result back to the caller; the base leaves it as it
    ''' came in.
    ''' </summary>
    Public Overridable Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub

    Public Overridable Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    Public Overridable Sub MouseMove(ByVal p As System.Drawing.Point)

    End Sub

    ''' <summary>
    ''' This is the only event hook with a base body: each key press clears the status tip. An
    ''' override that does not call MyBase.KeyPress therefore keeps the tip on screen.
    ''' </summary>
    Public Overridable Sub KeyPress(ByVal key As Integer)
        CadObj.SetStatusTip("")
    End Sub
    Public Overridable Sub MouseUp(ByVal p As System.Drawing.Point)

    End Sub


    Public Overridable Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)

    End Sub
    ''' <summary>
    ''' ReDraw and CopyObj take a CadCore as a parameter instead of using the CadObj that the other
    ''' helpers reach directly.
    ''' </summary>
    Public Overridable Sub ReDraw(ByVal CadObj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
    End Sub

    Public Overridable Sub GetCNO()
    End Sub
    Public Overridable Sub CopyObj(CadObj As CadLib.CadCore, yPaperId As Integer, mPaperId As Integer, comptype As String)

    End Sub
    ''' <summary>
    ''' Replaces all instances of component class ClassName on paper mPaperId with copies of those
    ''' on paper yPaperId. The target's instances and their property rows are deleted first. Each
    ''' source row is then inserted under a new id from GetNextins_cpt_item and its property rows
    ''' are copied under new ids, while OldTypes and NewTypes record each old/new id pair at the
    ''' same index.
    ''' </summary>
    Public Sub CopyCom(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal ClassName As String, ByRef OldTypes() As Integer, ByRef NewTypes() As Integer)
        Dim g_tb As DataSet = Nothing
        Dim sqlstr As String = ""

        ' The join keeps only ins_cpt_item rows on the target paper whose pub_id belongs to a
        ' pub_cpt_item under the pub_cpt_class named ClassName, so other classes on that paper are
        ' untouched.
        sqlstr = "select a.id  from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mPaperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ClassName, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sqlstr, g_tb, "复制楼层构件出错！") = False Then
            g_tb.Dispose()
            g_tb = Nothing
            Exit Sub
        End If
        Dim i As Integer

        ' Both deletes key on the same instance id: first the instance row, then every property
        ' row whose pid points at it.
        For i = 0 To g_tb.Tables(0).Rows.Count - 1
            sqlstr = "delete from ins_cpt_item  where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(g_tb.Tables(0).Rows(i).Item("id")), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True)
            sqlstr = "delete from ins_cpt_item_property where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(g_tb.Tables(0).Rows(i).Item("id")), Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True)
        Next
        ' The source query reuses g_tb and also reads pub_id and orderid, which the copies keep
        ' unchanged.
        sqlstr = "select a.id,a.pub_id,a.orderid from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(yPaperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ClassName, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sqlstr, g_tb, "复制楼层构件出错!") = False Then
            g_tb.Dispose()
            g_tb = Nothing
            Exit Sub
        End If


        ' With no source rows, the target paper ends up with no instances of this class, because
        ' the delete above has already run.
        If g_tb.Tables(0).Rows.Count = 0 Then
            g_tb.Dispose()
            g_tb = Nothing
            Exit Sub
        End If
        For i = 0 To g_tb.Tables(0).Rows.Count - 1
            Dim Curid As Integer
            ' Each copy gets a fresh id. The insert binds its four values by position as new id,
            ' target paper, pub_id and orderid.
            Curid = GetNextins_cpt_item()
            sqlstr = "insert into ins_cpt_item values (?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Curid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(mPaperId, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(g_tb.Tables(0).Rows(i).Item("pub_id"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(g_tb.Tables(0).Rows(i).Item("orderid"), Nothing, Nothing, Nothing)


            ' A failed insert ends the copy. Rows inserted before it remain, and OldTypes/NewTypes
            ' list only those, since each pair is recorded after its insert succeeds.
            If g_db.ExecSQLPara(sqlstr, True, "复制楼层构件出错！") = False Then
                Exit Sub
            End If
            ' Both arrays grow by one per copied row, and arrays the caller passes already filled
            ' are appended to. Copying source ids 11, 12 and 13 into 41, 42 and 43 from empty
            ' arrays gives OldTypes {11,12,13} and NewTypes {41,42,43}.
            If OldTypes Is Nothing Then
                ReDim OldTypes(0)
                ReDim NewTypes(0)
            Else
                ReDim Preserve OldTypes(OldTypes.Length)
                ReDim Preserve NewTypes(NewTypes.Length)
            End If
            OldTypes(OldTypes.Length - 1) = CInt(g_tb.Tables(0).Rows(i).Item("id"))
            NewTypes(NewTypes.Length - 1) = Curid
            Dim g_tb1 As DataSet = Nothing
            ' Properties are read from the source instance id and written under the new instance
            ' id Curid, so they follow the copy.
            sqlstr = "select * from ins_cpt_item_property where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(g_tb.Tables(0).Rows(i).Item("id")), Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sqlstr, g_tb1, "复制楼层构件属性出错！") = False Then
                g_tb1.Dispose()
                g_tb1 = Nothing
                Exit Sub
            End If
            If g_tb.Tables(0).Rows.Count = 0 Then
                g_tb1.Dispose()
                g_tb1 = Nothing
            Else
                Dim j As Integer
                Dim Curid1 As Integer
                For j = 0 To g_tb1.Tables(0).Rows.Count - 1
                    Curid1 = GetNextIns_cpt_item_propertyid()
                    sqlstr = "insert into ins_cpt_item_property values (?,?,?,?)"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(Curid, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(Curid1, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(g_tb1.Tables(0).Rows(j).Item("name"), Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(g_tb1.Tables(0).Rows(j).Item("value"), Nothing, Nothing, Nothing)
                    ' Property inserts are not checked, so the loop continues with the next
                    ' property and the next instance whatever this returns.
                    g_db.ExecSQLPara(sqlstr, True, "复制构件楼层属性出错")
                Next
                g_tb1.Dispose()
                g_tb1 = Nothing
            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends rec's caption as text on layer fno, placed by CalcLabPos with zero extra gap. Its
    ''' anchor therefore sits only half the measured text height off the segment's midpoint, where
    ''' AddFont adds 200 more.
    ''' </summary>
    Public Sub FontPC(ByVal fno As Integer, ByRef Rec As GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pencode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        obj.PenCode = pencode
        ' CalcLabPos needs TextStr and TextSize set before the call, because it measures the
        ' caption to work out the placement.
        CalcLabPos(obj, pt1, pt2, 0)
        CadObj.AppendObject(fno, obj, Rec)
    End Sub

    ''' <summary>
    ''' Adds a caption label on layer fno, 200 units plus half the text height off the pt1–pt2
    ''' segment, on the larger-Y side that CalcLabPos chooses; pencode defaults to 0.
    ''' </summary>
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal pencode As Integer = 0)
        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.PenCode = pencode
        CalcLabPos(obj, pt1, pt2, 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    ''' <summary>
    ''' Places the caption exactly at pt with the given rotation, with no measuring or offset, for
    ''' callers that have already worked out the position.
    ''' </summary>
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As PointDouble, ByVal Angle As Integer, ByVal penCode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = penCode
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.Angle = Angle
        obj.X = pt.X
        obj.Y = pt.Y
        Cadobj.AppendObject(fno, obj, rec)

    End Sub
    ''' <summary>
    ''' Places the caption with CalcLabPos1. That routine moves the text out from the segment's
    ''' midpoint along the caller's Angle, rather than along a normal taken from the segment, using
    ''' a gap of 200 beyond half the text height.
    ''' </summary>
    Public Sub AddPosFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal pencode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = pencode
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        CalcLabPos1(obj, pt1, pt2, Angle, 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub


    ''' <summary>
    ''' Like AddFont, but the gap grows with width: a width of 240 puts the text 440 plus half the
    ''' text height off the segment.
    ''' </summary>
    Public Sub AddLineFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = pencode
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        CalcLabPos(obj, pt1, pt2, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    ''' <summary>
    ''' Mirror of AddLineFont: CalcLabDownPos moves the label toward smaller Y, and width is passed
    ''' here without the extra 200.
    ''' </summary>
    Public Sub AddLineDownFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = pencode
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        CalcLabDownPos(obj, pt1, pt2, width)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    ''' <summary>
    ''' Labels an arc with centre Ori. CalcArcLabPos finds the point at the middle angle, builds a
    ''' tangent line through it, and moves the text along the middle angle by width + 200 beyond
    ''' half its height.
    ''' </summary>
    Public Sub AddArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal pencode As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        labObj.PenCode = pencode
        CalcArcLabPos(labObj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub
    ''' <summary>
    ''' Same as AddArcFont, but through CalcArcLabDowPos, whose sideways shift along the tangent
    ''' runs the other way.
    ''' </summary>
    Public Sub AddArcDownFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal pencode As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        labObj.PenCode = pencode
        CalcArcLabDowPos(labObj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub
    ''' <summary>
    ''' Arc label with no pen code and no extra gap. The 120 is passed as CalcArcLabPos's FontSize
    ''' argument, while the text itself keeps FontSize.
    ''' </summary>
    Public Sub AddArcFontPC(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        CalcArcLabPos(labObj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub
    ''' <summary>
    ''' Appends an arc of radius r around pt. Angles are stored reflected and swapped, StartAng =
    ''' 360 − EndAngle and EndAng = 360 − StartAngle, so an arc from 30 to 90 is stored as 270 to
    ''' 330. GetPartObj, IsCoincide and DrawSrc undo this with the same 360 − x.
    ''' </summary>
    Public Sub AddArc(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pencode As Integer)

        Dim arcobj As New ArcBlock
        arcobj.PenCode = pencode
        arcobj.StartAng = 360 - EndAngle
        arcobj.EndAng = 360 - StartAngle
        ' The arc is defined by the bounding square of its full circle: pt (1000, 500) with r 200
        ' gives X 800..1200 and Y 300..700.
        arcobj.DblMbr.XMin = pt.X - r
        arcobj.DblMbr.YMin = pt.Y - r
        arcobj.DblMbr.XMax = pt.X + r
        arcobj.DblMbr.YMax = pt.Y + r
        Cadobj.AppendObject(fno, arcobj, rec)
    End Sub


    ''' <summary>
    ''' Unlike most helpers, this draws through the CadObj the class reaches directly, not through a
    ''' CadCore parameter. The polyline has exactly the two given points.
    ''' </summary>
    Public Sub AddLine(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal Pencode As Integer = 0)
        Dim GraphyPs(1) As PointDouble
        Dim Obj As New CadLib.PolyLineBlock
        Obj.PenCode = Pencode
        Obj.Ps = GraphyPs
        GraphyPs(0) = pt1
        GraphyPs(1) = pt2
        CadObj.AppendObject(fno, Obj, rec)
    End Sub

    ''' <summary>
    ''' A null point array adds nothing. Otherwise the array becomes the polyline's point list, with
    ''' the block's default pen and pattern.
    ''' </summary>
    Public Sub AddLines(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble)
        If Ps Is Nothing Then
            Exit Sub
        End If

        Dim obj As New PolyLineBlock

        obj.Ps = Ps
        Cadobj.AppendObject(fno, obj, rec)


    End Sub
    ''' <summary>
    ''' Same as the overload above, but sets pen and pattern; PatternCode defaults to 0.
    ''' </summary>
    Public Sub AddLines(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble, ByVal PenCode As Integer, Optional ByVal PatternCode As Integer = 0)
        If Ps Is Nothing Then
            Exit Sub
        End If

        Dim obj As New PolyLineBlock
        obj.PenCode = PenCode
        obj.PatternCode = PatternCode
        obj.Ps = Ps
        Cadobj.AppendObject(fno, obj, rec)


    End Sub


    ''' <summary>
    ''' Adds a circle of radius r centred on pt, stored as the bounding square from pt − r to pt + r
    ''' on both axes.
    ''' </summary>
    Public Sub AddElliPs(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double)
        Dim eobj As New EllipseBlock
        eobj.DblMbr.XMin = pt.X - r
        eobj.DblMbr.YMin = pt.Y - r
        eobj.DblMbr.XMax = pt.X + r
        eobj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, eobj, rec)
    End Sub
    Public Sub AddElliPs(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim eobj As New EllipseBlock
        eobj.PatternCode = PatternCode
        eobj.PenCode = pencode
        eobj.DblMbr.XMin = pt.X - r
        eobj.DblMbr.YMin = pt.Y - r
        eobj.DblMbr.XMax = pt.X + r
        eobj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, eobj, rec)
    End Sub

    Public Sub EditPenCode(ByVal fno As Integer, ByVal fid As Integer, ByVal pencode As Integer)
        CadObj.SetGraphyColor(fno, fid, pencode)
    End Sub
    ''' <summary>
    ''' Builds one UnionBlock holding all lines first and then all arcs, each in array order, with
    ''' one pen and pattern for the whole union; a null array contributes nothing. The order matters
    ''' to code that walks a union piece by piece, such as UnionTransOrderPs, which expects each
    ''' piece to share an end point with the one before.
    ''' </summary>
    Public Sub AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim unionObj As New UnionBlock
        unionObj.PenCode = pencode
        unionObj.PatternCode = PatternCode
        If LineObj IsNot Nothing Then
            Dim i As Integer
            For i = 0 To LineObj.Length - 1
                unionObj.data.Add(LineObj(i))
            Next
        End If

        Dim j As Integer
        If ArcObj IsNot Nothing Then
            For j = 0 To ArcObj.Length - 1
                unionObj.data.Add(ArcObj(j))
            Next
        End If
        Cadobj.AppendObject(fno, unionObj, rec)
    End Sub

    ''' <summary>
    ''' Returns the new union even when Objs is null or empty. In that case nothing is appended, and
    ''' the returned union is on no layer.
    ''' </summary>
    Public Function AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Objs As Collection) As UnionBlock
        Dim unionObj As New UnionBlock
        If Objs IsNot Nothing AndAlso Objs.Count > 0 Then
            unionObj.data = Objs
            Cadobj.AppendObject(fno, unionObj, rec)
        End If
        Return unionObj
    End Function
    ''' <summary>
    ''' As above, with pen and pattern set on the union before it is appended.
    ''' </summary>
    Public Function AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Objs As Collection, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0) As UnionBlock
        Dim unionObj As New UnionBlock
        unionObj.PenCode = pencode
        unionObj.PatternCode = PatternCode
        If Objs IsNot Nothing AndAlso Objs.Count > 0 Then
            unionObj.data = Objs
            Cadobj.AppendObject(fno, unionObj, rec)
        End If
        Return unionObj
    End Function

    ''' <summary>
    ''' Builds an arc block without adding it to a layer, using the same reflected angles as AddArc:
    ''' start 0 and end 90 are stored as 270 and 360.
    ''' </summary>
    Public Function ArcObj(ByVal Origin As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As CadLib.ArcBlock
        Dim arcBlk As New ArcBlock
        arcBlk.StartAng = 360 - EndAngle
        arcBlk.EndAng = 360 - StartAngle
        arcBlk.DblMbr.XMin = Origin.X - Radius
        arcBlk.DblMbr.YMin = Origin.Y - Radius
        arcBlk.DblMbr.XMax = Origin.X + Radius
        arcBlk.DblMbr.YMax = Origin.Y + Radius
        Return arcBlk
    End Function

    ''' <summary>
    ''' Builds a two-point polyline block that is not yet on any layer.
    ''' </summary>
    Public Function LineObj(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As CadLib.PolyLineBlock
        Dim lineBlk As New PolyLineBlock
        ReDim lineBlk.ps(1)
        lineBlk.ps(0) = pt1
        lineBlk.ps(1) = pt2
        Return lineBlk
    End Function
    Public Function LineObj(ByVal ps() As PointDouble) As CadLib.PolyLineBlock
        Dim lineBlk As New PolyLineBlock
        ReDim lineBlk.ps(ps.Length - 1)
        lineBlk.ps = ps
        Return lineBlk
    End Function

    ''' <summary>
    ''' Builds a fresh GraphyRec from Type, fid and caption, and replaces object fid on layer fno
    ''' with a caption label 200 off the segment. No pen code is set on this label.
    ''' </summary>
    Public Sub EditFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        Dim Rec As New GraphyRec
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        Rec.type = Type
        Rec.fid = fid
        Rec.caption = caption
        labObj.TextStr = caption
        CalcLabPos(labObj, pt1, pt2, 200)
        CadObj.EditObject(fno, fid, labObj, Rec)
    End Sub

    ''' <summary>
    ''' Replaces rec.fid on layer fno with a graphic the caller has already built.
    ''' </summary>
    Public Sub EditFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal labObj As GraphicsBlock)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub
    ''' <summary>
    ''' Edit counterpart of FontPC: zero extra gap, and the label replaces rec.fid.
    ''' </summary>
    Public Sub EditFontpc(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = Rec.caption
        CalcLabPos(labObj, pt1, pt2, 0)
        CadObj.EditObject(fno, Rec.fid, labObj, Rec)
    End Sub


    ''' <summary>
    ''' Edit counterpart of AddArcFont with the fixed 200 gap; the overload below adds Width to it.
    ''' </summary>
    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        CalcArcLabPos(labObj, Ori, Radius, StartAngle, EndAngle, FontSize, 200)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)

    End Sub
    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Width As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        CalcArcLabPos(labObj, Ori, Radius, StartAngle, EndAngle, FontSize, 200 + Width)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    ''' <summary>
    ''' Edit counterpart of AddArcFontPC, with no extra gap.
    ''' </summary>
    Public Sub EditArcFontPC(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        CalcArcLabPos(labObj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)

    End Sub
    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = Rec.caption
        CalcLabPos(labObj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, labObj, Rec)
    End Sub
    ''' <summary>
    ''' Same as the overload above, but with a caller-chosen text height. The placement is measured
    ''' at that height, so a larger size also moves the label further off the segment.
    ''' </summary>
    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal curfontSize As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = curfontSize
        labObj.TextStr = Rec.caption
        CalcLabPos(labObj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, labObj, Rec)
    End Sub
    ''' <summary>
    ''' Edit counterpart of AddLineFont: a gap of width + 200 beyond half the text height.
    ''' </summary>
    Public Sub EditLineFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextStr = rec.caption
        labObj.TextSize = FontSize

        CalcLabPos(labObj, pt1, pt2, width + 200)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)

    End Sub

    ''' <summary>
    ''' Replaces rec.fid on layer fno with a polyline through Ps; pen and pattern are not set.
    ''' </summary>
    Public Sub EditLines(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble)
        Dim polyobj As New PolyLineBlock
        polyobj.Ps = Ps
        Cadobj.EditObject(fno, Rec.fid, polyobj, Rec)
    End Sub
    ''' <summary>
    ''' Replaces an arc using the same reflected angles as AddArc, so the stored object matches what
    ''' AddArc would create.
    ''' </summary>
    Public Sub EditArc(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        Dim Arcobj As New ArcBlock
        Arcobj.StartAng = 360 - EndAng
        Arcobj.EndAng = 360 - StartAng
        Arcobj.DblMbr.XMin = pt.X - r
        Arcobj.DblMbr.YMin = pt.Y - r
        Arcobj.DblMbr.XMax = pt.X + r
        Arcobj.DblMbr.YMax = pt.Y + r
        CadObj.EditObject(fno, Rec.fid, Arcobj, Rec)
    End Sub

    Public Sub EditLine(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim GraphyPs(1) As PointDouble
        Dim Obj As New PolyLineBlock
        Obj.Ps = GraphyPs
        GraphyPs(0) = pt1
        GraphyPs(1) = pt2
        CadObj.EditObject(fno, Rec.fid, Obj, Rec)
    End Sub

    Public Sub EditEllips(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double)
        Dim eobj As New EllipseBlock()
        eobj.DblMbr.XMin = pt.X - r
        eobj.DblMbr.YMin = pt.Y - r
        eobj.DblMbr.XMax = pt.X + r
        eobj.DblMbr.YMax = pt.Y + r
        Cadobj.EditObject(fno, Rec.fid, eobj, Rec)
    End Sub

    ''' <summary>
    ''' Returns the point with the largest Y; on a tie the earliest wins, because the test is
    ''' strict. For (0,0), (5,10) and (8,10) it returns (5,10). A null array gives a default
    ''' PointDouble.
    ''' </summary>
    Public Function GetLabPt(ByVal poleps() As CadLib.PointDouble) As CadLib.PointDouble
        Dim i As Integer
        GetLabPt = New PointDouble
        If poleps IsNot Nothing Then
            GetLabPt = poleps(0)
            For i = 1 To poleps.Length - 1
                If GetLabPt.Y < poleps(i).Y Then
                    GetLabPt = poleps(i)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Flattens the union to points with UnionTransPs and picks the highest one as above; no points
    ''' gives a default point.
    ''' </summary>
    Public Function GetLabPt(ByVal unionObj As CadLib.UnionBlock) As CadLib.PointDouble
        Dim ps As PointDouble() = Nothing
        UnionTransPs(unionObj, ps)
        Return GetLabPt(ps)
    End Function

    ''' <summary>
    ''' Screen-point twin of the first overload, with the same largest-Y rule.
    ''' </summary>
    Public Function GetLabPt(ByVal poleps() As System.Drawing.Point) As System.Drawing.Point
        Dim i As Integer
        GetLabPt = New System.Drawing.Point
        If poleps IsNot Nothing Then
            GetLabPt = poleps(0)
            For i = 1 To poleps.Length - 1
                If GetLabPt.Y < poleps(i).Y Then
                    GetLabPt = poleps(i)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the union from lines, then arcs, and replaces Rec.fid with it; unlike AddUnion, no
    ''' pen or pattern is set.
    ''' </summary>
    Public Sub EditUnion(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock)


        Dim obj As New UnionBlock
        If LineObj IsNot Nothing Then
            Dim i As Integer
            For i = 0 To LineObj.Length - 1
                obj.data.Add(LineObj(i))
            Next
        End If

        Dim j As Integer
        If ArcObj IsNot Nothing Then
            For j = 0 To ArcObj.Length - 1
                obj.data.Add(ArcObj(j))
            Next
        End If
        Cadobj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    ''' <summary>
    ''' EditGraphy uses the fid argument, not rec.fid, so the two may differ.
    ''' </summary>
    Public Sub EditGraphy(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal rec As GraphyRec)
        CadObj.EditObject(fno, fid, Graphy, rec)
    End Sub

    Public Sub AddGraphy(ByVal graphy As GraphicsBlock, ByVal fno As Integer, ByVal rec As GraphyRec)
        CadObj.AppendObject(fno, graphy, rec)
    End Sub


    ''' <summary>
    ''' Shared form of AddGraphy that takes the CadCore explicitly, so it can be called without an
    ''' instance.
    ''' </summary>
    Public Shared Sub AddGraphy(ByVal CadObj As CadCore, _
                               ByVal graphy As GraphicsBlock, ByVal fno As Integer, ByVal rec As GraphyRec)
        CadObj.AppendObject(fno, graphy, rec)
    End Sub

    ''' <summary>
    ''' Removes the 临时图层 marker row from prj_layer_set for one paper. InitLayer returns early while
    ''' such a row exists, so removing it lets InitLayer build the layers again.
    ''' </summary>
    Private Sub UpdataPrj_Layer_set(ByVal papperid As Integer)
        Dim SqlStr As String = ""

        SqlStr = "delete  from prj_layer_set where paperid=? and layername='临时图层'"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(papperid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(SqlStr, True)

    End Sub

    ''' <summary>
    ''' Deletes the two temporary layers and their marker row, then recreates them through
    ''' InitLayer.
    ''' </summary>
    Public Sub DeleteTempDrawing()
        Dim fno As Integer
        ' The deletes run under CadObj.threadLock. Any exception inside is shown in a message box
        ' and swallowed, so InitLayer still runs afterwards.
        SyncLock CadObj.threadLock
            Try


                ' The one-argument GetRealCNO adds 100000, so these are layers 100099 and 100098,
                ' while the marker row removed below is the one for CadObj.CurPaper.
                fno = GetRealCNO(TCNO)
                CadObj.DelLayer(fno)
                fno = GetRealCNO(TFCNO)
                CadObj.DelLayer(fno)
                UpdataPrj_Layer_set(CadObj.CurPaper)
            Catch exp As Exception
                MsgBox(exp.Message)
            End Try
        End SyncLock
        ' Runs after the lock is released. If an earlier step threw before UpdataPrj_Layer_set
        ' ran, the marker row is still there and InitLayer returns without recreating anything.
        Call InitLayer("临时图层")
    End Sub

    ''' <summary>
    ''' Same as DeleteTempDrawing() for an explicit paper: layers paperid * 100000 + 99 and + 98
    ''' (300099 and 300098 for paper 3) are removed, then rebuilt by the two-argument InitLayer.
    ''' </summary>
    Public Sub DeleteTempDrawing(ByVal paperid As Integer)
        Dim fno As Integer
        SyncLock CadObj.threadLock
            Try


                fno = GetRealCNO(paperid, TCNO)
                CadObj.DelLayer(fno)
                fno = GetRealCNO(paperid, TFCNO)
                CadObj.DelLayer(fno)
                UpdataPrj_Layer_set(paperid)
            Catch exp As Exception
                MsgBox(exp.Message)
            End Try
        End SyncLock
        Call InitLayer("临时图层", paperid)
    End Sub

    ''' <summary>
    ''' Places a label beside the pt1–pt2 segment by stepping from the midpoint first along a folded
    ''' normal and then sideways, using GetExtendPt for both steps instead of the rotation that
    ''' CalcLabPos uses.
    ''' </summary>
    Public Sub CalcLabPos2(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim txtSize As New SizeF

        Dim gr2 As System.Drawing.Drawing2D.GraphicsPath
        gr2 = New GraphicsPath

        ' The caption is measured as an Arial outline with style 2 (italic) at em size TextSize,
        ' so the bounds come out in drawing units rather than screen pixels.
        gr2.AddString(obj.TextStr, New FontFamily("arial"), 2, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rectF As System.Drawing.RectangleF = gr2.GetBounds
        txtSize.Width = rectF.Width
        txtSize.Height = rectF.Height

        ' a is the measured text width. b is the distance from the segment to the text's middle:
        ' half the measured height plus the requested gap.
        Dim a As Double = txtSize.Width
        Dim b As Double = txtSize.Height / 2 + Hight
        Dim Angle As Double = 0
        ' The text rotation is folded so the label never reads upside down: 30° gives −30, 150°
        ' gives 30, and 210° first becomes 30 and then −30.
        Angle = ComponentMath.GetLineAngle(pt1, pt2)
        obj.Angle = CInt(Angle)
        If obj.Angle >= 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        Dim orginpt As PointDouble
        orginpt.X = (pt1.X + pt2.X) / 2
        orginpt.Y = (pt1.Y + pt2.Y) / 2


        ' The normal is folded into (0, 180]: a segment at 0° gives 90, one at 100° gives 10 (190
        ' − 180), and 270° gives 0, which is turned into 180.
        Angle = Angle + 90
        If Angle >= 360 Then
            Angle = Angle - 360
        End If
        If Angle > 180 Then
            Angle = Angle - 180
        End If
        If Angle = 0 Then
            Angle = 180
        End If
        Dim jiao As Double
        jiao = Math.Atan(a / 2 / b) / (2 * Math.PI) * 360
        ' The first step moves the midpoint b along the folded normal. The second moves it a/2
        ' along the normal plus 90°, which sets where the text starts.
        orginpt = GetExtendPt(orginpt, Angle, b)
        orginpt = GetExtendPt(orginpt, Angle + 90, a / 2)
        obj.X = orginpt.X
        obj.Y = orginpt.Y

    End Sub

    ''' <summary>
    ''' Places a text label beside segment pt1–pt2. The rotation comes from the segment, and the
    ''' start point is chosen so the text is centred on the segment's midpoint and lifted toward
    ''' larger Y. FontPC, AddFont, AddLineFont, EditFont and the other straight-line label helpers
    ''' all use it, each with its own Hight.
    ''' </summary>
    Public Sub CalcLabPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim txtSize As New SizeF

        Dim gr2 As System.Drawing.Drawing2D.GraphicsPath
        gr2 = New GraphicsPath

        ' Same outline measurement as CalcLabPos2: the width a centres the text along the segment,
        ' and the height sets b.
        gr2.AddString(obj.TextStr, New FontFamily("arial"), 2, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rectF As System.Drawing.RectangleF = gr2.GetBounds
        txtSize.Width = rectF.Width
        txtSize.Height = rectF.Height

        Dim a As Double = txtSize.Width
        Dim b As Double = txtSize.Height / 2 + Hight
        Dim Angle As Double = 0
        ' A result of 360 is folded to 0, so it is treated exactly like a 0° segment below.
        obj.Angle = CInt(ComponentMath.GetLineAngle(pt1, pt2))
        If obj.Angle = 360 Then
            obj.Angle = 0
        End If
        Angle = obj.Angle
        ' Text rotation folding as in CalcLabPos2: 30° → −30, 150° → 30, 210° → −30, which keeps
        ' the label upright.
        If obj.Angle >= 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        ' The normal is folded into (0, 180], so its sine is never negative and the label always
        ' lands on the larger-Y side: 0° gives 90, 100° gives 10, 270° gives 180, 300° gives 30.
        Angle = Angle + 90
        If Angle > 360 Then
            Angle = Angle - 360
        ElseIf Angle > 180 Then
            Angle = Angle - 180
        End If
        Dim orginpt As PointDouble
        Dim radian As Double = Angle * Math.PI / 180
        orginpt.X = (pt1.X + pt2.X) / 2
        orginpt.Y = (pt1.Y + pt2.Y) / 2
        ' X moves by b·cos of the normal and Y by |b·sin|. For a segment at 0° the normal is 90°,
        ' so X is unchanged and Y rises by b.
        orginpt.X += (b * Math.Cos(radian))
        orginpt.Y += Math.Abs(b * Math.Sin(radian))
        ' The start point is first put a/2 before the offset point and then turned by RotatePoint
        ' about that point by normal − 90, which centres the text along the segment. For a 0°
        ' segment from (0,0) to (1000,0), with text 600 wide and b 260, the offset point is
        ' (500,260) and the text starts at (200,260).
        obj.X = orginpt.X - a / 2
        obj.Y = orginpt.Y
        Dim pt As New PointDouble(obj.X, obj.Y)
        ComponentMath.RotatePoint(pt, Angle - 90, orginpt)
        obj.X = pt.X
        obj.Y = pt.Y

    End Sub

    ''' <summary>
    ''' Counterpart of CalcLabPos that puts the label on the smaller-Y side of the segment;
    ''' AddLineDownFont uses it.
    ''' </summary>
    Public Sub CalcLabDownPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim txtSize As New SizeF

        Dim gr2 As System.Drawing.Drawing2D.GraphicsPath
        gr2 = New GraphicsPath

        gr2.AddString(obj.TextStr, New FontFamily("arial"), 2, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rectF As System.Drawing.RectangleF = gr2.GetBounds
        txtSize.Width = rectF.Width
        txtSize.Height = rectF.Height

        Dim a As Double = txtSize.Width
        Dim b As Double = txtSize.Height / 2 + Hight
        Dim Angle As Double = 0
        obj.Angle = CInt(ComponentMath.GetLineAngle(pt1, pt2))
        If obj.Angle = 360 Then
            obj.Angle = 0
        End If
        Angle = obj.Angle
        If obj.Angle >= 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        ' The normal is turned the other way: 0° gives 270, 90° gives 360, 180° gives 270, and
        ' 270° stays at 180.
        Angle = Angle - 90
        If Angle <= 0 Then
            Angle = Angle + 360
        ElseIf Angle < 180 Then
            Angle = Angle + 180
        End If
        Dim orginpt As PointDouble
        Dim radian As Double = Angle * Math.PI / 180
        orginpt.X = (pt1.X + pt2.X) / 2
        orginpt.Y = (pt1.Y + pt2.Y) / 2
        orginpt.X += (b * Math.Cos(radian))
        ' Y always decreases by |b·sin|, whatever the sign of the sine, and this places the label
        ' below the segment.
        orginpt.Y -= Math.Abs(b * Math.Sin(radian))
        obj.X = orginpt.X - a / 2
        obj.Y = orginpt.Y
        Dim pt As New PointDouble(obj.X, obj.Y)
        ComponentMath.RotatePoint(pt, Angle - 90, orginpt)
        obj.X = pt.X
        obj.Y = pt.Y
    End Sub


    ''' <summary>
    ''' Places text near segment pt1–pt2 using a direction the caller supplies. The midpoint is
    ''' moved b along Angle and then a/2 along Angle ± 90. CalcArcLabPos passes the arc's middle
    ''' angle here, so the label moves away from the arc along that angle.
    ''' </summary>
    Public Sub CalcLabPos1(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        ' Text rotation is folded as in CalcLabPos but with strict bounds: exactly 180 becomes 0,
        ' and exactly 90 stays 90 where CalcLabPos gives −90.
        obj.Angle = CInt(ComponentMath.GetLineAngle(pt1, pt2))
        If obj.Angle > 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        ' The caption is sized with MeasureString through CadObj.g.g instead of a glyph outline,
        ' so this family can size a caption differently from CalcLabPos.
        Dim f As Font = New Font("arial", obj.TextSize)
        Dim txtSize As New SizeF
        txtSize = CadObj.g.g.MeasureString(obj.TextStr, f)
        Dim a As Double = txtSize.Width
        Dim b As Double = txtSize.Height / 2 + Hight

        Dim orginpt As PointDouble

        ' The midpoint is rounded to whole units with CInt before any offset is applied.
        orginpt.X = CInt((pt1.X + pt2.X) / 2)
        orginpt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ' The first step uses Angle before it is folded below; only the sideways step uses the
        ' folded value.
        orginpt = GetExtendPt(orginpt, Angle, b)

        If Angle > 360 Then
            Angle = Angle - 360

        End If

        ' Sideways direction: Angle 60 gives 150, 200 gives 110, and 370 is first reduced to 10
        ' and then gives 100.
        If Angle > 180 Then
            Angle = Angle - 90
        Else
            Angle = Angle + 90
        End If
        ' The sideways distance is half the measured width, rounded with CInt. CalcLabDownPos1
        ' differs from this routine only in using the negative of this distance.
        orginpt = GetExtendPt(orginpt, (Angle), CInt(a / 2))
        obj.X = orginpt.X
        obj.Y = orginpt.Y

    End Sub

    Public Sub CalcLabDownPos1(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        obj.Angle = CInt(ComponentMath.GetLineAngle(pt1, pt2))
        If obj.Angle > 180 And obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        Dim f As Font = New Font("arial", obj.TextSize)
        Dim txtSize As New SizeF
        txtSize = CadObj.g.g.MeasureString(obj.TextStr, f)
        Dim a As Double = txtSize.Width
        Dim b As Double = txtSize.Height / 2 + Hight

        Dim orginpt As PointDouble

        orginpt.X = CInt((pt1.X + pt2.X) / 2)
        orginpt.Y = CInt((pt1.Y + pt2.Y) / 2)
        orginpt = GetExtendPt(orginpt, Angle, b)

        If Angle > 360 Then
            Angle = Angle - 360

        End If

        If Angle > 180 Then
            Angle = Angle - 90
        Else
            Angle = Angle + 90
        End If
        ' The negated distance moves the text start a/2 the other way along Angle ± 90.
        orginpt = GetExtendPt(orginpt, (Angle), -CInt(a / 2))
        obj.X = orginpt.X
        obj.Y = orginpt.Y

    End Sub


    ''' <summary>
    ''' Labels an arc by reducing it to the straight case. The point on the arc at the middle angle
    ''' becomes the midpoint of a 2000-unit line along the tangent, and CalcLabPos1 then offsets the
    ''' text along the middle angle. An arc from 30 to 90 around (0,0) with radius 1000 is labelled
    ''' at the point at 60°.
    ''' </summary>
    Public Sub CalcArcLabPos(ByRef obj As TextObjectBlock, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)
        ' The middle angle is the plain average (30 and 90 give 60) and is rounded with CInt
        ' before CalcLabPos1 receives it.
        Dim GetAngle As Double = (StartAngle + EndAngle) / 2
        Dim Cenpt As PointDouble = GetExtendPt(OriginPt, GetAngle, Radius)
        Dim Lineslope As Double
        ' GetTangentSlope gives the tangent direction at Cenpt. The points 1000 units either side
        ' of Cenpt along it form a line whose midpoint is Cenpt, so CalcLabPos1 starts from the
        ' point on the arc and takes the text rotation from the tangent.
        Lineslope = ComponentMath.GetTangentSlope(Cenpt, OriginPt, Radius, StartAngle, EndAngle)
        Dim Beg As PointDouble = GetExtendPt(Cenpt, Lineslope + 180, 1000)
        Dim endpt As PointDouble = GetExtendPt(Cenpt, Lineslope, 1000)
        CalcLabPos1(obj, Beg, endpt, CInt(GetAngle), Hight)
    End Sub
    Public Sub CalcArcLabDowPos(ByRef obj As TextObjectBlock, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)
        Dim GetAngle As Double = (StartAngle + EndAngle) / 2
        Dim Cenpt As PointDouble = GetExtendPt(OriginPt, GetAngle, Radius)
        Dim Lineslope As Double
        Lineslope = ComponentMath.GetTangentSlope(Cenpt, OriginPt, Radius, StartAngle, EndAngle)
        Dim Beg As PointDouble = GetExtendPt(Cenpt, Lineslope + 180, 1000)
        Dim endpt As PointDouble = GetExtendPt(Cenpt, Lineslope, 1000)
        ' Same as CalcArcLabPos, but hands over to CalcLabDownPos1, so only the sideways shift
        ' changes direction.
        CalcLabDownPos1(obj, Beg, endpt, CInt(GetAngle), Hight)
    End Sub
    ''' <summary>
    ''' Returns in fids every object id on layer cno whose GraphyRec type equals type, in the order
    ''' GetAllObjs reports them. fids is Nothing when the layer is empty or nothing matches.
    ''' </summary>
    Public Sub GetFidsByType(ByVal cno As Integer, ByVal CadObj As CadCore, ByVal type As Integer, ByRef fids() As Integer)
        Dim i As Integer
        fids = Nothing
        Dim tfds() As Integer = Nothing
        CadObj.GetAllObjs(cno, tfds)
        If tfds Is Nothing OrElse tfds.Length < 1 Then
            Exit Sub
        End If
        Dim g As New GraphyRec
        For i = 0 To tfds.Length - 1
            CadObj.GetRecByfid(cno, tfds(i), g)
            If g.type = type Then
                ' The result starts as Nothing and grows by one per match, so callers test for
                ' Nothing rather than for a zero-length array.
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = tfds(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each number in fnos, creates a layer file under ProjectPath and loads it from fno &amp;
    ''' ".DAM". On the first failure it shows a message and stops, and layers added before it stay.
    ''' </summary>
    Public Sub CreateLayer(ByVal fnos() As Integer)
        If fnos Is Nothing Then
            Exit Sub
        End If
        Dim fno As Integer
        Dim l As New GLayer

        For Each fno In fnos
            CadObj.CreateLayerFile(ProjectPath, CStr(fno))
            If CadObj.AddLayer(ProjectPath & fno & ".DAM", CStr(fno), fno) = False Then
                MsgBox("增加图层不成功!", MsgBoxStyle.Information)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 构建2D图层
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <remarks></remarks>
    Public Sub InitLayer(ByVal LayerName As String)
        ' Builds the layers of set LayerName for the current paper, once. Each base number from
        ' prj_layer_fno becomes layer CurPaper * 100000 + fno, is loaded from its .DAM or .MAP
        ' file, and is styled from prj_layer_style, prj_layer_pen and prj_layer_brush. Marker rows
        ' are then written to prj_layer_set and prj_layer3D_set.
        Dim g_tb As DataSet = Nothing
        Dim g_tb1 As DataSet = Nothing
        Dim g_tb2 As DataSet = Nothing

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        '根据类别得到相应的图层和输入名称
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", g_tb) = False Then
            Exit Sub
        End If
        ' An existing marker row ends the method, so repeated calls do not add the same layers
        ' twice; DeleteTempDrawing removes the row when it wants the set rebuilt.
        If g_tb.Tables(0).Rows.Count > 0 Then
            Exit Sub
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        ' The query reuses g_tb; rows come in id order, so layers are added in that order.
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", g_tb) = False Then
            Exit Sub
        End If
        Dim fno As Integer
        Dim l As New GLayer
        Dim r As DataRow
        For Each r In g_tb.Tables(0).Rows
            ' Paper 3 with base number 99 gives layer 300099.
            fno = CadObj.CurPaper * 100000 + CInt(r("fno"))
            CadObj.CreateLayerFile(ProjectPath, CStr(fno))
            ' The .DAM file is used when it exists after CreateLayerFile; otherwise the layer is
            ' loaded from the .MAP file of the same number.
            If System.IO.File.Exists(ProjectPath & fno & ".DAM") Then
                If CadObj.AddLayer(ProjectPath & fno & ".DAM", CStr(fno), fno) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                If CadObj.AddLayer(ProjectPath & fno & ".MAP", CStr(fno), fno) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
            ' Each layer needs a prj_layer_style row. If one is missing or the query fails, the
            ' method leaves before SetLayerInfo and before the marker rows, so layers already
            ' added stay and the next call runs the whole setup again.
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", g_tb1) = False Then
                Exit Sub
            End If
            If g_tb1.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            ' The one GLayer l is reused for every layer. Fields set in only one branch, such as
            ' the style colours, keep the previous layer's values when a later layer takes the
            ' other branch.
            If CInt(g_tb1.Tables(0).Rows(0).Item("selected")) = 1 Then
                l.Selected = True
            Else
                l.Selected = False
            End If
            ' With usestyle = 1, the layer takes a single pen, brush, size and font colour from
            ' prj_layer_style and Captured is set. Otherwise its pens and brushes are added one by
            ' one below.
            If CInt(g_tb1.Tables(0).Rows(0).Item("usestyle")) = 1 Then
                l.UseLayerStyle = True
                l.GraphyPenWidth = CInt(g_tb1.Tables(0).Rows(0).Item("penwidth"))
                l.GraphyPenColor = CInt(g_tb1.Tables(0).Rows(0).Item("pencolor"))
                l.BrushPattern = CInt(g_tb1.Tables(0).Rows(0).Item("brushpattern"))
                l.BrushForeColor = CInt(g_tb1.Tables(0).Rows(0).Item("brushforecolor"))
                l.BrushBackColor = CInt(g_tb1.Tables(0).Rows(0).Item("brushbackcolor"))
                l.GraphySize = CInt(g_tb1.Tables(0).Rows(0).Item("GraphySize"))
                l.GraphyFontColor = CInt(g_tb1.Tables(0).Rows(0).Item("GraphyFontColor"))
                l.Captured = True
            Else
                l.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", g_tb2) = False Then
                    Exit Sub
                End If
                Dim rpen As DataRow
                For Each rpen In g_tb2.Tables(0).Rows
                    ' Colour parts go through CByte, so a stored value outside 0–255 raises an
                    ' overflow error and stops the method.
                    CadObj.AddLayerColor(fno, 0, CByte(rpen("pencolorr")), CByte(rpen("pencolorg")), CByte(rpen("pencolorb")), CInt(rpen("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", g_tb2) = False Then
                    Exit Sub
                End If
                Dim rb As DataRow
                For Each rb In g_tb2.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(rb("brushpattern")), CByte(rb("brushforecolorr")), CByte(rb("brushforecolorg")), CByte(rb("brushforecolorb")), CByte(rb("brushbackcolorr")), CByte(rb("brushbackcolorg")), CByte(rb("brushbackcolorb")))
                Next
            End If
            ' Label settings come from the same prj_layer_style row in both branches.
            If CInt(g_tb1.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                l.NeedLabel = True
                l.LabelColor = CInt(g_tb1.Tables(0).Rows(0).Item("LabelColor"))
                l.LabelFont = CStr(g_tb1.Tables(0).Rows(0).Item("LabelFont"))
                l.LabelSize = CInt(g_tb1.Tables(0).Rows(0).Item("LabelSize"))
            Else
                l.NeedLabel = False
            End If

            ' Style and label settings are applied to each layer after that layer has been added.
            CadObj.SetLayerInfo(fno, l)

        Next

        ' Marker rows are written only after every layer has been added, the 2D set first and then
        ' the 3D set; if the first insert fails, the 3D row is not written.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then
            Exit Sub
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then
            Exit Sub
        End If

    End Sub
    '拷贝工程信息到指定目录
    Private Sub CopyProjInfo(ByVal SysPath As String, ByVal ProjectPath As String)
        ' Seeds ProjectPath with the four CadEmpty files from SysPath when the directory is new,
        ' or when it exists but has no CadEmpty.DAD. The other three files are not checked on
        ' their own.
        If System.IO.Directory.Exists(ProjectPath) = False Then
            System.IO.Directory.CreateDirectory(ProjectPath)
            System.IO.File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
            System.IO.File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
            System.IO.File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
            System.IO.File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
        Else
            '存在这个目录，
            If System.IO.File.Exists(ProjectPath & "\CadEmpty.DAD") = False Then '空的cad不存在，则复制cad和属性数据
                System.IO.File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
                System.IO.File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
                System.IO.File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
                System.IO.File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
            End If

        End If
    End Sub
    '构建2D图层
    Public Sub InitLayer(ByVal LayerName As String, ByVal paperId As Integer)
        ' Unlike the one-argument InitLayer, this first seeds the project directory from sysPath's
        ' data\default\ folder, then works for paperId instead of CadObj.CurPaper; the steps after
        ' that are the same.
        CopyProjInfo(sysPath & "data\default\", ProjectPath)
        Dim g_tb As DataSet = Nothing
        Dim g_tb1 As DataSet = Nothing
        Dim g_tb2 As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        '根据类别得到相应的图层和输入名称
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", g_tb) = False Then
            Exit Sub
        End If
        If g_tb.Tables(0).Rows.Count > 0 Then
            Exit Sub
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", g_tb) = False Then
            Exit Sub
        End If
        Dim fno As Integer
        Dim l As New GLayer
        Dim r As DataRow

        For Each r In g_tb.Tables(0).Rows
            ' paperId 2 with base number 99 gives layer 200099.
            fno = paperId * 100000 + CInt(r("fno"))
            CadObj.CreateLayerFile(ProjectPath, CStr(fno))
            If System.IO.File.Exists(ProjectPath & fno & ".DAM") Then
                If CadObj.AddLayer(ProjectPath & fno & ".DAM", CStr(fno), fno) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                If CadObj.AddLayer(ProjectPath & fno & ".MAP", CStr(fno), fno) = False Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", g_tb1) = False Then
                Exit Sub
            End If
            If g_tb1.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            If CInt(g_tb1.Tables(0).Rows(0).Item("selected")) = 1 Then
                l.Selected = True
            Else
                l.Selected = False
            End If
            If CInt(g_tb1.Tables(0).Rows(0).Item("usestyle")) = 1 Then
                l.UseLayerStyle = True
                l.GraphyPenWidth = CInt(g_tb1.Tables(0).Rows(0).Item("penwidth"))
                l.GraphyPenColor = CInt(g_tb1.Tables(0).Rows(0).Item("pencolor"))
                l.BrushPattern = CInt(g_tb1.Tables(0).Rows(0).Item("brushpattern"))
                l.BrushForeColor = CInt(g_tb1.Tables(0).Rows(0).Item("brushforecolor"))
                l.BrushBackColor = CInt(g_tb1.Tables(0).Rows(0).Item("brushbackcolor"))
                l.GraphySize = CInt(g_tb1.Tables(0).Rows(0).Item("GraphySize"))
                l.GraphyFontColor = CInt(g_tb1.Tables(0).Rows(0).Item("GraphyFontColor"))
                l.Captured = True
            Else
                l.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", g_tb2) = False Then
                    Exit Sub
                End If
                Dim rpen As DataRow
                For Each rpen In g_tb2.Tables(0).Rows
                    CadObj.AddLayerColor(fno, 0, CByte(rpen("pencolorr")), CByte(rpen("pencolorg")), CByte(rpen("pencolorb")), CInt(rpen("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(r("fno"), Nothing, Nothing, Nothing)
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", g_tb2) = False Then
                    Exit Sub
                End If
                Dim rb As DataRow
                For Each rb In g_tb2.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(rb("brushpattern")), CByte(rb("brushforecolorr")), CByte(rb("brushforecolorg")), CByte(rb("brushforecolorb")), CByte(rb("brushbackcolorr")), CByte(rb("brushbackcolorg")), CByte(rb("brushbackcolorb")))
                Next
            End If
            If CInt(g_tb1.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                l.NeedLabel = True
                l.LabelColor = CInt(g_tb1.Tables(0).Rows(0).Item("LabelColor"))
                l.LabelFont = CStr(g_tb1.Tables(0).Rows(0).Item("LabelFont"))
                l.LabelSize = CInt(g_tb1.Tables(0).Rows(0).Item("LabelSize"))
            Else
                l.NeedLabel = False
            End If

            CadObj.SetLayerInfo(fno, l)
        Next

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then
            Exit Sub
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(LayerName, Nothing, Nothing, Nothing)
        If g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层") = False Then
            Exit Sub
        End If

    End Sub

    Public Shared Sub GetPaperId(ByRef paperid As Integer)

    End Sub

    Public Shared Sub SetPaperId(ByVal paperid As Integer)

    End Sub
    ''' <summary>
    ''' 真实的图元编号：用于保存到数据库
    ''' </summary>
    ''' <param name="Fno">图元编号</param>
    ''' <returns>真实的图元编号</returns>
    ''' <remarks>例如：100000+1020=101020</remarks>
    Public Function GetRealCNO(ByVal Fno As Integer) As Integer
        ' Same as GetRealCNO(1, Fno).
        Return 100000 + Fno

    End Function

    Public Function GetRealCNO(ByRef paperid As Integer, ByVal fno As Integer) As Integer

        ' Paper 3 with base number 1020 gives 301020. paperid is ByRef but only read, and paper
        ' ids above 21474 overflow the Integer product.
        Return paperid * 100000 + fno

    End Function

    Public Sub GetAxesFFNO(ByVal paperid As Integer, ByRef Axesffno() As Integer)
    End Sub

    ''' <summary>
    ''' Reads object fid on layer fno into the caller's variable through GetObjValue; GetArcObj
    ''' below does the same for arcs.
    ''' </summary>
    Public Sub GetLineObj(ByRef LineObj As CadLib.PolyLineBlock, ByVal fno As Integer, ByVal fid As Integer)
        CadObj.GetObjValue(LineObj, fno, fid)
    End Sub
    Public Sub GetArcObj(ByRef Arcobj As CadLib.ArcBlock, ByVal fno As Integer, ByVal fid As Integer)
        CadObj.GetObjValue(Arcobj, fno, fid)
    End Sub

    Public Function IsCurRow() As Boolean

    End Function

    Public Function GetCurType() As Integer
        If IsCurRow() = False Then
            Return -1
        End If
    End Function


    Public Function GetTypeBypubid(ByVal pubid As Integer) As Integer


    End Function
    Public Function GetInsIdBypubidPaperid(ByVal pubid As Integer, ByVal paperid As Integer) As Integer

    End Function

    Public Sub DWg_ProperParam(ByVal type As Integer)
        Dim TypeName As String
        Dim pubid As Integer

        TypeName = GetClassTypeName(type)
        pubid = GetPubId(type)
        Dim GraphyNameStr As String
        GraphyNameStr = GetClassNameByPubid(pubid)
    End Sub

    Public Sub ShowCurObjInfo(ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New GraphyRec

        CadObj.GetRecByfid(fno, fid, rec)
        If rec Is Nothing Then
            Exit Sub
        End If
        Dim type As Integer
        type = rec.type
    End Sub

    ''' <summary>
    ''' Returns the centre of the points' bounding box: (0,0), (100,40) and (20,80) give (50,40).
    ''' The extremes start at ±2^31, so any ordinary coordinate replaces them at once; the array
    ''' must not be Nothing.
    ''' </summary>
    Public Function GetLabLoction(ByVal Ps() As PointDouble) As PointDouble
        Dim xmin As Double = CLng(2 ^ 31 - 1)
        Dim xmax As Double = CLng(-2 ^ 31)
        Dim ymin As Double = CLng(2 ^ 31 - 1)
        Dim ymax As Double = CLng(-2 ^ 31)
        Dim i As Integer
        For i = 0 To Ps.Length - 1
            If Ps(i).X < xmin Then
                xmin = Ps(i).X
            End If
            If Ps(i).X > xmax Then
                xmax = Ps(i).X
            End If

            If Ps(i).Y < ymin Then
                ymin = Ps(i).Y
            End If
            If Ps(i).Y > ymax Then
                ymax = Ps(i).Y
            End If

        Next
        GetLabLoction.X = (xmin + xmax) / 2
        GetLabLoction.Y = (ymin + ymax) / 2
    End Function


    ''' <summary>
    ''' Same bounding-box centre for the union's points from UnionTransPs, with a default point when
    ''' there are none. The result is rounded with CInt, which rounds halves to even: 50.5 becomes
    ''' 50 and 51.5 becomes 52.
    ''' </summary>
    Public Function GetLabLoction(ByVal Union As UnionBlock) As PointDouble
        Dim ps As PointDouble() = Nothing
        UnionTransPs(Union, ps)
        If ps Is Nothing Then
            Return New PointDouble
        End If
        Dim xmin As Double = CLng(2 ^ 31 - 1)
        Dim xmax As Double = CLng(-2 ^ 31)
        Dim ymin As Double = CLng(2 ^ 31 - 1)
        Dim ymax As Double = CLng(-2 ^ 31)
        Dim i As Integer
        For i = 0 To ps.Length - 1
            If ps(i).X < xmin Then
                xmin = ps(i).X
            End If
            If ps(i).X > xmax Then
                xmax = ps(i).X
            End If

            If ps(i).Y < ymin Then
                ymin = ps(i).Y
            End If
            If ps(i).Y > ymax Then
                ymax = ps(i).Y
            End If

        Next
        GetLabLoction.X = CInt((xmin + xmax) / 2)
        GetLabLoction.Y = CInt((ymin + ymax) / 2)
    End Function

    ''' <summary>
    ''' Centre of the box around end points only. Each line adds its first two points and each arc
    ''' its begin and end points from GetBegEndPt, so an arc's bulge and any further polyline
    ''' vertices do not widen the box.
    ''' </summary>
    Public Function GetLabLoction(ByVal LineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock) As PointDouble
        Dim ps As PointDouble() = Nothing
        If LineObjs IsNot Nothing Then

            Dim i As Integer
            For i = 0 To LineObjs.Length - 1
                If ps Is Nothing Then
                    ReDim ps(1)
                Else
                    ' Two slots are added per piece and then filled, so one line and one arc give
                    ' a four-point array.
                    ReDim Preserve ps(ps.Length + 1)
                End If
                ps(ps.Length - 2) = LineObjs(i).ps(0)
                ps(ps.Length - 1) = LineObjs(i).ps(1)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To ArcObjs.Length - 1
                If ps Is Nothing Then
                    ReDim ps(1)
                Else
                    ReDim Preserve ps(ps.Length + 1)
                End If
                GetBegEndPt(ArcObjs(i), ps(ps.Length - 2), ps(ps.Length - 1))
            Next
        End If

        If ps Is Nothing Then
            Return New PointDouble
        End If
        Dim xmin As Double = CLng(2 ^ 31 - 1)
        Dim xmax As Double = CLng(-2 ^ 31)
        Dim ymin As Double = CLng(2 ^ 31 - 1)
        Dim ymax As Double = CLng(-2 ^ 31)
        Dim i1 As Integer
        For i1 = 0 To ps.Length - 1
            If ps(i1).X < xmin Then
                xmin = ps(i1).X
            End If
            If ps(i1).X > xmax Then
                xmax = ps(i1).X
            End If

            If ps(i1).Y < ymin Then
                ymin = ps(i1).Y
            End If
            If ps(i1).Y > ymax Then
                ymax = ps(i1).Y
            End If

        Next i1
        ' Rounded with CInt, as in the union overload.
        GetLabLoction.X = CInt((xmin + xmax) / 2)
        GetLabLoction.Y = CInt((ymin + ymax) / 2)

    End Function
    ''' <summary>
    ''' Returns the ids of every paper whose layerfrom equals that of CurPaperid, as read through
    ''' PaperClass.Getlayerfrom; returns Nothing on a failed query or no match.
    ''' </summary>
    Private Function GetPaperIdByFloorID(ByVal CurPaperid As Integer) As Integer()
        Dim layerfrom As Integer = SqlDbOperating.PaperClass.Getlayerfrom(CurPaperid)
        Dim tb As DataSet = Nothing
        Dim SqlStr As String
        SqlStr = "select id from prj_paper where layerfrom=?"
        Dim paperid() As Integer = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layerfrom, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(SqlStr, tb, "得柱图纸id出错！") = False Then
            Return Nothing
        End If
        If tb.Tables(0).Rows.Count = 0 Then

            Return Nothing

        End If
        Dim i As Integer
        For i = 0 To tb.Tables(0).Rows.Count - 1
            If paperid Is Nothing Then
                ReDim paperid(0)
            Else
                ReDim Preserve paperid(paperid.Length)
            End If
            paperid(paperid.Length - 1) = CInt(tb.Tables(0).Rows(i).Item("id"))

        Next

        Return paperid

    End Function
    ''' <summary>
    ''' Returns 3000 for any paper id.
    ''' </summary>
    Public Function GetFloorHeightByPaperId(ByVal Paperid As Integer) As Integer

        Return 3000

    End Function
    ''' <summary>
    ''' Copies fids into Outfids without duplicates, keeping first-seen order: {5,3,5,7,3} gives
    ''' {5,3,7}. When fids is Nothing, Outfids is left as it came.
    ''' </summary>
    Public Sub FilterFid(ByVal fids() As Integer, ByRef Outfids() As Integer)
        If fids Is Nothing Then
            Exit Sub
        End If
        ReDim Outfids(0)
        Outfids(0) = fids(0)
        Dim i As Integer
        Dim j As Integer
        i = 0
        For j = 1 To fids.Length - 1
            For i = 0 To Outfids.Length - 1
                If fids(j) = Outfids(i) Then
                    Exit For
                End If
            Next
            ' The inner loop ends with i = Outfids.Length only when no Exit For happened, meaning
            ' fids(j) was not found, and only then is it appended.
            If i >= Outfids.Length Then
                ReDim Preserve Outfids(Outfids.Length)
                Outfids(Outfids.Length - 1) = fids(j)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds, within object fid on layer fno, the single segment or arc closest to pt and returns
    ''' it in reObj as a new graphic from ConstructGraphy. Polylines and unions are handled; any
    ''' other type, or a missing object, returns False.
    ''' </summary>
    Public Function GetPartObj(ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByRef reObj As GraphicsBlock) As Boolean
        reObj = Nothing
        Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim MinLong As Double = Double.MaxValue
        If Obj Is Nothing Then
            Return False
        End If
        If TypeOf Obj Is PolyLineBlock Then
            Dim LineObj As PolyLineBlock = Obj
            Dim i As Integer

            ' Every segment of a polyline counts. The distance comes from GetPtToLine, and the
            ' strict < keeps the earlier segment on a tie.
            For i = 0 To LineObj.ps.Length - 2
                Dim templong As Double
                templong = GetPtToLine(LineObj.ps(i), LineObj.ps(i + 1), pt)
                If templong < MinLong Then
                    reObj = ConstructGraphy(LineObj.ps(i), LineObj.ps(i + 1))
                    MinLong = templong
                End If
            Next
            If reObj Is Nothing = True Then


                Return False
            Else
                Return True
            End If


        ElseIf TypeOf Obj Is UnionBlock Then
            Dim unionObj As UnionBlock = Obj


            Dim i As Integer
            ' Collection items are 1-based, hence 1 to Count. Every piece that is not a polyline
            ' is treated as an arc.
            For i = 1 To unionObj.data.Count
                If TypeOf unionObj.data.Item(i) Is PolyLineBlock Then

                    Dim Lineobj As PolyLineBlock = CType(unionObj.data.Item(i), PolyLineBlock)
                    Dim j As Integer
                    For j = 0 To Lineobj.ps.Length - 2
                        Dim peakpt As PointDouble
                        ' A union segment is a candidate only if IsBreakLine accepts the foot of
                        ' the perpendicular from pt, as found by NormalLineInterSect, for that
                        ' segment.
                        peakpt = ComponentMath.NormalLineInterSect(pt, Lineobj.ps(j), Lineobj.ps(j + 1))
                        If IsBreakLine(Lineobj.ps(j), Lineobj.ps(j + 1), peakpt) = True Then
                            Dim templong As Double
                            templong = GetPtToLine(Lineobj.ps(j), Lineobj.ps(j + 1), pt)
                            If templong < MinLong Then
                                reObj = ConstructGraphy(Lineobj.ps(j), Lineobj.ps(j + 1))
                                MinLong = templong
                            End If
                        End If

                    Next

                Else
                    Dim ArcObj As ArcBlock = CType(unionObj.data.Item(i), ArcBlock)
                    Dim cenpt As PointDouble
                    Dim radius As Double
                    Dim EndAgl As Double
                    Dim startangle As Double
                    cenpt = GetOriginPtByMbr(ArcObj.DblMbr)
                    radius = GetRadiusByMbr(ArcObj.DblMbr)
                    ' Stored angles are reflected back with 360 − x: a stored 270..330 gives
                    ' EndAgl 30 and startangle 90, the caller's original start and end, which are
                    ' then handed to ConstructGraphy in that order.
                    EndAgl = 360 - ArcObj.EndAng
                    startangle = 360 - ArcObj.StartAng
                    Dim L As Double
                    ' The point on the circle in pt's direction, as GetLineAngle reports it, is
                    ' tested against the arc's span with IsBreakArc; if it falls outside, the arc
                    ' is skipped.
                    L = ComponentMath.GetLineAngle(pt, cenpt)
                    Dim ExtendPt As PointDouble
                    ExtendPt = GetExtendPt(cenpt, L, radius)
                    If IsBreakArc(cenpt, radius, EndAgl, startangle, ExtendPt) = True Then
                        Dim lArclen As Double

                        lArclen = ComponentMath.CalcDistance(cenpt, pt)
                        Dim templong As Double
                        ' For an arc, the distance is how far pt lies off the circle, |distance to
                        ' centre − radius|: a radius of 500 and a pt 520 from the centre give 20.
                        templong = Math.Abs(lArclen - radius)
                        If templong < MinLong Then
                            reObj = ConstructGraphy(cenpt, radius, EndAgl, startangle)
                            MinLong = templong
                        End If
                    Else
                        Continue For
                    End If

                End If


            Next
            If reObj Is Nothing = True Then
                Return False
            Else
                Return True
            End If

        Else
            ' Other graphic types are not searched.
            Return False
        End If

    End Function

    ''' <summary>
    ''' Selects every fid on all layers that share a name with the first layer in Selectfnos. Only
    ''' Selectfnos(0) decides the paper and the layer group, and each fid is selected once per
    ''' sibling layer.
    ''' </summary>
    Public Sub AddSelectObj(ByVal Selectfnos() As Integer, ByVal fids() As Integer, Optional ByVal IsRePaint As Boolean = False)
        If Selectfnos Is Nothing Then
            Exit Sub
        End If
        If fids Is Nothing Then
            Exit Sub
        End If
        ' The paper id comes from dividing by 100000 and rounding with CInt, which gives the paper
        ' only while the layer part is below 50000: 301020 gives 3.
        Dim papperid As Integer = CInt(Selectfnos(0) / 100000)
        Dim fno As Integer = LayerObjectClass.GetFNO(Selectfnos(0))
        Dim fnos() As Integer = Nothing
        ' Getfnos turns one base number into all base numbers registered under the same name; a
        ' number with no name row comes back alone.
        Getfnos(fno, fnos)
        If fnos Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim j As Integer
        For i = 0 To fids.Length - 1
            Dim fid As Integer
            fid = fids(i)
            For j = 0 To fnos.Length - 1
                CadObj.AppendSelected(GetRealCNO(papperid, fnos(j)), fid, IsRePaint)
            Next
        Next


    End Sub

    ''' <summary>
    ''' Single-fid version. It returns the real number of the first sibling layer, or 0 when Getfnos
    ''' finds no group.
    ''' </summary>
    Public Function AddSelectObj(ByVal Selectfno As Integer, ByVal fid As Integer, Optional ByVal IsRePaint As Boolean = False) As Integer
        Dim papperid As Integer = CInt(Selectfno / 100000)
        Dim fno As Integer = LayerObjectClass.GetFNO(Selectfno)
        Dim fnos() As Integer = Nothing
        Getfnos(fno, fnos)
        If fnos Is Nothing Then
            Return 0
        End If
        Dim j As Integer

        For j = 0 To fnos.Length - 1
            CadObj.AppendSelected(GetRealCNO(papperid, fnos(j)), fid, IsRePaint)
        Next
        Return GetRealCNO(papperid, fnos(0))

    End Function

    '清空状态 
    Public Sub ResetState()

    End Sub

    '清空状态
    Public Sub ClearState()

    End Sub

    Private Sub ReSetpub_cpt_class(ByVal classstr As String)

    End Sub

    '过滤fno,fid对
    Public Sub Filterfnofids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef refnos() As Integer, ByRef refids() As Integer)
        ' Keeps, for each distinct fid, the first fno it was paired with: fnos {10,11,12} and fids
        ' {7,8,7} give refnos {10,11} and refids {7,8}. fnos must be at least as long as fids, and
        ' output arrays passed in already filled are appended to.
        If fids Is Nothing Then
            Exit Sub
        End If
        Dim cfids As Collection
        cfids = New Collection
        Dim i As Integer
        For i = 0 To fids.Length - 1
            If cfids.Contains(CStr(fids(i))) = False Then
                cfids.Add(fids(i), CStr(fids(i)))
                ' Both outputs grow together, so refnos.Length also indexes the matching slot of
                ' refids.
                If refnos Is Nothing Then
                    ReDim refnos(0)
                    ReDim refids(0)
                Else
                    ReDim Preserve refnos(refnos.Length)
                    ReDim Preserve refids(refids.Length)
                End If
                refnos(refnos.Length - 1) = fnos(i)
                refids(refnos.Length - 1) = fids(i)
            End If
        Next
    End Sub

    '过滤fno,fids得一组fid各fno
    Public Sub Filterfnofids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef fnofids As Collection, ByRef refids() As Integer)
        ' Groups fnos by fid: fnofids maps each fid's text to an array of every fno paired with
        ' it, and refids lists the fids in first-seen order. fnos {10,11,12} and fids {7,8,7} give
        ' "7" → {10,12}, "8" → {11} and refids {7,8}.
        If fids Is Nothing Then
            Exit Sub
        End If
        ' A new collection replaces whatever the caller passed, while refids is appended to.
        fnofids = New Collection

        Dim i As Integer
        For i = 0 To fids.Length - 1
            If fnofids.Contains(CStr(fids(i))) = False Then
                Dim fnos1(0) As Integer
                fnos1(0) = fnos(i)
                fnofids.Add(fnos1, CStr(fids(i)))
                If refids Is Nothing Then
                    ReDim refids(0)
                Else
                    ReDim Preserve refids(refids.Length)

                End If
                refids(refids.Length - 1) = fids(i)
            Else
                ' Visual Basic Collection items cannot be replaced, and ReDim Preserve creates a
                ' new array, so the old entry is removed and the enlarged array is added again
                ' under the same key.
                Dim fnos1() As Integer
                fnos1 = fnofids.Item(CStr(fids(i)))
                ReDim Preserve fnos1(fnos1.Length)
                fnos1(fnos1.Length - 1) = fnos(i)

                fnofids.Remove(CStr(fids(i)))
                fnofids.Add(fnos1, CStr(fids(i)))

            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns in fnos every base layer number that shares a prj_layer_fno name with fno. If fno
    ''' has no name row, it returns just {fno}; on a failed query, or a name with no fno rows, fnos
    ''' is Nothing.
    ''' </summary>
    Private Sub Getfnos(ByVal fno As Integer, ByRef fnos() As Integer)
        fnos = Nothing
        Dim g_tb As DataSet = Nothing
        Dim sqlstr As String
        '得名称
        sqlstr = "select name from prj_layer_fno where fno=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sqlstr, g_tb) = False Then
            Exit Sub
        End If
        ' fnos was set to Nothing above, so this branch yields the one-element array {fno}.
        If g_tb.Tables(0).Rows.Count = 0 Then
            If fnos Is Nothing Then
                ReDim fnos(0)
                fnos(0) = fno
            Else
                ReDim Preserve fnos(fnos.Length)
                fnos(fnos.Length - 1) = fno
            End If

            Exit Sub
        End If
        Dim name As String
        name = CStr(g_tb.Tables(0).Rows(0).Item("name"))
        ' The group includes fno itself, because fno was found under this same name.
        sqlstr = "select fno from prj_layer_fno where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sqlstr, g_tb) = False Then
            Exit Sub
        End If
        If g_tb.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        ' The array is sized to the row count and filled in the order the query returns the rows.
        ReDim fnos(g_tb.Tables(0).Rows.Count - 1)
        Dim i As Integer
        For i = 0 To g_tb.Tables(0).Rows.Count - 1
            fnos(i) = CInt(g_tb.Tables(0).Rows(i).Item("fno"))
        Next
    End Sub

    ''' <summary>
    ''' Appends one real layer number per prj_layer_cad row to fnos, each offset by
    ''' PubModule.CADpaperid * 100000; an empty table leaves fnos as passed.
    ''' </summary>
    Public Sub GetCADFno(ByRef fnos() As Integer)

        Dim sqlstr As String
        Dim g_tb As DataSet = Nothing
        sqlstr = "select fno from prj_layer_cad"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, g_tb, "查询CAD图层表出错") = False Then
            Exit Sub
        End If
        If g_tb.Tables(0).Rows.Count = 0 Then


        Else
            Dim i As Integer
            For i = 0 To g_tb.Tables(0).Rows.Count - 1
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = CInt(g_tb.Tables(0).Rows(i).Item(0)) + PubModule.CADpaperid * 100000
            Next
        End If
        g_tb.Dispose()
        g_tb = Nothing
    End Sub


    Public Sub GetAssistanCPTClassFno(ByVal curPaper As Integer, ByRef fnos() As Integer)

        Dim paperid() As Integer = GetPaperIdByFloorID(curPaper)
        If paperid Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To paperid.Length - 1
            If fnos Is Nothing Then
                ReDim fnos(2)

            Else
                ReDim Preserve fnos(fnos.Length + 2)
            End If

        Next
    End Sub

    ''' <summary>
    ''' For each distinct fid, selects it on every layer sharing a name with the first layer it was
    ''' paired with, on that layer's paper. refnofids receives those real layer numbers keyed by fid
    ''' text, and keys receives the fids in first-seen order.
    ''' </summary>
    Public Sub AddSelectfnofids(ByVal Selectfnos() As Integer, ByVal fids() As Integer, ByRef refnofids As Collection, ByRef keys() As Integer, Optional ByVal IsRePaint As Boolean = False)
        If Selectfnos Is Nothing Then
            Exit Sub
        End If
        If fids Is Nothing Then
            Exit Sub
        End If

        Dim fnofids As Collection = Nothing
        ' keys is reset here, while refnofids is replaced only after grouping succeeds, so on an
        ' early exit refnofids keeps the caller's value.
        keys = Nothing
        Filterfnofids(Selectfnos, fids, fnofids, keys)
        If fnofids Is Nothing Then
            Exit Sub
        End If
        refnofids = New Collection
        Dim i As Integer
        For i = 0 To keys.Length - 1
            Dim fnos1() As Integer
            fnos1 = fnofids.Item(CStr(keys(i)))
            Dim fno As Integer
            ' Only the first fno recorded for this fid picks the layer group and the paper; other
            ' layers paired with it are not used.
            fno = LayerObjectClass.GetFNO(fnos1(0))
            Dim fid As Integer
            fid = keys(i)
            Dim papperid As Integer
            papperid = LayerObjectClass.GetPaperIdByFno(fnos1(0))
            Dim fnos2() As Integer = Nothing
            Getfnos(fno, fnos2)
            If fnos2 Is Nothing = False Then
                Dim tfnos(fnos2.Length - 1) As Integer
                Dim jj As Integer
                For jj = 0 To tfnos.Length - 1
                    tfnos(jj) = GetRealCNO(papperid, fnos2(jj))

                    CadObj.AppendSelected(tfnos(jj), fid, IsRePaint)
                Next
                ' A fid whose group lookup fails is selected nowhere and gets no entry, so
                ' refnofids can hold fewer keys than keys has elements.
                refnofids.Add(tfnos, CStr(keys(i)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports whether two vertical ranges, each given as top and bottom, overlap and by how much.
    ''' Ranges that only touch do not count: tops 3000 and 2000 with bottoms 2000 and 0 give False.
    ''' </summary>
    Public Function IsCross(ByVal upheight1 As Integer, ByVal downHeight1 As Integer, ByVal upheight2 As Integer, ByVal downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean
        CrossHeight = 0
        ' Range 1 reaches higher, so the overlap runs from range 2's top down to the higher
        ' bottom. Tops 3000 and 2000 with bottoms 0 and 1000 give 2000 − 1000 = 1000.
        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False

            End If
        ElseIf upheight1 < upheight2 Then
            ' Range 2 reaches higher, so the overlap runs from range 1's top down to the higher
            ' bottom. Range 1 from 500 to 2500 and range 2 from 1000 to 3000 give 2500 − 1000 =
            ' 1500.
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False

            End If
        Else
            ' Equal tops always count as overlapping; the height is that of the range with the
            ' higher bottom.
            If downHeight1 < downHeight2 Then
                CrossHeight = upheight2 - downHeight2
            Else
                CrossHeight = upheight1 - downHeight1
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Expands the base number of fnos(0) to its whole name group and turns each into a real number
    ''' on the paper of CadObj.SelectFno(0), not on the paper of fnos(0). SelectFnos is Nothing when
    ''' fnos is Nothing or the group lookup fails.
    ''' </summary>
    Public Sub SetFirstFno(ByVal fnos() As Integer, ByRef SelectFnos() As Integer)
        SelectFnos = Nothing
        If fnos Is Nothing Then
            Exit Sub
        End If
        Dim CurFno As Integer
        Dim curpaperid As Integer
        Dim fno As Integer

        CurFno = LayerObjectClass.GetFNO(fnos(0))
        curpaperid = LayerObjectClass.GetPaperIdByFno(CadObj.SelectFno(0))

        fno = LayerObjectClass.GetFNO(fnos(0))
        Dim fnos1() As Integer = Nothing
        Getfnos(fno, fnos1)
        If fnos1 IsNot Nothing Then
            ReDim SelectFnos(fnos1.Length - 1)
            Dim i As Integer
            For i = 0 To fnos1.Length - 1
                SelectFnos(i) = GetRealCNO(curpaperid, fnos1(i))
            Next

        End If
    End Sub

    Public Sub GetSameCPT(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal SelectFnos() As Integer, ByRef Refnos As Integer(), ByRef Refids As Integer())
        Dim temfnos() As Integer = Nothing
        Dim temfids() As Integer = Nothing
        GetStartCptFno(fnos(0), SelectFnos, fnos, fids, temfnos, temfids)

        If temfids Is Nothing Then
            Exit Sub
        End If
        Dim Startfno As Integer
        Startfno = fnos(0)
        Dim ObjRec As New GraphyRec
        Dim Selobjtype As Integer = 0
        CadObj.GetRecByfid(Startfno, temfids(0), ObjRec)

        ' The first entry is always kept; each later one is kept only if its record read from
        ' layer fnos(0) has the same type.
        Selobjtype = ObjRec.type
        ReDim Refnos(0)
        Refnos(0) = temfnos(0)
        ReDim Refids(0)
        Refids(0) = temfids(0)
        Dim i As Integer
        For i = 1 To temfids.Length - 1
            ObjRec = New GraphyRec
            CadObj.GetRecByfid(Startfno, temfids(i), ObjRec)
            If Selobjtype = ObjRec.type Then
                ReDim Preserve Refnos(Refnos.Length)

                ReDim Preserve Refids(Refids.Length)
                Refnos(Refnos.Length - 1) = temfnos(i)
                Refids(Refids.Length - 1) = temfids(i)
            End If
        Next

    End Sub
    Public Sub SetStartSelectCpt(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal SelectFnos() As Integer)
    End Sub

    Public Sub GetStartCptFno(ByVal startFno As Integer, ByVal SelectFnos() As Integer, ByVal fnos() As Integer, ByVal fids() As Integer, ByRef temfnos() As Integer, ByRef temfids() As Integer)


    End Sub

    '得墙区域对象
    Public Function GetWallAreaObj(ByVal wfno As Integer, ByVal fid As Integer) As GraphicsBlock
        ' Builds the outline of a wall whose three graphics share fid on layers wfno, wfno + 1 and
        ' wfno + 2; any missing object or end point returns Nothing.
        Dim FObj As GraphicsBlock = CadObj.GetObjValue(wfno, fid)
        If FObj Is Nothing Then
            Return Nothing
        End If
        Dim LeftBeg As New PointDouble
        Dim LeftEnd As New PointDouble
        FObj.GetBegEndPoint(LeftBeg, LeftEnd)
        ' IsPtDblNothing rejects an end point that was not filled in, so a graphic without usable
        ' ends gives no outline.
        If IsPtDblNothing(LeftBeg) = True Or IsPtDblNothing(LeftEnd) = True Then
            Return Nothing
        End If

        Dim CurObj As GraphicsBlock = CadObj.GetObjValue(wfno + 1, fid)
        If CurObj Is Nothing Then
            Return Nothing
        End If
        Dim CurBeg As New PointDouble
        Dim CurEnd As New PointDouble
        CurObj.GetBegEndPoint(CurBeg, CurEnd)
        If IsPtDblNothing(CurBeg) = True Or IsPtDblNothing(CurEnd) = True Then
            Return Nothing
        End If


        Dim RightObj As GraphicsBlock = CadObj.GetObjValue(wfno + 2, fid)
        If RightObj Is Nothing Then
            Return Nothing
        End If
        Dim RightBeg As New PointDouble
        Dim RightEnd As New PointDouble
        RightObj.GetBegEndPoint(RightBeg, RightEnd)
        If IsPtDblNothing(RightBeg) = True Or IsPtDblNothing(RightEnd) = True Then
            Return Nothing
        End If
        If TypeOf CurObj Is CadLib.PolyLineBlock Then

            ' Straight case, a closed seven-point ring: wfno + 1's begin and end, then wfno's end,
            ' wfno + 2's end, wfno + 2's begin, wfno's begin, and wfno + 1's begin again.
            Dim GraphyPs(6) As PointDouble
            GraphyPs(0) = CurBeg
            GraphyPs(1) = CurEnd
            GraphyPs(2) = LeftEnd
            GraphyPs(3) = RightEnd
            GraphyPs(4) = RightBeg
            GraphyPs(5) = LeftBeg
            GraphyPs(6) = GraphyPs(0)
            Dim tobj As GraphicsBlock
            tobj = ConstructGraphy(GraphyPs)
            Return tobj
        ElseIf TypeOf CurObj Is ArcBlock Then
            ' Curved case: four straight joins between end points, plus the arcs from layers wfno
            ' + 1 and wfno + 2, form one union. The object on wfno + 2 must then be an ArcBlock,
            ' or the cast fails.
            Dim LineObj(3) As PolyLineBlock
            Dim ArcObj(1) As ArcBlock
            LineObj(0) = ConstructGraphy(CurBeg, LeftBeg)
            LineObj(1) = ConstructGraphy(LeftBeg, RightBeg)

            LineObj(2) = ConstructGraphy(CurEnd, RightEnd)

            LineObj(3) = ConstructGraphy(RightEnd, LeftEnd)

            ArcObj(0) = CType(CurObj, ArcBlock)
            ArcObj(1) = CType(RightObj, ArcBlock)
            Dim retobj As GraphicsBlock
            retobj = ConstructGraphy(LineObj, ArcObj)
            Return retobj
        Else
            Return Nothing
        End If


    End Function


    '取同构件default颜色
    Public Function GetSrcPenColor(ByVal className As String) As System.Drawing.Pen
        ' Looks up the default pen colour for className through prj_layer_sub (its layer name and
        ' pencode) and prj_layer_fno to the matching prj_layer_pen row, and returns a new Pen in
        ' that colour, or Pens.White when nothing matches.
        Dim g_tb As DataSet = Nothing
        Dim sqlstr As String

        sqlstr = "select c.pencolorr, c.pencolorg, c.pencolorb from prj_layer_sub a ,prj_layer_fno b ,prj_layer_pen c where a.name=? and a.layername=b.name and b.fno=c.fno and a.pencode=c.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, g_tb)
        ' Pens.White is a shared system pen that must not be disposed, while the other path
        ' returns a new Pen that the caller owns.
        If g_tb.Tables(0).Rows.Count = 0 Then
            Return System.Drawing.Pens.White
        End If

        Dim r, g, b As Integer
        r = CInt(g_tb.Tables(0).Rows(0).Item("pencolorr"))
        g = CInt(g_tb.Tables(0).Rows(0).Item("pencolorg"))
        b = CInt(g_tb.Tables(0).Rows(0).Item("pencolorb"))
        Dim color As System.Drawing.Color
        color = System.Drawing.Color.FromArgb(r, g, b)
        Dim pen As New System.Drawing.Pen(color)
        Return pen
    End Function
    ''' <summary>
    ''' 判断图元是否重合
    ''' </summary>
    ''' <param name="Graphy">图元对象</param>
    ''' <param name="fno">判断图元所在图层</param>
    ''' <param name="penCode">判断图元类型编号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCoincide(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal penCode As Integer) As Boolean
        Dim MBR As New MBRVar
        Dim tobjs() As GraphicsBlock = Nothing
        If Graphy Is Nothing Then
            Return False
        End If

        ' For a polyline, only its first two points are compared, against polylines with the same
        ' pen code that GetGraphyByMBR finds in its bounding box on layer fno. Every other graphic
        ' goes down the arc path through CType to ArcBlock.
        If TypeOf Graphy Is PolyLineBlock Then
            Dim GraphyPs(1) As PointDouble
            GraphyPs = CType(Graphy, PolyLineBlock).Ps
            GetMbrValue(Graphy, MBR)
            GetGraphyByMBR(CadObj, MBR, fno, tobjs)
            If tobjs IsNot Nothing Then
                For Each obj As GraphicsBlock In tobjs
                    If TypeOf obj Is PolyLineBlock And obj.PenCode = penCode Then
                        Dim GraphyPs1(1) As PointDouble
                        GraphyPs1 = CType(obj, PolyLineBlock).Ps
                        If IsLineAtLine(GraphyPs1(0), GraphyPs1(1), GraphyPs(0), GraphyPs(1)) = True Then
                            Return True
                        End If
                    End If

                Next
            End If
        Else
            Dim Arcobj1 As ArcBlock = CType(Graphy, ArcBlock)

            GetMbrValue(Arcobj1, MBR)
            GetGraphyByMBR(CadObj, MBR, fno, tobjs)
            If tobjs IsNot Nothing Then
                For Each obj As GraphicsBlock In tobjs
                    If TypeOf obj Is ArcBlock And obj.PenCode = penCode Then
                        Dim arco As New ArcBlock()
                        arco = obj
                        ' Both arcs are compared in the caller's angle convention, recovered with
                        ' 360 − x from the stored angles, with centre and radius taken from each
                        ' bounding square.
                        If IsArcAtArc(GetOriginPtByMbr(Arcobj1.DblMbr), GetRadiusByMbr(Arcobj1.DblMbr), 360 - Arcobj1.EndAng, 360 - Arcobj1.StartAng, GetOriginPtByMbr(arco.DblMbr), GetRadiusByMbr(arco.DblMbr), 360 - arco.EndAng, 360 - arco.StartAng) = True Then
                            Return True
                        End If


                    End If
                Next
            End If
        End If


        Return False
    End Function

    ''' <summary>
    ''' Returns True when some object on layer fno inside Graphy's bounding box has the same pen
    ''' code and LayerObjectClass.IsSameGraphy reports it as the same shape.
    ''' </summary>
    Public Function IsSameArea(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal pencode As Integer) As Boolean
        Dim MBR As New MBRVar
        If Graphy Is Nothing Then
            Return False
        End If
        GetMbrValue(Graphy, MBR)

        Dim tobjs() As GraphicsBlock = Nothing
        GetGraphyByMBR(CadObj, MBR, fno, tobjs)

        If tobjs IsNot Nothing Then
            For Each obj As GraphicsBlock In tobjs
                If obj.PenCode = pencode Then
                    If LayerObjectClass.IsSameGraphy(Graphy, obj) = True Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Type 0 is never a wall; any other type is matched by its class name against three fixed
    ''' names.
    ''' </summary>
    Public Function IsTWall(ByVal type As Integer) As Boolean

        If type = 0 Then
            Return False
        End If
        Dim Cname As String
        Cname = GetClassNameByPubid(GetPubId(type))
        If Cname = "砼外墙" Or Cname = "砼内墙" Or Cname = "电梯井墙" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Draws the polyline ps onto CadObj.g in screen coordinates from RealToSrc, one line per
    ''' consecutive pair; nothing is added to any layer.
    ''' </summary>
    Public Sub DrawSrc(ByVal ps() As PointDouble, ByVal srcpen As System.Drawing.Pen)
        If ps Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim gp1 As System.Drawing.Point
        Dim gp2 As System.Drawing.Point
        For i = 0 To ps.Length - 2
            gp1 = PointDblToPoint(CadObj.RealToSrc(ps(i)))
            gp2 = PointDblToPoint(CadObj.RealToSrc(ps(i + 1)))
            CadObj.g.DrawLine(srcpen, gp1, gp2)
        Next


    End Sub
    ''' <summary>
    ''' Draws an arc on screen. The screen radius is the distance from the converted centre to the
    ''' converted point Radius to its left, so the view's scale is applied, and a zero result draws
    ''' nothing.
    ''' </summary>
    Public Sub DrawSrc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal userpen As System.Drawing.Pen)
        Dim arcPt As PointDouble
        arcPt = New PointDouble
        arcPt.X = CInt(OriginPt.X - Radius)
        arcPt.Y = OriginPt.Y
        OriginPt = CadObj.RealToSrc(OriginPt)
        arcPt = CadObj.RealToSrc(arcPt)
        Radius = ComponentMath.CalcDistance(arcPt, OriginPt)
        If Radius = 0 Then
            Exit Sub
        End If

        '将根据cad大小计算出的半径转成实际大小的半径

        Dim tmp As Double = 0
        ' Reflects and swaps the angles back. Callers pass 360 − EndAng and 360 − StartAng of the
        ' stored arc, so DrawArc receives the stored StartAng and a sweep of EndAng − StartAng; a
        ' stored 270..330 draws from 270, sweeping 60.
        tmp = 360 - eAng
        eAng = 360 - sAng
        sAng = tmp

        tmp = eAng - sAng
        CadObj.g.DrawArc(userpen, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(sAng), CSng(tmp))
    End Sub

    Public Sub DrawSrc(ByVal graphy As GraphicsBlock)
        If graphy Is Nothing Then
            Exit Sub
        End If
        Dim color As System.Drawing.Color
        ' Every highlight uses a new pure-green pen.
        color = System.Drawing.Color.FromArgb(0, 255, 0)
        Dim userpen As System.Drawing.Pen
        userpen = New System.Drawing.Pen(color)

        If TypeOf graphy Is CadLib.PolyLineBlock Then
            DrawSrc(CType(graphy, PolyLineBlock).ps, userpen)
        ElseIf TypeOf graphy Is ArcBlock Then
            Dim OriginPt As PointDouble
            Dim Radius As Double
            Dim sAng As Double
            Dim eAng As Double
            OriginPt = GetOriginPtByMbr(graphy.DblMbr)
            Radius = GetRadiusByMbr(graphy.DblMbr)
            ' 360 − EndAng goes into the arc overload's sAng slot and 360 − StartAng into eAng,
            ' the form that overload reflects back.
            eAng = 360 - CType(graphy, ArcBlock).EndAng
            sAng = 360 - CType(graphy, ArcBlock).StartAng
            DrawSrc(OriginPt, Radius, eAng, sAng, userpen)
        ElseIf TypeOf graphy Is CadLib.UnionBlock Then
            Dim i As Integer
            For i = 1 To CType(graphy, CadLib.UnionBlock).data.Count
                Dim tobj As CadLib.GraphicsBlock
                tobj = CType(graphy, CadLib.UnionBlock).data(i)
                If TypeOf tobj Is CadLib.PolyLineBlock Then
                    Dim gp1 As System.Drawing.Point
                    Dim gp2 As System.Drawing.Point
                    ' Union lines are drawn from their first two points only.
                    gp1 = PointDblToPoint(CadObj.RealToSrc(CType(tobj, CadLib.PolyLineBlock).ps(0)))
                    gp2 = PointDblToPoint(CadObj.RealToSrc(CType(tobj, CadLib.PolyLineBlock).ps(1)))
                    CadObj.g.DrawLine(userpen, gp1, gp2)

                Else
                    Dim OriginPt As PointDouble
                    Dim Radius As Double
                    Dim sAng As Double
                    Dim eAng As Double
                    OriginPt = GetOriginPtByMbr(tobj.DblMbr)
                    Radius = GetRadiusByMbr(tobj.DblMbr)
                    eAng = 360 - CType(tobj, ArcBlock).EndAng
                    sAng = 360 - CType(tobj, ArcBlock).StartAng
                    DrawSrc(OriginPt, Radius, eAng, sAng, userpen)
                End If
            Next
        ElseIf TypeOf graphy Is EllipseBlock Then
            Dim OriginPt As PointDouble
            Dim Radius As Double
            OriginPt = GetOriginPtByMbr(graphy.DblMbr)
            Radius = GetRadiusByMbr(graphy.DblMbr)
            ' A circle is drawn as an arc from 0 to 360, which the arc overload turns into a start
            ' of 0 and a full 360 sweep.
            DrawSrc(OriginPt, Radius, 0, 360, userpen)
        End If

    End Sub

    ''' <summary>
    ''' Builds the default graphic of custom shape graphyId at pt as a union of lines, three-point
    ''' arcs and circles. Dimensions come from pub_cpt_graphy_param, and the shape from
    ''' pub_cpt_ZDYgraphy_param rows whose coordinates index into those dimensions. Each point is
    ''' rotated by Angle about pt and, unless JXAngle is −1, passed through GetJXPt against the line
    ''' from pt toward JXAngle.
    ''' </summary>
    Private Sub GetDefualtGraphy(ByVal pt As PointDouble, ByVal graphyId As Integer, ByVal Angle As Double, ByRef graphy As CadLib.UnionBlock, ByVal JXAngle As Double)

        Dim Tempdb As DataSet = Nothing
        Dim Strsql As String
        ' Values are read in id order and addressed by 1-based position below, so their order
        ' fixes the meaning of every coordinate index.
        Strsql = "select id,value from pub_cpt_graphy_param where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Strsql, Tempdb, "得名称构件id出错！") = False Then
            Exit Sub
        End If
        If Tempdb Is Nothing OrElse Tempdb.Tables(0).Rows.Count() = 0 Then
            Exit Sub
        End If
        Dim value As New ArrayList
        Dim i As Integer
        For i = 0 To Tempdb.Tables(0).Rows.Count - 1
            ' Each value passes through Single first, so it keeps only single precision.
            value.Add(CSng(Tempdb.Tables(0).Rows(i).Item("value")))
        Next
        '  绘制自定义图形
        Strsql = "select isLine ,x1,y1,x2,y2,x3,y3 from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyId, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Strsql, Tempdb, "查询自定义图形默认参数出错！") = False Then
            Exit Sub
        End If
        ' If either query finds no rows, graphy is left as the caller passed it.
        If Tempdb.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        graphy = New CadLib.UnionBlock
        For i = 0 To Tempdb.Tables(0).Rows.Count - 1
            ' DataRow column lookup ignores case, so "IsLine" reads the isLine column. Kind 1 is a
            ' line, 0 an arc through three points, and 3 a full circle; rows of any other kind add
            ' nothing.
            If CInt(Tempdb.Tables(0).Rows(i).Item("IsLine")) = 1 Then
                Dim pts(1) As CadLib.PointDouble
                pts(0) = pt
                pts(1) = pt
                Dim val As Integer
                ' Coordinate codes: 0 keeps pt's coordinate, k > 0 adds value k, and k < 0
                ' subtracts value −k. With values {600, 300}, x1 = 1 and y1 = −2 give (pt.X + 600,
                ' pt.Y − 300).
                val = CInt(Tempdb.Tables(0).Rows(i).Item("x1"))
                If val = 0 Then
                    pts(0).X = pts(0).X
                ElseIf val < 0 Then
                    pts(0).X -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(0).X += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("y1"))
                If val = 0 Then
                    pts(0).Y = pts(0).Y
                ElseIf val < 0 Then
                    pts(0).Y -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(0).Y += CDbl(value.Item(val - 1))
                End If

                val = CInt(Tempdb.Tables(0).Rows(i).Item("x2"))
                If val = 0 Then
                    pts(1).X = pts(1).X
                ElseIf val < 0 Then
                    pts(1).X -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(1).X += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("y2"))
                If val = 0 Then
                    pts(1).Y = pts(1).Y
                ElseIf val < 0 Then
                    pts(1).Y -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(1).Y += CDbl(value.Item(val - 1))
                End If
                Dim j As Integer
                For j = 0 To pts.Length - 1
                    ' Rotation comes before the GetJXPt step, and both work around pt.
                    ComponentMath.RotatePoint(pts(j), Angle, pt)
                Next
                Dim lineobj As New PolyLineBlock
                If JXAngle <> -1 Then
                    Dim tempx As PointDouble
                    Dim k As Integer
                    tempx = GetExtendPt(pt, JXAngle, 100)
                    For k = 0 To pts.Length - 1
                        pts(k) = GetJXPt(pt, tempx, pts(k))
                    Next
                End If
                lineobj.Ps = pts
                graphy.data.Add(lineobj)
            ElseIf CInt(Tempdb.Tables(0).Rows(i).Item("IsLine")) = 0 Then

                ' Three points are built with the same codes, and ThreeEnsureCircle turns them
                ' into centre, radius and angles; a row whose points give no circle is skipped.
                Dim ArcCenpt As PointDouble
                ArcCenpt = New PointDouble
                Dim Radius As Double = 0
                Dim StartAngle As Double = 0
                Dim Endangle As Double = 0
                Dim pts(2) As PointDouble
                pts(0) = pt
                pts(1) = pt
                pts(2) = pt
                Dim val As Integer
                val = CInt(Tempdb.Tables(0).Rows(i).Item("x1"))
                If val = 0 Then
                    pts(0).X = pt.X
                ElseIf val < 0 Then
                    pts(0).X -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(0).X += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("y1"))
                If val = 0 Then
                    pts(0).Y = pt.Y
                ElseIf val < 0 Then
                    pts(0).Y -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(0).Y += CDbl(value.Item(val - 1))
                End If

                val = CInt(Tempdb.Tables(0).Rows(i).Item("x2"))
                If val = 0 Then
                    pts(1).X = pt.X
                ElseIf val < 0 Then
                    pts(1).X -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(1).X += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("y2"))
                If val = 0 Then
                    pts(1).Y = pt.Y
                ElseIf val < 0 Then
                    pts(1).Y -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(1).Y += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("x3"))
                If val = 0 Then
                    pts(2).X = pt.X

                ElseIf val < 0 Then
                    pts(2).X -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(2).X += CDbl(value.Item(val - 1))
                End If
                val = CInt(Tempdb.Tables(0).Rows(i).Item("y3"))
                If val = 0 Then
                    pts(2).Y = pt.Y
                ElseIf val < 0 Then
                    pts(2).Y -= CDbl(value.Item(0 - val - 1))
                Else
                    pts(2).Y += CDbl(value.Item(val - 1))
                End If
                Dim j As Integer
                For j = 0 To pts.Length - 1
                    ComponentMath.RotatePoint(pts(j), Angle, pt)
                Next
                If JXAngle <> -1 Then
                    Dim tempx As PointDouble
                    Dim k As Integer
                    tempx = GetExtendPt(pt, JXAngle, 100)
                    For k = 0 To pts.Length - 1
                        pts(k) = GetJXPt(pt, tempx, pts(k))
                    Next
                End If

                If ThreeEnsureCircle(pts(0), pts(1), pts(2), ArcCenpt, Radius, StartAngle, Endangle) = False Then
                    Continue For
                Else
                    graphy.data.Add(ConstructGraphy(ArcCenpt, Radius, StartAngle, Endangle))
                End If
            ElseIf CInt(Tempdb.Tables(0).Rows(i).Item("IsLine")) = 3 Then
                ' A circle stays centred on pt, so Angle does not affect it. Here x1 is a plain
                ' 1-based index into the values for the radius, not a signed code.
                Dim ArcCenpt As PointDouble
                ArcCenpt = pt
                Dim radius As Double = 0
                Dim StartAngle As Double = 0
                Dim endangle As Double = 360
                Dim val As Integer
                val = CInt(Tempdb.Tables(0).Rows(i).Item("x1"))
                radius = CDbl(value.Item(val - 1))
                If JXAngle <> -1 Then
                    Dim tempx As PointDouble
                    tempx = GetExtendPt(pt, JXAngle, 100)
                    ArcCenpt = GetJXPt(pt, tempx, ArcCenpt)
                End If
                graphy.data.Add(ConstructGraphy(ArcCenpt, radius, StartAngle, endangle))
            End If

        Next
        Tempdb.Dispose()
        Tempdb = Nothing
    End Sub

    ''' <summary>
    ''' For a custom area type, rebuilds its default graphic at (5000000, 5000000) and checks
    ''' whether obj has the same outline. angle and insertpt receive the rotation and insert point
    ''' that map the default onto obj. Non-custom types, and graphics other than polylines and
    ''' unions, give False.
    ''' </summary>
    Protected Function IsSameDefind(ByVal obj As CadLib.GraphicsBlock, ByVal graphytype As Integer, ByRef angle As Double, ByRef insertpt As CadLib.PointDouble) As Boolean
        If Func.ZDYAreaClass.IsZDYArea(graphytype) = False Then
            Return False
        End If
        Dim DefualInsertPt As New PointDouble(5000000, 5000000)

        Dim CurObj As UnionBlock = Nothing
        ' First try: no rotation and JXAngle −1, so GetJXPt is not applied.
        GetDefualtGraphy(DefualInsertPt, graphytype, 0, CurObj, -1)

        If TypeOf obj Is PolyLineBlock Then
            Dim CurObj1 As New UnionBlock
            ' A polyline is split into one union piece per segment, so it can be compared piece by
            ' piece with the default union.
            PoleToUnion(CType(obj, PolyLineBlock), CurObj1)
            If IsSameAreaGraphy(CurObj1, CurObj, DefualInsertPt, angle, insertpt) = False Then
                ' Second try: the default is rebuilt with JXAngle 0, so every point passes through
                ' GetJXPt against the line from the insert point toward angle 0, and this
                ' comparison's result is returned.
                CurObj = Nothing
                GetDefualtGraphy(DefualInsertPt, graphytype, 0, CurObj, 0)
                Return IsSameAreaGraphy(CurObj1, CurObj, DefualInsertPt, angle, insertpt)
            Else
                Return True
            End If
        ElseIf TypeOf obj Is UnionBlock Then
            If IsSameAreaGraphy(CType(obj, UnionBlock), CurObj, DefualInsertPt, angle, insertpt) = False Then
                CurObj = Nothing
                GetDefualtGraphy(DefualInsertPt, graphytype, 0, CurObj, 0)
                Return IsSameAreaGraphy(CType(obj, UnionBlock), CurObj, DefualInsertPt, angle, insertpt)
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' A polyline of n points gives n − 1 two-point segments in order; the union's pen and pattern
    ''' are left unset.
    ''' </summary>
    Private Sub PoleToUnion(ByVal lineobj As PolyLineBlock, ByRef unionObj As UnionBlock)
        unionObj = New UnionBlock
        Dim i As Integer
        Dim tobj As PolyLineBlock
        For i = 0 To lineobj.ps.Length - 2
            tobj = New PolyLineBlock
            Dim ps(1) As PointDouble
            ps(0) = lineobj.ps(i)
            ps(1) = lineobj.ps(i + 1)
            tobj.ps = ps
            unionObj.data.Add(tobj)
        Next
    End Sub

    ''' <summary>
    ''' Variant of the shape match below that takes a length tolerance wc and uses GetPtsDirect to
    ''' choose how each ring's edges are indexed.
    ''' </summary>
    Private Function IsSameAreaGraphy(ByVal obj As CadLib.UnionBlock, ByVal SrcObj As CadLib.UnionBlock, ByVal DefualInsertPt As CadLib.PointDouble _
                                      , ByVal wc As Integer, ByRef angle As Double, ByRef insertpt As CadLib.PointDouble) As Boolean
        If obj.data.Count <> SrcObj.data.Count Then
            Return False
        End If
        Dim lobjnum1 As Integer = 0
        Dim larcnum1 As Integer = 0
        Dim lobjnum2 As Integer = 0
        Dim larcnum2 As Integer = 0

        Dim i As Integer
        For i = 1 To obj.data.Count
            If TypeOf obj.data.Item(i) Is PolyLineBlock Then
                lobjnum1 += 1
            Else
                larcnum1 += 1
            End If
        Next

        For i = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data.Item(i) Is PolyLineBlock Then
                lobjnum2 += 1
            Else
                larcnum2 += 1
            End If
        Next
        If lobjnum1 <> lobjnum2 Or larcnum1 <> larcnum2 Then
            Return False
        End If

        Dim BufAreaPs(), SrcAreaPs() As PointDouble
        BufAreaPs = Nothing
        SrcAreaPs = Nothing
        '取默认情况东北角的点，即属性点,顺时针的点顺序
        GetUnionOrderPS(obj, BufAreaPs)
        GetUnionOrderPS(SrcObj, SrcAreaPs)

        If BufAreaPs Is Nothing OrElse BufAreaPs.Length < 2 Then
            Return False
        End If
        If SrcAreaPs Is Nothing OrElse SrcAreaPs.Length < 2 Then
            Return False
        End If
        If BufAreaPs.Length <> SrcAreaPs.Length Then
            Return False
        End If

        Dim BufAreaInfo(), SrcAreaInfo() As GraphyInfo
        ReDim BufAreaInfo(BufAreaPs.Length - 2)
        ReDim SrcAreaInfo(SrcAreaPs.Length - 2)
        If GetPtsDirect(BufAreaPs) = False Then
            Dim i3 As Integer
            For i3 = 2 To BufAreaPs.Length - 1
                BufAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(BufAreaPs(i3), BufAreaPs(i3 - 1))
                BufAreaInfo(i3 - 1).Ang = GetTowLinesAngle(BufAreaPs(i3), BufAreaPs(i3 - 2), BufAreaPs(i3 - 1))
                BufAreaInfo(i3 - 1).pt1 = BufAreaPs(i3)
                BufAreaInfo(i3 - 1).pt2 = BufAreaPs(i3 - 1)
            Next
            BufAreaInfo(BufAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(BufAreaPs(1), BufAreaPs(0))
            BufAreaInfo(BufAreaInfo.Length - 1).Ang = GetTowLinesAngle(BufAreaPs(1), BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(0))
            BufAreaInfo(BufAreaInfo.Length - 1).pt1 = BufAreaPs(1)
            BufAreaInfo(BufAreaInfo.Length - 1).pt2 = BufAreaPs(0)
        Else
            Dim j As Integer
            For j = 0 To BufAreaPs.Length - 3
                BufAreaInfo(j).Len = ComponentMath.CalcDistance(BufAreaPs(j), BufAreaPs(j + 1))
                BufAreaInfo(j).Ang = GetTowLinesAngle(BufAreaPs(j), BufAreaPs(j + 2), BufAreaPs(j + 1))
                BufAreaInfo(j).pt1 = BufAreaPs(j)
                BufAreaInfo(j).pt2 = BufAreaPs(j + 1)
            Next
            BufAreaInfo(BufAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(BufAreaPs.Length - 1))
            BufAreaInfo(BufAreaInfo.Length - 1).Ang = GetTowLinesAngle(BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(1), BufAreaPs(BufAreaPs.Length - 1))
            BufAreaInfo(BufAreaInfo.Length - 1).pt1 = BufAreaPs(BufAreaPs.Length - 2)
            BufAreaInfo(BufAreaInfo.Length - 1).pt2 = BufAreaPs(BufAreaPs.Length - 1)
        End If

        If GetPtsDirect(SrcAreaPs) = False Then
            Dim i3 As Integer
            For i3 = 2 To BufAreaPs.Length - 1
                SrcAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(i3), SrcAreaPs(i3 - 1))
                SrcAreaInfo(i3 - 1).Ang = GetTowLinesAngle(SrcAreaPs(i3), SrcAreaPs(i3 - 2), SrcAreaPs(i3 - 1))
                SrcAreaInfo(i3 - 1).pt1 = SrcAreaPs(i3)
                SrcAreaInfo(i3 - 1).pt2 = SrcAreaPs(i3 - 1)
            Next
            SrcAreaInfo(SrcAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(1), SrcAreaPs(0))
            SrcAreaInfo(SrcAreaInfo.Length - 1).Ang = GetTowLinesAngle(SrcAreaPs(1), SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(0))
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt1 = SrcAreaPs(1)
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt2 = SrcAreaPs(0)
        Else
            Dim j As Integer
            For j = 0 To BufAreaPs.Length - 3
                SrcAreaInfo(j).Len = ComponentMath.CalcDistance(SrcAreaPs(j), SrcAreaPs(j + 1))
                SrcAreaInfo(j).Ang = GetTowLinesAngle(SrcAreaPs(j), SrcAreaPs(j + 2), SrcAreaPs(j + 1))
                SrcAreaInfo(j).pt1 = SrcAreaPs(j)
                SrcAreaInfo(j).pt2 = SrcAreaPs(j + 1)
            Next
            SrcAreaInfo(SrcAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(SrcAreaPs.Length - 1))
            SrcAreaInfo(SrcAreaInfo.Length - 1).Ang = GetTowLinesAngle(SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(1), SrcAreaPs(SrcAreaPs.Length - 1))
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt1 = SrcAreaPs(SrcAreaPs.Length - 2)
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt2 = SrcAreaPs(SrcAreaPs.Length - 1)
        End If

        Dim k As Integer
        For k = 0 To BufAreaInfo.Length - 1
            If Math.Abs(BufAreaInfo(k).Len - SrcAreaInfo(0).Len) <= wc Then
                If IsSameAngle1(BufAreaInfo(k).Ang, SrcAreaInfo(k).Ang) Then
                    Dim sum As Integer = 0
                    For sum = k To BufAreaInfo.Length - 1
                        If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum - k).Len) < wc Then
                            If IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum - k).Ang) Then
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    If sum = BufAreaInfo.Length Then
                        For sum = 0 To k - 1
                            If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum + SrcAreaInfo.Length - k).Len) < wc Then
                                If IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum + SrcAreaInfo.Length - k).Ang) Then
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If sum = k Then
                            Dim pt1 As PointDouble
                            pt1 = GetTowLineIntersecPt(BufAreaInfo(k).pt1, BufAreaInfo(k).pt2, SrcAreaInfo(0).pt1, SrcAreaInfo(0).pt2)
                            If IsPtDblNothing(pt1) = True Then
                                angle = 0
                            Else
                                angle = GetTowLinesAngle(SrcAreaInfo(0).pt1, BufAreaInfo(k).pt1, pt1)
                            End If
                            Dim srcPt3 As CadLib.PointDouble
                            srcPt3 = SrcAreaInfo(0).pt1
                            ComponentMath.RotatePoint(srcPt3, angle, DefualInsertPt)
                            insertpt = GetExtendPt(DefualInsertPt, ComponentMath.GetLineAngle(BufAreaInfo(k).pt1, srcPt3), ComponentMath.CalcDistance(srcPt3, BufAreaInfo(k).pt1))
                            Return True
                        End If
                    Else
                        Continue For

                    End If

                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Decides whether union obj has the same outline as SrcObj up to rotation and choice of
    ''' starting edge; if so, it returns the rotation angle and the insert point that map SrcObj's
    ''' insert point onto obj. Piece counts by kind must agree, and both unions are turned into
    ''' ordered rings by GetUnionOrderPS. Edge lengths and corner angles are then compared
    ''' cyclically, first against the source ring as given and then against it walked the other way.
    ''' </summary>
    Private Function IsSameAreaGraphy(ByVal obj As CadLib.UnionBlock, ByVal SrcObj As CadLib.UnionBlock, ByVal DefualInsertPt As CadLib.PointDouble, ByRef angle As Double, ByRef insertpt As CadLib.PointDouble) As Boolean
        If obj.data.Count <> SrcObj.data.Count Then
            Return False
        End If
        Dim lobjnum1 As Integer = 0
        Dim larcnum1 As Integer = 0
        Dim lobjnum2 As Integer = 0
        Dim larcnum2 As Integer = 0

        Dim i As Integer
        For i = 1 To obj.data.Count
            If TypeOf obj.data.Item(i) Is PolyLineBlock Then
                lobjnum1 += 1
            Else
                larcnum1 += 1
            End If
        Next

        For i = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data.Item(i) Is PolyLineBlock Then
                lobjnum2 += 1
            Else
                larcnum2 += 1
            End If
        Next
        ' Counts by kind must match: four lines and one arc against four lines and one arc passes,
        ' but one line and four arcs is rejected even though both have five pieces.
        If lobjnum1 <> lobjnum2 Or larcnum1 <> larcnum2 Then
            Return False
        End If

        Dim BufAreaPs(), SrcAreaPs() As PointDouble
        BufAreaPs = Nothing
        SrcAreaPs = Nothing
        '取默认情况东北角的点，即属性点,顺时针的点顺序
        GetUnionOrderPS(obj, BufAreaPs)
        GetUnionOrderPS(SrcObj, SrcAreaPs)

        If BufAreaPs Is Nothing OrElse BufAreaPs.Length < 2 Then
            Return False
        End If
        If SrcAreaPs Is Nothing OrElse SrcAreaPs.Length < 2 Then
            Return False
        End If
        ' Both rings must have the same number of points; n points give n − 1 edge entries.
        If BufAreaPs.Length <> SrcAreaPs.Length Then
            Return False
        End If

        Dim BufAreaInfo(), SrcAreaInfo() As GraphyInfo
        Dim SrcOtherinfo() As GraphyInfo
        ' One GraphyInfo per edge: its length, the corner angle at one end from GetTowLinesAngle,
        ' and its two end points.
        ReDim BufAreaInfo(BufAreaPs.Length - 2)
        ReDim SrcAreaInfo(SrcAreaPs.Length - 2)
        ReDim SrcOtherinfo(SrcAreaPs.Length - 2)
        Dim i3 As Integer
        ' Entry i3 − 1 describes edge ps(i3)–ps(i3 − 1), with the corner at ps(i3 − 1) between
        ' ps(i3) and ps(i3 − 2). Entry 0 is edge ps(1)–ps(0), whose corner at ps(0) uses ps(n − 2)
        ' as its other neighbour, which closes the ring.
        For i3 = 2 To BufAreaPs.Length - 1
            BufAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(BufAreaPs(i3), BufAreaPs(i3 - 1))
            BufAreaInfo(i3 - 1).Ang = GetTowLinesAngle(BufAreaPs(i3), BufAreaPs(i3 - 2), BufAreaPs(i3 - 1))
            BufAreaInfo(i3 - 1).pt1 = BufAreaPs(i3)
            BufAreaInfo(i3 - 1).pt2 = BufAreaPs(i3 - 1)
        Next
        BufAreaInfo(0).Len = ComponentMath.CalcDistance(BufAreaPs(1), BufAreaPs(0))
        BufAreaInfo(0).Ang = GetTowLinesAngle(BufAreaPs(1), BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(0))
        BufAreaInfo(0).pt1 = BufAreaPs(1)
        BufAreaInfo(0).pt2 = BufAreaPs(0)


        For i3 = 2 To BufAreaPs.Length - 1
            SrcAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(i3), SrcAreaPs(i3 - 1))
            SrcAreaInfo(i3 - 1).Ang = GetTowLinesAngle(SrcAreaPs(i3), SrcAreaPs(i3 - 2), SrcAreaPs(i3 - 1))
            SrcAreaInfo(i3 - 1).pt1 = SrcAreaPs(i3)
            SrcAreaInfo(i3 - 1).pt2 = SrcAreaPs(i3 - 1)
        Next
        SrcAreaInfo(0).Len = ComponentMath.CalcDistance(SrcAreaPs(1), SrcAreaPs(0))
        SrcAreaInfo(0).Ang = GetTowLinesAngle(SrcAreaPs(1), SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(0))
        SrcAreaInfo(0).pt1 = SrcAreaPs(1)
        SrcAreaInfo(0).pt2 = SrcAreaPs(0)

        ' SrcOtherinfo describes the same source edges but takes the corner at the other end,
        ' ps(i3), between ps(i3 − 1) and the following point, wrapping to ps(1) at the last edge.
        ' Once reversed below, it is the source ring walked the opposite way.
        For i3 = 2 To BufAreaPs.Length - 1
            SrcOtherinfo(i3 - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(i3), SrcAreaPs(i3 - 1))
            If i3 = SrcAreaPs.Length - 1 Then
                SrcOtherinfo(i3 - 1).Ang = GetTowLinesAngle(SrcAreaPs(i3 - 1), SrcAreaPs(1), SrcAreaPs(i3))
            Else
                SrcOtherinfo(i3 - 1).Ang = GetTowLinesAngle(SrcAreaPs(i3 - 1), SrcAreaPs(i3 + 1), SrcAreaPs(i3))
            End If

            SrcOtherinfo(i3 - 1).pt1 = SrcAreaPs(i3)
            SrcOtherinfo(i3 - 1).pt2 = SrcAreaPs(i3 - 1)
        Next

        ' For edge 0, the corner at ps(1) is between ps(0) and ps(2).
        SrcOtherinfo(0).Len = ComponentMath.CalcDistance(SrcAreaPs(1), SrcAreaPs(0))
        SrcOtherinfo(0).Ang = GetTowLinesAngle(SrcAreaPs(0), SrcAreaPs(2), SrcAreaPs(1))
        SrcOtherinfo(0).pt1 = SrcAreaPs(1)
        SrcOtherinfo(0).pt2 = SrcAreaPs(0)


        ' Reverses the list, so {E0,E1,E2,E3} becomes {E3,E2,E1,E0} and the cyclic comparison
        ' below walks the source backwards.
        Dim SrcOtherinfo1(SrcAreaPs.Length - 2) As GraphyInfo
        Dim j3 As Integer
        For j3 = SrcOtherinfo.Length - 1 To 0 Step -1
            SrcOtherinfo1(SrcOtherinfo.Length - j3 - 1) = SrcOtherinfo(j3)
        Next

        Dim k As Integer
        ' Tries each obj edge k as the partner of source edge 0, then checks the whole ring at
        ' that offset. With 4 edges and k = 1, obj edges 1, 2, 3 and 0 are compared with source
        ' edges 0, 1, 2 and 3.
        For k = 0 To BufAreaInfo.Length - 1
            ' Lengths must agree to within 1 unit (≤ here, strictly < in the checks below), and
            ' angles to within the 2° of IsSameAngle1.
            If Math.Abs(BufAreaInfo(k).Len - SrcAreaInfo(0).Len) <= 1 Then
                If ComponentMath.IsSameAngle1(BufAreaInfo(k).Ang, SrcAreaInfo(0).Ang) Then
                    Dim sum As Integer = 0
                    ' When this loop runs to the end without Exit For, sum equals
                    ' BufAreaInfo.Length; this is how the code tells that every edge from k onward
                    ' matched.
                    For sum = k To BufAreaInfo.Length - 1
                        If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum - k).Len) < 1 Then
                            If ComponentMath.IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum - k).Ang) Then
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    If sum = BufAreaInfo.Length Then
                        ' Wrap-around part: obj edges 0 to k − 1 are compared with the last k
                        ' source edges, and sum reaching k means they all matched.
                        For sum = 0 To k - 1
                            If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum + SrcAreaInfo.Length - k).Len) < 1 Then
                                If ComponentMath.IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum + SrcAreaInfo.Length - k).Ang) Then
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If sum = k Then
                            Dim pt1 As PointDouble
                            ' The rotation is the angle at which the lines of the two matched
                            ' first edges meet; parallel lines give no intersection, and the angle
                            ' is then 0.
                            pt1 = GetTowLineIntersecPt(BufAreaInfo(k).pt1, BufAreaInfo(k).pt2, SrcAreaInfo(0).pt1, SrcAreaInfo(0).pt2)
                            If IsPtDblNothing(pt1) = True Then
                                angle = 0
                            Else
                                angle = GetTowLinesAngle(SrcAreaInfo(0).pt1, BufAreaInfo(k).pt1, pt1)
                            End If
                            Dim srcPt3 As CadLib.PointDouble
                            srcPt3 = SrcAreaInfo(0).pt1
                            ' The source edge's first point is rotated about the default insert
                            ' point. The insert point is then moved by the distance between that
                            ' rotated point and obj's matching point, along the direction
                            ' GetLineAngle gives for the pair.
                            ComponentMath.RotatePoint(srcPt3, angle, DefualInsertPt)
                            insertpt = GetExtendPt(DefualInsertPt, ComponentMath.GetLineAngle(BufAreaInfo(k).pt1, srcPt3), ComponentMath.CalcDistance(srcPt3, BufAreaInfo(k).pt1))
                            Return True
                        End If
                    Else
                        Continue For

                    End If

                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next

        ' Second pass, reached only when the forward walk found no match: the same test against
        ' the reversed source ring.
        For k = 0 To BufAreaInfo.Length - 1
            If Math.Abs(BufAreaInfo(k).Len - SrcOtherinfo1(0).Len) <= 1 Then
                If ComponentMath.IsSameAngle1(BufAreaInfo(k).Ang, SrcOtherinfo1(0).Ang) Then
                    Dim sum As Integer = 0
                    For sum = k To BufAreaInfo.Length - 1
                        If Math.Abs(BufAreaInfo(sum).Len - SrcOtherinfo1(sum - k).Len) < 1 Then
                            If ComponentMath.IsSameAngle1(BufAreaInfo(sum).Ang, SrcOtherinfo1(sum - k).Ang) Then
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    If sum = BufAreaInfo.Length Then
                        For sum = 0 To k - 1
                            If Math.Abs(BufAreaInfo(sum).Len - SrcOtherinfo1(sum + SrcOtherinfo1.Length - k).Len) < 1 Then
                                If ComponentMath.IsSameAngle1(BufAreaInfo(sum).Ang, SrcOtherinfo1(sum + SrcOtherinfo1.Length - k).Ang) Then
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If sum = k Then
                            Dim pt1 As PointDouble
                            pt1 = GetTowLineIntersecPt(BufAreaInfo(k).pt1, BufAreaInfo(k).pt2, SrcOtherinfo1(0).pt1, SrcOtherinfo1(0).pt2)
                            If IsPtDblNothing(pt1) = True Then
                                angle = 0
                            Else
                                angle = GetTowLinesAngle(SrcOtherinfo1(0).pt1, BufAreaInfo(k).pt1, pt1)
                            End If
                            Dim srcPt3 As CadLib.PointDouble
                            srcPt3 = SrcOtherinfo1(0).pt1
                            ComponentMath.RotatePoint(srcPt3, angle, DefualInsertPt)
                            insertpt = GetExtendPt(DefualInsertPt, ComponentMath.GetLineAngle(BufAreaInfo(k).pt1, srcPt3), ComponentMath.CalcDistance(srcPt3, BufAreaInfo(k).pt1))
                            Return True
                        End If
                    Else
                        Continue For

                    End If

                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Vertex-based matcher. It drops a closing point that repeats the first, then looks for a
    ''' defps edge whose length is within 2 units of pqps's first edge and takes the difference of
    ''' their directions as the rotation. It then checks that every later edge keeps its length and
    ''' the same rotation within 1°.
    ''' </summary>
    Private Function IsSameGraphy(ByVal obj As CadLib.UnionBlock, ByVal obj1 As CadLib.UnionBlock, ByRef angle As Double, ByRef insertpt As CadLib.PointDouble) As Boolean
        If obj.data.Count <> obj1.data.Count Then
            Return False
        End If
        Dim lobjnum1 As Integer = 0
        Dim larcnum1 As Integer = 0
        Dim lobjnum2 As Integer = 0
        Dim larcnum2 As Integer = 0

        Dim i As Integer
        For i = 1 To obj.data.Count
            If TypeOf obj.data.Item(i) Is PolyLineBlock Then
                lobjnum1 += 1
            Else
                larcnum1 += 1
            End If
        Next

        For i = 1 To obj1.data.Count
            If TypeOf obj1.data.Item(i) Is PolyLineBlock Then
                lobjnum2 += 1
            Else
                larcnum2 += 1
            End If
        Next
        If lobjnum1 <> lobjnum2 Or larcnum1 <> larcnum2 Then
            Return False
        End If

        Dim pqps() As PointDouble = Nothing
        Dim defps() As PointDouble = Nothing
        GetUnionOrderPS(obj1, pqps)
        GetUnionOrderPS(obj, defps)
        Dim pqps1() As PointDouble = Nothing
        Dim defps1() As PointDouble = Nothing
        If pqps Is Nothing OrElse pqps.Length < 2 Then
            Return False
        End If
        If defps Is Nothing OrElse defps.Length < 2 Then
            Return False

        End If
        If pqps.Length <> defps.Length Then
            Return False
        End If

        If GetPtsDirect(pqps) = False Then
            Dim i2 As Integer
            For i2 = 0 To CInt(Int(pqps.Length / 2))
                Dim pt As PointDouble
                pt = pqps(i2)
                pqps(i2) = pqps(pqps.Length - 1 - i2)
                pqps(pqps.Length - 1 - i2) = pt
            Next
        End If
        If GetPtsDirect(defps) = False Then
            Dim i1 As Integer
            For i1 = 0 To CInt(Int(defps.Length / 2))
                Dim pt1 As PointDouble
                pt1 = defps(i1)
                defps(i1) = defps(defps.Length - 1 - i1)
                defps(defps.Length - 1 - i1) = pt1
            Next
        End If

        pqps1 = Nothing
        defps1 = Nothing
        ' A ring whose last point equals its first is shortened by one, so each point is a
        ' distinct vertex and index arithmetic can wrap with Mod.
        If IsSamePoint(pqps(0), pqps(pqps.Length - 1)) = True Then

            pqps1 = pqps
            ReDim pqps(pqps1.Length - 2)

            Dim i4 As Integer
            For i4 = 0 To pqps1.Length - 2
                pqps(i4) = pqps1(i4)
            Next
        End If
        If IsSamePoint(defps(0), defps(defps.Length - 1)) = True Then

            defps1 = defps
            ReDim defps(defps1.Length - 2)

            Dim i5 As Integer
            For i5 = 0 To defps1.Length - 2
                defps(i5) = defps1(i5)
            Next
        End If


        If pqps.Length <> defps.Length Then
            Return False
        End If

        Dim Distan1, Distan2, angl1, angl2 As Double
        Distan1 = ComponentMath.CalcDistance(pqps(1), pqps(0))
        angl1 = ComponentMath.GetLineAngle(pqps(1), pqps(0))
        Dim v1 As Integer = 0
        Dim v2 As Integer = 0
        Dim i3 As Integer
        For i3 = 0 To defps.Length - 1
            v1 = (i3 + 1) Mod (defps.Length)
            Distan2 = ComponentMath.CalcDistance(defps(i3), defps(v1))
            If Math.Abs(Distan2 - Distan1) < 2 Then

                Dim v6 As Integer = v1
                Dim VCo As Boolean = True
                angl2 = ComponentMath.GetLineAngle(defps(v1), defps(i3))
                ' The rotation is normalised into [0, 360): directions 30 and 300 give −270, which
                ' is stored as 90.
                Dim tAngle1 As Double = angl1 - angl2
                If tAngle1 < 0 Then
                    tAngle1 = tAngle1 + 360
                End If
                Dim tdefpts As CadLib.PointDouble
                tdefpts = defps(i3)
                ' Rotating the matched defps vertex by that angle about the origin and subtracting
                ' it from pqps(0) gives the translation, so insertpt is where the origin of defps
                ' lands.
                ComponentMath.RotatePoint(tdefpts, tAngle1, New PointDouble(0, 0))
                insertpt.X = pqps(0).X - tdefpts.X
                insertpt.Y = pqps(0).Y - tdefpts.Y
                Dim v3 As Integer
                For v3 = 1 To pqps.Length - 2
                    Distan1 = ComponentMath.CalcDistance(pqps(v3), pqps(v3 + 1))
                    angl1 = ComponentMath.GetLineAngle(pqps(v3 + 1), pqps(v3))
                    ' Each later pqps edge v3 is paired with the defps edge the same number of
                    ' steps after the matched one, wrapping with Mod. With 5 vertices and a match
                    ' on edge 3→4, pqps edge 1 pairs with defps edge 4→0 and edge 2 with edge 0→1.
                    v1 = (v6 + v3 - 1) Mod (pqps.Length)
                    v2 = (v1 + 1) Mod (pqps.Length)
                    Distan2 = ComponentMath.CalcDistance(defps(v1), defps(v2))

                    angl2 = ComponentMath.GetLineAngle(defps(v2), defps(v1))
                    If Math.Abs(Distan2 - Distan1) < 2 Then
                        If IssameAng(tAngle1, angl1 - angl2) Then

                        Else
                            VCo = False


                            ' On a mismatch, the first edge's length and direction are restored
                            ' (the inner loop overwrote them) before the outer loop tries the next
                            ' defps edge.
                            Distan1 = ComponentMath.CalcDistance(pqps(1), pqps(0))
                            angl1 = ComponentMath.GetLineAngle(pqps(1), pqps(0))
                            Exit For

                        End If

                    Else
                        VCo = False
                        Distan1 = ComponentMath.CalcDistance(pqps(1), pqps(0))
                        angl1 = ComponentMath.GetLineAngle(pqps(1), pqps(0))
                        Exit For

                    End If
                Next
                If VCo = True Then

                    angle = CDbl(tAngle1)
                    Return True

                End If

            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Equal within 1° on a circle: negatives get 360 added once, then the difference modulo 360
    ''' must be under 1 or within 1 of 360. For 359.5 and 0.2 the difference is 359.3, leaving 0.7,
    ''' so the result is True.
    ''' </summary>
    Private Function IssameAng(ByVal ang As Double, ByVal ang1 As Double) As Boolean
        If ang < 0 Then
            ang += 360
        End If
        If ang1 < 0 Then
            ang1 += 360
        End If
        If Math.Abs(ang - ang1) Mod 360 < 1 OrElse Math.Abs(360 - Math.Abs(ang - ang1) Mod 360) < 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Matches SrcObj against Defaultobj like IsSameAreaGraphy, but with rings from
    ''' GraphyTransOrderPs and a 25-unit length tolerance. The insert point is derived from the
    ''' middle of Defaultobj's bounding box, or of SrcObj's when the matched edges are parallel, and
    ''' in the non-parallel case the returned angle is 360 minus the measured one.
    ''' </summary>
    Protected Function IsSameGraphyBlock(ByVal Defaultobj As CadLib.UnionBlock, ByVal SrcObj As CadLib.UnionBlock, ByVal DefualInsertPt As CadLib.PointDouble, ByRef angle As Double, ByRef insertpt As CadLib.PointDouble) As Boolean
        If Defaultobj.data.Count <> SrcObj.data.Count Then
            Return False
        End If
        Dim lobjnum1 As Integer = 0
        Dim larcnum1 As Integer = 0
        Dim lobjnum2 As Integer = 0
        Dim larcnum2 As Integer = 0

        Dim i As Integer
        For i = 1 To Defaultobj.data.Count
            If TypeOf Defaultobj.data.Item(i) Is PolyLineBlock Then
                lobjnum1 += 1
            Else
                larcnum1 += 1
            End If
        Next

        For i = 1 To SrcObj.data.Count
            If TypeOf SrcObj.data.Item(i) Is PolyLineBlock Then
                lobjnum2 += 1
            Else
                larcnum2 += 1
            End If
        Next
        If lobjnum1 <> lobjnum2 Or larcnum1 <> larcnum2 Then
            Return False
        End If

        Dim BufAreaPs(), SrcAreaPs() As PointDouble
        BufAreaPs = Nothing
        SrcAreaPs = Nothing
        '取默认情况东北角的点，即属性点,顺时针的点顺序
        GraphyTransOrderPs(Defaultobj, BufAreaPs)
        GraphyTransOrderPs(SrcObj, SrcAreaPs)

        If BufAreaPs Is Nothing OrElse BufAreaPs.Length < 2 Then
            Return False
        End If
        If SrcAreaPs Is Nothing OrElse SrcAreaPs.Length < 2 Then
            Return False
        End If
        If BufAreaPs.Length <> SrcAreaPs.Length Then
            Return False
        End If

        Dim BufAreaInfo(), SrcAreaInfo() As GraphyInfo
        ReDim BufAreaInfo(BufAreaPs.Length - 2)
        ReDim SrcAreaInfo(SrcAreaPs.Length - 2)


        ' GetPtsDirect picks how edges are indexed. When it is False, each entry holds edge
        ' ps(i3)–ps(i3 − 1), walking backwards, with the corner at ps(i3 − 1); when True, entry j
        ' holds edge ps(j)–ps(j + 1) with the corner at ps(j + 1). GraphyTransOrderPs repeats the
        ' first point at the end, so the wrap-around entries can use ps(1).
        If GetPtsDirect(BufAreaPs) = False Then
            Dim i3 As Integer
            For i3 = 2 To BufAreaPs.Length - 1
                BufAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(BufAreaPs(i3), BufAreaPs(i3 - 1))
                BufAreaInfo(i3 - 1).Ang = GetTowLinesAngle(BufAreaPs(i3), BufAreaPs(i3 - 2), BufAreaPs(i3 - 1))
                BufAreaInfo(i3 - 1).pt1 = BufAreaPs(i3)
                BufAreaInfo(i3 - 1).pt2 = BufAreaPs(i3 - 1)
            Next

            BufAreaInfo(0).Len = ComponentMath.CalcDistance(BufAreaPs(1), BufAreaPs(0))
            BufAreaInfo(0).Ang = GetTowLinesAngle(BufAreaPs(1), BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(0))
            BufAreaInfo(0).pt1 = BufAreaPs(1)
            BufAreaInfo(0).pt2 = BufAreaPs(0)
        Else
            Dim j As Integer
            For j = 0 To BufAreaPs.Length - 3
                BufAreaInfo(j).Len = ComponentMath.CalcDistance(BufAreaPs(j), BufAreaPs(j + 1))
                BufAreaInfo(j).Ang = GetTowLinesAngle(BufAreaPs(j), BufAreaPs(j + 2), BufAreaPs(j + 1))
                BufAreaInfo(j).pt1 = BufAreaPs(j)
                BufAreaInfo(j).pt2 = BufAreaPs(j + 1)
            Next

            BufAreaInfo(BufAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(BufAreaPs.Length - 1))
            BufAreaInfo(BufAreaInfo.Length - 1).Ang = GetTowLinesAngle(BufAreaPs(BufAreaPs.Length - 2), BufAreaPs(1), BufAreaPs(BufAreaPs.Length - 1))
            BufAreaInfo(BufAreaInfo.Length - 1).pt1 = BufAreaPs(BufAreaPs.Length - 2)
            BufAreaInfo(BufAreaInfo.Length - 1).pt2 = BufAreaPs(BufAreaPs.Length - 1)
        End If

        If GetPtsDirect(SrcAreaPs) = False Then
            Dim i3 As Integer
            For i3 = 2 To BufAreaPs.Length - 1
                SrcAreaInfo(i3 - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(i3), SrcAreaPs(i3 - 1))
                SrcAreaInfo(i3 - 1).Ang = GetTowLinesAngle(SrcAreaPs(i3), SrcAreaPs(i3 - 2), SrcAreaPs(i3 - 1))
                SrcAreaInfo(i3 - 1).pt1 = SrcAreaPs(i3)
                SrcAreaInfo(i3 - 1).pt2 = SrcAreaPs(i3 - 1)
            Next
            SrcAreaInfo(0).Len = ComponentMath.CalcDistance(SrcAreaPs(1), SrcAreaPs(0))
            SrcAreaInfo(0).Ang = GetTowLinesAngle(SrcAreaPs(1), SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(0))
            SrcAreaInfo(0).pt1 = SrcAreaPs(1)
            SrcAreaInfo(0).pt2 = SrcAreaPs(0)
        Else
            Dim j As Integer
            For j = 0 To BufAreaPs.Length - 3
                SrcAreaInfo(j).Len = ComponentMath.CalcDistance(SrcAreaPs(j), SrcAreaPs(j + 1))
                SrcAreaInfo(j).Ang = GetTowLinesAngle(SrcAreaPs(j), SrcAreaPs(j + 2), SrcAreaPs(j + 1))
                SrcAreaInfo(j).pt1 = SrcAreaPs(j)
                SrcAreaInfo(j).pt2 = SrcAreaPs(j + 1)
            Next
            SrcAreaInfo(SrcAreaInfo.Length - 1).Len = ComponentMath.CalcDistance(SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(SrcAreaPs.Length - 1))
            SrcAreaInfo(SrcAreaInfo.Length - 1).Ang = GetTowLinesAngle(SrcAreaPs(SrcAreaPs.Length - 2), SrcAreaPs(1), SrcAreaPs(SrcAreaPs.Length - 1))
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt1 = SrcAreaPs(SrcAreaPs.Length - 2)
            SrcAreaInfo(SrcAreaInfo.Length - 1).pt2 = SrcAreaPs(SrcAreaPs.Length - 1)
        End If

        ' 2.5 × 10 = 25 units: edges of 1000 and 1020 match, while 1000 and 1030 do not.
        Dim WidOffSet As Double = 2.5 * 10
        Dim k As Integer
        For k = 0 To BufAreaInfo.Length - 1
            If Math.Abs(BufAreaInfo(k).Len - SrcAreaInfo(0).Len) <= WidOffSet Then
                If IsSameAngle1(BufAreaInfo(k).Ang, SrcAreaInfo(0).Ang) Then
                    Dim sum As Integer = 0
                    For sum = k To BufAreaInfo.Length - 1
                        If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum - k).Len) <= WidOffSet Then
                            If IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum - k).Ang) Then
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    ' As in IsSameAreaGraphy, sum equal to the length means every edge from k to
                    ' the end matched, and sum equal to k after the wrap-around loop means the
                    ' rest matched too.
                    If sum = BufAreaInfo.Length Then
                        For sum = 0 To k - 1
                            If Math.Abs(BufAreaInfo(sum).Len - SrcAreaInfo(sum + SrcAreaInfo.Length - k).Len) <= WidOffSet Then
                                If IsSameAngle1(BufAreaInfo(sum).Ang, SrcAreaInfo(sum + SrcAreaInfo.Length - k).Ang) Then
                                Else
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                        If sum = k Then
                            Dim pt1 As PointDouble
                            pt1 = GetTowLineIntersecPt(BufAreaInfo(k).pt1, BufAreaInfo(k).pt2, SrcAreaInfo(0).pt1, SrcAreaInfo(0).pt2)
                            ' Parallel matched edges: the rotation is 0 when both run the same way
                            ' and 180 when they run opposite, and the insert point is the middle
                            ' of SrcObj's bounding box. The method returns here, so the 360 −
                            ' angle step below does not apply.
                            If IsPtDblNothing(pt1) = True Then
                                Dim lineAng1 As Double
                                Dim lineAng2 As Double
                                lineAng1 = ComponentMath.GetLineAngle(BufAreaInfo(k).pt1, BufAreaInfo(k).pt2)
                                lineAng2 = ComponentMath.GetLineAngle(SrcAreaInfo(0).pt1, SrcAreaInfo(0).pt2)
                                If IsSameAngle1(lineAng1, lineAng2) Then
                                    angle = 0
                                Else
                                    angle = 180
                                End If
                                insertpt = New CadLib.PointDouble((SrcObj.DblMbr.XMin + SrcObj.DblMbr.XMax) / 2, (SrcObj.DblMbr.YMin + SrcObj.DblMbr.YMax) / 2)
                                Return True
                            End If

                            Dim srcPt1, srcPt2, srcPt3, srcpt4 As New PointDouble
                            srcPt1 = BufAreaInfo(k).pt1
                            srcPt2 = SrcAreaInfo(0).pt1
                            Dim Ang1, Ang2, Ang3, Ang4 As Double
                            Dim Dis1, dis2, Dis3, dis4 As Double
                            Dis1 = ComponentMath.CalcDistance(BufAreaInfo(k).pt1, SrcAreaInfo(0).pt1)
                            Ang1 = ComponentMath.GetLineAngle(BufAreaInfo(k).pt1, SrcAreaInfo(0).pt1)
                            ' srcPt3 is the source edge's second point, moved by the distance
                            ' between the two first points along GetLineAngle(BufAreaInfo(k).pt1,
                            ' SrcAreaInfo(0).pt1). The rotation is the angle at intersection pt1
                            ' between obj's second point and srcPt3.
                            srcPt3 = GetExtendPt(SrcAreaInfo(0).pt2, Ang1, Dis1)

                            Dim secpt(1) As PointDouble, Tpt As New PointDouble
                            secpt(0) = BufAreaInfo(k).pt2
                            secpt(1) = srcPt3
                            Dim bandu As New Double
                            angle = GetTowLinesAngle(BufAreaInfo(k).pt2, srcPt3, pt1)
                            srcPt1 = BufAreaInfo(k).pt1
                            srcPt2 = SrcAreaInfo(0).pt1
                            Dis1 = ComponentMath.CalcDistance(srcPt1, srcPt2)
                            Ang1 = ComponentMath.GetLineAngle(srcPt2, srcPt1)
                            ' The insert point starts at the middle of Defaultobj's bounding box,
                            ' moves by the distance between the two first points along
                            ' GetLineAngle(srcPt2, srcPt1), and is then rotated by the angle about
                            ' the source edge's first point.
                            srcpt4 = GetExtendPt(New PointDouble(Defaultobj.DblMbr.XMin + (Defaultobj.DblMbr.XMax - Defaultobj.DblMbr.XMin) / 2, Defaultobj.DblMbr.YMin + (Defaultobj.DblMbr.YMax - Defaultobj.DblMbr.YMin) / 2), Ang1, Dis1)

                            ComponentMath.RotatePoint(srcpt4, angle, srcPt2)

                            insertpt = srcpt4

                            ' The returned angle is 360 minus the measured one, so 30 becomes 330.
                            angle = 360 - angle

                            Return True
                        End If
                    Else
                        Continue For

                    End If

                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next
        Return False


    End Function
    ' 判断两个角度是否相等，这一步主要是确定在正负360度的变换
    Public Shared Function IsSameAngle1(ByVal Angle1 As Double, ByVal Angle2 As Double) As Boolean
        ' Negative angles and angles over 360 are corrected by one turn only: −30 becomes 330 and
        ' 370 becomes 10, but 730 becomes 370.
        If Angle1 < 0 Then
            Angle1 = 360 + Angle1
        End If
        If Angle2 < 0 Then
            Angle2 = 360 + Angle2
        End If
        If Angle1 > 360 Then
            Angle1 = Angle1 - 360
        End If
        If Angle2 > 360 Then
            Angle2 = Angle2 - 360
        End If
        ' Equal within 2°, allowing for the wrap at 360: 359 and 0.5 differ by 358.5, which is
        ' over 358, so they match.
        If Math.Abs(Angle1 - Angle2) < 2 Or Math.Abs(Angle1 - Angle2) > 358 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 得图元的顺时针顺序点，相对cad显示区域
    ''' </summary>
    ''' <param name="areaObj"></param>
    ''' <param name="ps"></param>
    ''' <remarks></remarks>
    Public Sub GraphyTransOrderPs(ByVal areaObj As GraphicsBlock, ByRef ps As PointDouble())
        ' ps is Nothing for a null or unsupported graphic. Unions go through UnionTransOrderPs;
        ' polylines are handled here.
        ps = Nothing
        If areaObj Is Nothing Then
            Exit Sub
        ElseIf TypeOf areaObj Is UnionBlock Then
            UnionTransOrderPs(CType(areaObj, UnionBlock), ps)
        ElseIf TypeOf areaObj Is PolyLineBlock Then
            ' The polyline needs at least three points, since ps(2) is read.
            ps = (CType(areaObj, PolyLineBlock)).Ps


            Dim i As Integer
            Dim tpos As PointDouble
            tpos = New PointDouble
            ' 第一个点正方向10mm，从取第二个点10mm的两线交点
            GetLineLineIntOutPt(ps(0), 10, ps(2), 10, ps(1), tpos)

            ' GetLineLineIntOutPt builds a test point from the first three points with 10-unit
            ' offsets. If IsVisible returns True for it, the order is reversed and closed (A, B,
            ' C, D becomes A, D, C, B, A); otherwise the ring is only closed (A, B, C, D, A).
            ' Either way, the last point repeats the first.
            If IsVisible(areaObj, tpos) = True Then

                Dim tp(ps.Length) As PointDouble
                tp(0) = ps(0)
                For i = 1 To ps.Length - 1
                    tp(i) = ps(ps.Length - i)
                Next
                tp(tp.Length - 1) = tp(0)
                ps = tp
            Else
                ' ReDim Preserve makes a new, longer array for ps, so the polyline's own point
                ' array keeps its length.
                ReDim Preserve ps(ps.Length)

                ps(ps.Length - 1) = ps(0)
            End If

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Turns a union into its ordered vertex ring. The start is the vertex that piece 1 shares with
    ''' piece 2, and each later piece contributes its end away from the previous vertex: pieces AB,
    ''' BC, CD and DA give B, C, D, A, which is then oriented and closed as in GraphyTransOrderPs.
    ''' Pieces must chain end to end, and at least three are needed because ps(2) is read.
    ''' </summary>
    Private Sub UnionTransOrderPs(ByVal Union As CadLib.UnionBlock, ByRef ps() As CadLib.PointDouble)
        ps = Nothing

        If Union Is Nothing OrElse Union.data.Count = 0 Then
            Exit Sub
        End If
        Dim Obj As CadLib.GraphicsBlock = Nothing
        Dim LastBegPt As PointDouble
        LastBegPt = New PointDouble
        Dim LastEndPt As PointDouble
        LastEndPt = New PointDouble
        Dim CurBegPt As PointDouble
        CurBegPt = New PointDouble
        Dim CurEndPt As PointDouble
        CurEndPt = New PointDouble
        Dim FirstPt As PointDouble
        FirstPt = New PointDouble
        CType(Union.data.Item(1), GraphicsBlock).GetBegEndPoint(LastBegPt, LastEndPt)
        CType(Union.data.Item(2), GraphicsBlock).GetBegEndPoint(CurBegPt, CurEndPt)
        If IsSamePoint(LastBegPt, CurBegPt) = True Or IsSamePoint(LastBegPt, CurEndPt) = True Then
            FirstPt = LastBegPt
        Else
            FirstPt = LastEndPt
        End If
        ReDim ps(0)
        ps(0) = FirstPt
        Dim i As Integer
        Dim tpos As PointDouble

        ' For each piece, the end that is not the current vertex becomes the next vertex; a piece
        ' whose begin is not the current vertex is taken to end there.
        For i = 2 To Union.data.Count
            Obj = Union.data.Item(i)
            Obj.GetBegEndPoint(LastBegPt, LastEndPt)
            If IsSamePoint(LastBegPt, FirstPt) = True Then
                FirstPt = LastEndPt
            Else
                FirstPt = LastBegPt
            End If
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = FirstPt
        Next

        '   ps(0)正向10mm，再从ps(1)正向10mm ，相交交点
        tpos = New PointDouble
        GetLineLineIntOutPt(ps(0), 10, ps(2), 10, ps(1), tpos)

        If IsVisible(Union, tpos) = True Then

            Dim tp(ps.Length) As PointDouble
            tp(0) = ps(0)
            For i = 1 To ps.Length - 1
                tp(i) = ps(ps.Length - i)
            Next
            tp(tp.Length - 1) = tp(0)
            ps = tp
        Else
            ReDim Preserve ps(ps.Length)

            ps(ps.Length - 1) = ps(0)
        End If

    End Sub


    '自定义图形加 基线
    Protected Function GetJXObj(ByRef obj As GraphicsBlock, ByVal jxangle As Double) As GraphicsBlock
        ' Returns a new graphic with every point passed through GetJXPt against the line from the
        ' centre of obj's bounding box toward jxangle. Each union piece becomes a straight line
        ' between its transformed ends, so arcs come back as chords; types other than polylines
        ' and unions return Nothing.
        Dim Cenpt As PointDouble = GetOriginPtByMbr(obj.DblMbr)
        Dim ptt1 As PointDouble
        Dim NewObj As GraphicsBlock = Nothing

        ptt1 = GetExtendPt(Cenpt, jxangle, 100)
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim ps() As PointDouble = CType(obj, CadLib.PolyLineBlock).ps
            Dim i As Integer
            For i = 0 To ps.Length - 1
                ps(i) = GetJXPt(Cenpt, ptt1, ps(i))
            Next
            NewObj = ConstructGraphy(ps)

        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Dim Coll As New Collection

            Dim TArcObj(CType(obj, CadLib.UnionBlock).data.Count - 1) As CadLib.PolyLineBlock
            Dim j As Integer
            For j = 1 To CType(obj, CadLib.UnionBlock).data.Count

                Dim TObj As CadLib.GraphicsBlock = CType(obj, CadLib.UnionBlock).data.Item(j)
                Dim Beg As PointDouble = New PointDouble
                Dim tEnd As PointDouble = New PointDouble
                TObj.GetBegEndPoint(Beg, tEnd)

                Beg = GetJXPt(Cenpt, ptt1, Beg)
                tEnd = GetJXPt(Cenpt, ptt1, tEnd)
                TArcObj(j - 1) = ConstructGraphy(Beg, tEnd)
            Next

            NewObj = ConstructGraphy(TArcObj, Nothing)

        End If
        Return NewObj
    End Function

    ''' <summary>
    ''' 取距离
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalcDistance(ByVal pt1 As Autodesk.Revit.DB.XYZ, ByVal pt2 As Autodesk.Revit.DB.XYZ) As Double
        ' Revit XYZ coordinates are in feet, and 304.8 is the number of millimetres in a foot, so
        ' two points 1.0 apart return 304.8.
        Return pt1.DistanceTo(pt2) * 304.8
    End Function

End Class
