' BaseComponet is the abstract base for the component handlers that draw on a CAD canvas. It gives
' subclasses several kinds of help: overridable mouse and keyboard hooks that do nothing by
' default; helpers that build text, line, arc, ellipse and union blocks and append or replace them
' on a layer of CadObj; label placement math; layer setup driven by database tables; selection
' helpers; and copying of component rows between papers. A real layer number throughout is paper
' id * 100000 + layer number. CadObj, ReckonObj and ProjectPath must be set before use, and the
' code relies on the globals g_db and g_ProperParam. InitLayer treats an existing prj_layer_set
' row as "already initialised", so DeleteTempDrawing deletes that row before calling it again.
Imports CadLib
Imports Func
Imports System.Windows.Forms
Imports SqlDB
Public MustInherit Class BaseComponet
    '主要是用来删除工具栏的
    Public CadObj As CadCore
    Public Cad3D As Cad3DLib.Core3D
    Public Calc As Object
    '打开的工程目录
    Public ProjectPath As String
    '构件计算类，主要放在CadView的初始化事件里，作为全局变量
    Public ReckonObj As ReckonFormClass
    ''' <summary>
    ''' Scratch array of real layer numbers. Each Set*Visible method overwrites it with a new size
    ''' before passing it to LayerVisibleClass, so it only holds the layers of the most recent call.
    ''' </summary>
    Public CNOArry() As Integer
    ''' <summary>
    ''' Layer number of the first temporary layer. GetRealCNO combines it with a paper id, so for
    ''' paper 3 the real layer is 300099. DeleteTempDrawing, SetTempVisible and DrawColseLineArc1
    ''' use it.
    ''' </summary>
    Public Shared TCNO As Integer = 99
    ''' <summary>
    ''' Layer number of the second temporary layer, handled next to TCNO in DeleteTempDrawing and
    ''' SetTempVisible. Being Shared, a change here affects every handler instance.
    ''' </summary>
    Public Shared TFCNO As Integer = 98
    ''' <summary>
    ''' Threshold in GetCPTClassByFno: any layer number at or above it is handled by DXFEntity.
    ''' </summary>
    Public Shared CADFNO As Integer = 1100
    ''' <summary>
    ''' Default text height for every label helper here except the EditFont overload that takes
    ''' curfontSize. The placement routines measure the text at this size, so changing it also moves
    ''' the labels.
    ''' </summary>
    Private FontSize As Integer = 160
    ';;;;;;;提示信息 '
    Public Sub LoadTipMsg()
        ' Loads the sys_tipmsg table once into the shared tipmsgcol as a two-level Collection: row
        ' name maps to an inner Collection whose keys are the step values as strings and whose
        ' items are the messages. After the first call tipmsgcol is no longer Nothing, so later
        ' calls skip the query even if the table was empty.
        If tipmsgcol Is Nothing Then
            tipmsgcol = New Collection
            Dim dbsetView As DataSet = Nothing, sqlstr As String
            sqlstr = "select * from sys_tipmsg"
            g_db.SqlParameters.Clear()
            Call g_db.QueryInterfacePara(sqlstr, dbsetView, "")
            Dim i As Integer, col As Collection, name As String
            ' An empty table leaves tipmsgcol as an empty Collection, so SettipMsg will then fail
            ' on any name lookup.
            If dbsetView.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To dbsetView.Tables(0).Rows.Count - 1 Step 1
                name = CStr(dbsetView.Tables(0).Rows(i).Item("name"))
                If tipmsgcol.Contains(name) Then
                    col = tipmsgcol.Item(name)
                Else
                    col = New Collection
                    tipmsgcol.Add(col, name)
                End If
                ' The step column becomes the key. A name with two rows for the same step would
                ' make Collection.Add raise a duplicate-key error, so each (name, step) pair must
                ' be unique in the table.
                col.Add(CStr(dbsetView.Tables(0).Rows(i).Item("tipMsg")), CStr(dbsetView.Tables(0).Rows(i).Item("step")))
            Next
        End If
    End Sub
    Public Sub SettipMsg(ByVal name As String, ByVal stepCount As Integer, ByVal tiptype As TipType, ByVal tool As ToolInfo, ByVal cursor As CursorType, Optional ByVal fnos() As Integer = Nothing)
        ' Shows the prompt for one step of a drawing command and switches tool and cursor. The
        ' message goes to both the status bar and the tip panel. A step with no row gives an empty
        ' message rather than an error.
        LoadTipMsg()
        Dim col As Collection, msg As String = ""
        ' The name must exist in sys_tipmsg; Collection.Item raises an error for a missing key.
        col = tipmsgcol.Item(name)
        If col.Contains(CStr(stepCount)) Then
            msg = CStr(col.Item(CStr(stepCount)))
        End If
        CadObj.SetStatusTip(msg)
        CadObj.SetTipInfo(tiptype, msg, "")
        ' RepaintCadView is passed when only the prompt and cursor should change; every other tool
        ' value is activated on the given layers via SetTool.
        If tool <> ToolInfo.RepaintCadView Then
            CadObj.SetTool(tool, fnos, True)
        End If
        CadObj.SetCursor(cursor)
    End Sub
    '设置绘图无状态
    Private Sub SetNoneState()
        ' Returns the UI to the idle state: both combo boxes are enabled again, the status text is
        ' cleared and ReckonObj leaves component mode.
        g_ProperParam.ComboType.Enabled = True
        g_ProperParam.ComboClass.Enabled = True
        CadObj.SetStatusTip("")
        Call SetPub_cpt_type()
        Call Setpub_cpt_class()
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub
    '设置当前的pub_cpt_type
    Private Sub SetPub_cpt_type()
    End Sub
    '设置当前的pub_cpt_class
    Private Sub Setpub_cpt_class()
    End Sub
    ''' <summary>
    ''' Base deletion reports success without touching anything; handlers that own database rows
    ''' override it.
    ''' </summary>
    Public Overridable Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return True
    End Function
    Public Overridable Sub Init()
    End Sub
    Public Overridable Sub Leave()

    End Sub
    '在除了录轴网的时候会改变高度输入状态的时候process调用 
    Public Overridable Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    Public Overridable Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    '在某个模块中重写此方法
    Public Overridable Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    Public Overridable Sub MouseMove(ByVal p As Point)

    End Sub
    ''' <summary>
    ''' Default key handling treats any key as a cancel: it re-enables the type and class combos,
    ''' clears the prompt and sets ReckonObj back to ComponentType.None. Overrides that want to keep
    ''' this behaviour must call it themselves.
    ''' </summary>
    Public Overridable Sub KeyPress(ByVal key As Integer)
        g_ProperParam.ComboType.Enabled = True
        g_ProperParam.ComboClass.Enabled = True
        CadObj.SetStatusTip("")
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub
    Public Overridable Sub MouseDown(ByVal p As Point)
    End Sub
    Public Overridable Sub MouseUp(ByVal p As Point)
    End Sub
    Public Overridable Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
    End Sub
    Public Overridable Sub ReDraw(ByVal CadObj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
    End Sub
    Public Overridable Sub GetCNO()

    End Sub
    Public Overridable Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)


    End Sub
    Public Sub CopyCom(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal ClassName As String, ByRef OldTypes() As Integer, ByRef NewTypes() As Integer)
        Dim dbset As DataSet = Nothing
        Dim sqlstr As String = ""
        Dim i As Integer, k As Integer
        ' First step of CopyCom: collect the target paper's instance ids of the given class,
        ' joining through pub_cpt_item to pub_cpt_class by type name, so that they can be removed
        ' before the copy.
        sqlstr = "select a.id  from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mPaperId)
        g_db.SqlParameters.Add(ClassName)
        If g_db.QueryInterfacePara(sqlstr, dbset, "复制楼层构件出错！") = False Then
            dbset.Dispose()
            dbset = Nothing
            Exit Sub
        End If
        ' Each target instance is deleted together with its property rows. The results of these
        ' deletes are not checked, so the copy goes on even if one of them fails.
        For i = 0 To dbset.Tables(0).Rows.Count - 1 Step 1
            sqlstr = "delete from ins_cpt_item  where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(dbset.Tables(0).Rows(i).Item("id")))
            g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            sqlstr = "delete from ins_cpt_item_property where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(dbset.Tables(0).Rows(i).Item("id")))
            g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
        Next

        ' Second query: read the source paper's instances of the same class. Both pub_id and
        ' orderid are carried over unchanged to the copies.
        sqlstr = "select a.id,a.pub_id,a.orderid from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(yPaperId)
        g_db.SqlParameters.Add(ClassName)
        If g_db.QueryInterfacePara(sqlstr, dbset, "复制楼层构件出错!") = False Then
            dbset.Dispose()
            dbset = Nothing
            Exit Sub
        End If
        If dbset.Tables(0).Rows.Count = 0 Then
            dbset.Dispose()
            dbset = Nothing
            Exit Sub
        End If
        Dim dbset1 As DataSet
        For i = 0 To dbset.Tables(0).Rows.Count - 1 Step 1
            ' Each copy gets a fresh id from GetNextins_cpt_item. The insert uses positional
            ' values (id, paper, pub_id, orderid), so it depends on that column order in
            ' ins_cpt_item.
            Dim id As Integer = GetNextins_cpt_item()
            sqlstr = "insert into ins_cpt_item values (?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(mPaperId)
            g_db.SqlParameters.Add(dbset.Tables(0).Rows(i).Item("pub_id"))
            g_db.SqlParameters.Add(dbset.Tables(0).Rows(i).Item("orderid"))
            If g_db.ExecSQLPara(sqlstr, True, "复制楼层构件出错！", CommandType.Text) = False Then Exit Sub
            ' OldTypes and NewTypes grow together as parallel arrays mapping source instance id to
            ' new instance id, appended after whatever the caller passed in. Both must start as
            ' Nothing or with equal lengths. If an insert fails, the method returns with the
            ' mapping filled only up to that row.
            If OldTypes Is Nothing Then
                ReDim OldTypes(0)
                ReDim NewTypes(0)
            Else
                ReDim Preserve OldTypes(OldTypes.Length)
                ReDim Preserve NewTypes(NewTypes.Length)
            End If
            OldTypes(OldTypes.Length - 1) = CInt(dbset.Tables(0).Rows(i).Item("id"))
            NewTypes(NewTypes.Length - 1) = id

            dbset1 = Nothing
            sqlstr = "select * from ins_cpt_item_property where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(dbset.Tables(0).Rows(i).Item("id")))
            If g_db.QueryInterfacePara(sqlstr, dbset1, "复制楼层构件属性出错！") = False Then
                dbset1.Dispose()
                dbset1 = Nothing
                Exit Sub
            End If
            If dbset.Tables(0).Rows.Count = 0 Then
                dbset1.Dispose()
                dbset1 = Nothing
                Continue For
            End If
            ' Copies every property row of the source instance under the new instance id, giving
            ' each row its own id from GetNextIns_cpt_item_propertyid.
            For k = 0 To dbset1.Tables(0).Rows.Count - 1 Step 1
                Dim id1 As Integer = GetNextIns_cpt_item_propertyid()
                sqlstr = "insert into ins_cpt_item_property values (?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(id)
                g_db.SqlParameters.Add(id1)
                g_db.SqlParameters.Add(dbset1.Tables(0).Rows(k).Item("name"))
                g_db.SqlParameters.Add(dbset1.Tables(0).Rows(k).Item("value"))
                g_db.ExecSQLPara(sqlstr, True, "复制构件楼层属性出错", CommandType.Text)
            Next
            dbset1.Dispose()
            dbset1 = Nothing
        Next
    End Sub
    '画名称
    Public Sub FontPC(ByVal fno As Integer, ByRef Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pencode As Integer)
        ' Text placed with zero extra offset, so the label sits half its measured height away from
        ' the line through pt1 and pt2.
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        obj.PenCode = pencode
        CalcLabPos(obj, pt1, pt2, 0)
        CadObj.AppendObject(fno, obj, Rec)
    End Sub

    Public Sub AddFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal pencode As Integer = 0)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.PenCode = pencode
        ' Same as FontPC but with a pen-code default of 0 and an extra 200 units of offset from
        ' the line.
        CalcLabPos(obj, pt1, pt2, 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    '加文字
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt As PointDouble, ByVal Angle As Integer, ByVal penCode As Integer)
        ' Places the caption at an exact point and angle with no measuring or offset. This is the
        ' only text helper here that leaves placement entirely to the caller.
        Dim TextObj As New TextObjectBlock
        TextObj.PenCode = penCode
        TextObj.TextSize = FontSize
        TextObj.TextStr = rec.caption
        TextObj.Angle = Angle
        TextObj.X = pt.X
        TextObj.Y = pt.Y
        Cadobj.AppendObject(fno, TextObj, rec)
    End Sub

    Public Sub AddPosFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' Offsets the label along the caller's Angle rather than perpendicular to the line, via
        ' CalcLabPos1, with 200 units of clearance.
        CalcLabPos1(obj, pt1, pt2, Angle, 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    '添加名称
    Public Sub AddLineFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        ' The offset is width + 200, so for a line drawn with width 240 the label clears it by 440
        ' units plus half the text height.
        CalcLabPos(obj, pt1, pt2, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '添加名称
    Public Sub AddLineDownFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        ' Places the label on the lower side of the line through CalcLabDownPos. Only width is
        ' used as the offset here, without the extra 200 added in AddLineFont.
        CalcLabDownPos(obj, pt1, pt2, width)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '圆弧文字
    Public Sub AddArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.PenCode = pencode
        ' Labels the arc at its angular midpoint, pushed radially outward by width + 200 plus half
        ' the text height.
        CalcArcLabPos(obj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    Public Sub AddArcDownFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.PenCode = pencode
        ' Arc label variant that uses CalcArcLabDowPos, which shifts the text half its width the
        ' opposite way along the tangent.
        CalcArcLabDowPos(obj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '添加名称
    Public Sub AddArcFontPC(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' The arc label gets no extra offset and keeps the default pen code; the 120 argument
        ' fills CalcArcLabPos's FontSize parameter.
        CalcArcLabPos(obj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '添加弧
    '=================================================
    '添加圆弧。
    '=================================================
    Public Sub AddArc(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pencode As Integer)
        Dim obj As New ArcBlock
        obj.PenCode = pencode
        ' Arc blocks store their angles mirrored: the caller's span 30..90 is stored as StartAng
        ' 270, EndAng 330. Readers in this class undo it with 360 - EndAng and 360 - StartAng, so
        ' every writer must use the same conversion.
        obj.StartAng = 360 - EndAngle
        obj.EndAng = 360 - StartAngle
        ' The arc is defined by the square around its circle: centre (100,100) with r 50 gives the
        ' box 50..150 on both axes.
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '=================================================
    '增加一直线图元。
    '=================================================
    Public Sub AddLine(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal Pencode As Integer = 0)
        Dim pxy(1) As PointDouble
        Dim obj As New PolyLineBlock
        obj.PenCode = Pencode
        ' obj.ps refers to the same array as pxy, so filling pxy afterwards still gives the block
        ' both points. The block is appended to the field CadObj, not to a passed canvas.
        obj.ps = pxy
        pxy(0) = pt1
        pxy(1) = pt2
        CadObj.AppendObject(fno, obj, rec)
    End Sub
    '=================================================
    '添加线。
    '=================================================
    Public Sub AddLines(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble)
        ' A Nothing point array adds nothing, and no error is raised.
        If Ps Is Nothing Then Exit Sub
        Dim obj As New PolyLineBlock
        obj.ps = Ps
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    Public Sub AddLines(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble, ByVal PenCode As Integer, Optional ByVal PatternCode As Integer = 0)
        If Ps Is Nothing Then Exit Sub
        Dim obj As New PolyLineBlock
        obj.PenCode = PenCode
        obj.PatternCode = PatternCode
        obj.ps = Ps
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    '=================================================
    '添加椭圆。
    '=================================================
    Public Sub AddElliPs(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double)
        ' An EllipseBlock with a square bounding box, i.e. a circle of radius r around pt.
        Dim obj As New EllipseBlock
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, obj, rec)
    End Sub
    Public Sub AddElliPs(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim obj As New EllipseBlock
        obj.PatternCode = PatternCode
        obj.PenCode = pencode
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, obj, rec)
    End Sub
    Public Sub EditPenCode(ByVal fno As Integer, ByVal fid As Integer, ByVal pencode As Integer)
        ' Changes the pen of an existing graphic in place, without rebuilding it.
        CadObj.SetGraphyColor(fno, fid, pencode)
    End Sub
    '=================================================
    '添加封闭多边形。
    '=================================================
    Public Sub AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' Builds one closed outline from separate pieces: all line blocks are added first, then
        ' all arcs, so the union's data order is lines then arcs regardless of how they connect.
        Dim obj As New UnionBlock
        Dim i As Integer, k As Integer
        obj.PenCode = pencode
        obj.PatternCode = PatternCode
        If Not LineObj Is Nothing Then
            For i = 0 To LineObj.Length - 1
                obj.data.Add(LineObj(i))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For k = 0 To ArcObj.Length - 1
                obj.data.Add(ArcObj(k))
            Next
        End If
        Cadobj.AppendObject(fno, obj, rec)
    End Sub
    Public Function AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Objs As Collection) As UnionBlock
        Dim _union As New UnionBlock
        ' The union takes the caller's Collection itself as its data, so later changes to that
        ' Collection show up in the block. With Nothing or an empty Collection, nothing is
        ' appended but an empty union is still returned.
        If Not Objs Is Nothing Then
            If Objs.Count > 0 Then
                _union.data = Objs
                Cadobj.AppendObject(fno, _union, rec)
            End If
        End If
        Return _union
    End Function
    Public Function AddUnion(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Objs As Collection, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0) As UnionBlock
        ' Same as the overload above, with pen and fill pattern set before appending.
        Dim _union As New UnionBlock
        _union.PenCode = pencode
        _union.PatternCode = PatternCode
        If Not Objs Is Nothing Then
            If Objs.Count > 0 Then
                _union.data = Objs
                Cadobj.AppendObject(fno, _union, rec)
            End If
        End If
        Return _union
    End Function
    Public Function ArcObj(ByVal Origin As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As ArcBlock
        Dim obj As New ArcBlock
        ' Builds an arc block with the same mirrored angles and bounding square as AddArc, but
        ' returns it without adding it to a layer; it is meant as a piece for AddUnion or
        ' EditUnion.
        obj.StartAng = 360 - EndAngle
        obj.EndAng = 360 - StartAngle
        obj.DblMbr.XMin = Origin.X - Radius
        obj.DblMbr.YMin = Origin.Y - Radius
        obj.DblMbr.XMax = Origin.X + Radius
        obj.DblMbr.YMax = Origin.Y + Radius
        Return obj
    End Function
    Public Function LineObj(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PolyLineBlock
        Dim obj As New PolyLineBlock
        ' Builds a fresh two-point line block, not attached to any layer.
        obj.ps = New PointDouble(1) {}
        obj.ps(0) = pt1
        obj.ps(1) = pt2
        Return obj
    End Function
    Public Function LineObj(ByVal ps() As PointDouble) As PolyLineBlock
        Dim obj As New PolyLineBlock
        ' The ReDim allocation is replaced by the next line, so the block ends up sharing the
        ' caller's array rather than holding a copy.
        ReDim obj.ps(ps.Length - 1)
        obj.ps = ps
        Return obj
    End Function
    '修改名称
    '当Type<>0  修改
    Public Sub EditFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal caption As String)
        ' Rebuilds the record from scratch (type, fid, caption) and replaces object fid on layer
        ' fno with a label 200 units off the line. The record's other fields start at their
        ' defaults, as set by New GraphyRec.
        Dim Rec As New GraphyRec
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        Rec.type = Type
        Rec.fid = fid
        Rec.caption = caption
        obj.TextStr = caption
        CalcLabPos(obj, pt1, pt2, 200)
        CadObj.EditObject(fno, fid, obj, Rec)
    End Sub

    '修改名称 2
    Public Sub EditFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal labObj As GraphicsBlock)
        ' Replaces the graphic with a block the caller has already built, keyed by rec.fid.
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    '暖气片修改文字
    Public Sub EditFontpc(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        ' Edit counterpart of FontPC: zero extra offset and the record's own caption.
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        CalcLabPos(obj, pt1, pt2, 0)
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' Edit counterpart of arc labelling with a fixed 200-unit offset.
        CalcArcLabPos(obj, Ori, Radius, StartAngle, EndAngle, FontSize, 200)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub
    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal Width As Integer)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' Edit counterpart of AddArcFont: the offset is Width + 200.
        CalcArcLabPos(obj, Ori, Radius, StartAngle, EndAngle, FontSize, Width + 200)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub
    '圆弧类文字
    Public Sub EditArcFontPC(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ori As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' Edit counterpart of AddArcFontPC.
        CalcArcLabPos(obj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub
    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim obj As New TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        ' Edit counterpart of AddFont with the 200-unit offset.
        CalcLabPos(obj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub
    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal curfontSize As Integer)
        Dim obj As New TextObjectBlock
        ' Unlike the other text helpers, the size comes from the caller, and CalcLabPos measures
        ' the text at that size.
        obj.TextSize = curfontSize
        obj.TextStr = Rec.caption
        CalcLabPos(obj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub
    Public Sub EditLineFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer)
        Dim obj As New TextObjectBlock
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        ' Edit counterpart of AddLineFont, with width + 200 offset and no pen code.
        CalcLabPos(obj, pt1, pt2, width + 200)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub
    Public Sub EditLines(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal Ps() As PointDouble)
        Dim obj As New PolyLineBlock
        ' Replaces the graphic with a polyline that shares the caller's point array.
        obj.ps = Ps
        Cadobj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Sub EditArc(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt As PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        Dim obj As New ArcBlock
        ' Uses the same mirrored-angle storage as AddArc, so an edited arc reads back identically.
        obj.StartAng = 360 - EndAng
        obj.EndAng = 360 - StartAng
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Sub EditLine(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal CadObj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim pxy(1) As PointDouble
        Dim obj As New PolyLineBlock
        ' Filled after assignment, which works because obj.ps and pxy are the same array.
        obj.ps = pxy
        pxy(0) = pt1
        pxy(1) = pt2
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Sub EditEllips(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt As PointDouble, ByVal r As Double)
        Dim obj As New EllipseBlock
        ' Replaces the graphic with a circle of radius r about pt.
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        Cadobj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Function GetLabPt(ByVal poleps() As PointDouble) As PointDouble
        ' Returns the point with the largest Y; on ties the first one wins, because the test is
        ' strict. For (0,5),(3,9),(7,9) the result is (3,9). Nothing gives a default-constructed
        ' point.
        Dim pt As New PointDouble
        Dim i As Integer
        If Not poleps Is Nothing Then
            pt = poleps(0)
            For i = 1 To poleps.Length - 1 Step 1
                If pt.Y < poleps(i).Y Then pt = poleps(i)
            Next
        End If
        Return pt
    End Function

    Public Function GetLabPt(ByVal unionObj As UnionBlock) As PointDouble
        Dim ps() As PointDouble = Nothing
        ' Flattens the union's pieces into points with LayerObjectClass.UnionTransPs, then applies
        ' the same largest-Y rule.
        LayerObjectClass.UnionTransPs(unionObj, ps)
        Return GetLabPt(ps)
    End Function

    Public Function GetLabPt(ByVal poleps() As Point) As Point
        ' Screen-point version of the same largest-Y search.
        Dim pt As New Point
        Dim i As Integer
        If Not poleps Is Nothing Then
            pt = poleps(0)
            For i = 1 To poleps.Length - 1 Step 1
                If pt.Y < poleps(i).Y Then pt = poleps(i)
            Next
        End If
        Return pt
    End Function

    '修改 封闭多边形
    Public Sub EditUnion(ByVal fno As Integer, ByVal Rec As GraphyRec, ByVal Cadobj As CadCore, ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock)
        ' Rebuilds the outline in the same order as AddUnion (lines, then arcs) and replaces
        ' object Rec.fid. Pen and pattern stay at their defaults.
        Dim _union As New UnionBlock
        Dim i As Integer, k As Integer
        If Not LineObj Is Nothing Then
            For i = 0 To LineObj.Length - 1
                _union.data.Add(LineObj(i))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For k = 0 To ArcObj.Length - 1
                _union.data.Add(ArcObj(k))
            Next
        End If
        Cadobj.EditObject(fno, Rec.fid, _union, Rec)
    End Sub
    '修改构件
    Public Sub EditGraphy(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal rec As GraphyRec)
        ' Thin pass-through so subclasses can replace a prepared block without naming CadObj.
        CadObj.EditObject(fno, fid, Graphy, rec)
    End Sub
    Public Sub AddGraphy(ByVal graphy As GraphicsBlock, ByVal fno As Integer, ByVal rec As GraphyRec)
        ' Appends to the instance's own canvas.
        CadObj.AppendObject(fno, graphy, rec)
    End Sub
    Public Shared Sub AddGraphy(ByVal CadObj As CadCore, ByVal graphy As GraphicsBlock, ByVal fno As Integer, ByVal rec As GraphyRec)
        ' Shared variant for callers that have a canvas but no handler instance.
        CadObj.AppendObject(fno, graphy, rec)
    End Sub
    '更新pri_laye_set中值
    Private Sub UpdataPrj_Layer_set(ByVal papperid As Integer)
        Dim sqlstr As String = ""
        ' Removes the bookkeeping rows for the layer name literal below, in both the 2D and 3D set
        ' tables. InitLayer checks prj_layer_set to decide whether the layers already exist, so
        ' this is what lets it recreate them.
        sqlstr = "delete  from prj_layer_set where paperid=? and layername='临时图层'"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(papperid)
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
        sqlstr = "delete  from prj_layer3D_set where paperid=? and layername='临时图层'"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(papperid)
        g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
    End Sub
    '删除临时图元---需要重新生成临时图层
    Public Sub DeleteTempDrawing()
        ' Holding CadObj.threadLock keeps the two layer deletions and the table cleanup from
        ' interleaving with any other code that locks the same object. An exception is shown in a
        ' message box and the method still goes on to InitLayer.
        SyncLock (CadObj.threadLock)
            Try
                ' The layer numbers come from g_ProperParam.PaperId, while the table cleanup and
                ' InitLayer use CadObj.CurPaper, so both must refer to the same paper.
                Dim i As Integer = GetRealCNO(BaseComponet.TCNO)
                CadObj.DelLayer(i, True)
                i = GetRealCNO(BaseComponet.TFCNO)
                CadObj.DelLayer(i, True)
                UpdataPrj_Layer_set(CadObj.CurPaper)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End SyncLock
        ' Runs outside the lock. Because the set rows were just deleted, InitLayer's early exit
        ' does not fire and the temp layers are created again empty.
        Me.InitLayer("临时图层")
    End Sub
    Public Sub DeleteTempDrawing(ByVal paperid As Integer)
        SyncLock (CadObj.threadLock)
            Try
                ' Same sequence for an explicit paper: all three steps use paperid, and the
                ' two-argument InitLayer always opens .DAM files.
                Dim i As Integer = GetRealCNO(paperid, BaseComponet.TCNO)
                CadObj.DelLayer(i, True)
                i = GetRealCNO(paperid, BaseComponet.TFCNO)
                CadObj.DelLayer(i, True)
                UpdataPrj_Layer_set(paperid)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End SyncLock
        InitLayer("临时图层", paperid)
    End Sub
    Public Sub CalcLabPos2(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim TextWidth As Double
        Dim TextHight As Double
        Dim MidPt As PointDouble
        '计算字符串的宽度
        Dim cursize As New SizeF
        Dim bounds As RectangleF
        Dim path As Drawing2D.GraphicsPath
        cursize = New SizeF
        path = New Drawing2D.GraphicsPath
        ' The text width and height are the bounds of an italic Arial glyph path at TextSize,
        ' measured in path units rather than through a Graphics device.
        path.AddString(obj.TextStr, New FontFamily("arial"), CInt(FontStyle.Italic), obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        bounds = path.GetBounds()
        cursize.Width = bounds.Width
        cursize.Height = bounds.Height
        TextWidth = cursize.Width
        TextHight = cursize.Height / 2 + Hight
        Dim TextAngle As Double = 0
        '计算其角度
        TextAngle = GetLineAngle(pt1, pt2)
        obj.Angle = TextAngle
        If obj.Angle >= 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If
        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        '计算其注记位置
        Dim otherangle As Double
        '计算文字的中心点位置
        MidPt.X = (pt1.X + pt2.X) / 2
        MidPt.Y = (pt1.Y + pt2.Y) / 2
        TextAngle += 90
        If TextAngle >= 360 Then TextAngle -= 360
        If TextAngle > 180 Then TextAngle -= 180
        If TextAngle = 0 Then TextAngle = 180
        '计算一个角度
        otherangle = Math.Atan(TextWidth / 2 / TextHight) / (2 * Math.PI) * 360
        Dim pt As PointDouble
        ' Moves out from the midpoint by TextHight along TextAngle, then a further half text width
        ' at right angles to that.
        pt = GetExtendPt(MidPt, TextAngle, TextHight)
        pt = GetExtendPt(pt, TextAngle + 90, TextWidth / 2)
        obj.X = pt.X
        obj.Y = pt.Y
    End Sub
    Public Sub CalcLabPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim TextWidth As Double
        Dim TextHight As Double
        Dim MidPt As PointDouble

        '计算字符串的宽度
        Dim path As Drawing2D.GraphicsPath
        path = New Drawing2D.GraphicsPath
        Dim bounds As RectangleF
        Dim cursize As New SizeF
        cursize = New SizeF
        Using family As New FontFamily("arial")
            ' Measures the caption as an italic Arial glyph path at TextSize. The FontFamily is
            ' disposed by Using, and the path right after its bounds are read.
            path.AddString(obj.TextStr, family, CInt(FontStyle.Italic), obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        End Using
        bounds = path.GetBounds()
        path.Dispose()
        cursize.Width = bounds.Width
        cursize.Height = bounds.Height
        TextWidth = cursize.Width
        ' Offset from the line is half the glyph height plus Hight; with glyph height 120 and
        ' Hight 200 the label centre sits 260 units away.
        TextHight = cursize.Height / 2 + Hight
        Dim TextAngle As Double = 0
        '计算其角度
        obj.Angle = GetLineAngle(pt1, pt2)
        ' A full turn is treated as 0 so that it folds like a horizontal line. TextAngle keeps the
        ' unfolded line angle for the offset direction.
        If obj.Angle = 360 Then obj.Angle = 0
        TextAngle = obj.Angle
        ' Folding keeps text upright. A line at 200 degrees becomes 20 and then -20. A line at 120
        ' stays 120 and then becomes 60.
        If obj.Angle >= 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If

        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        '计算文字的中心点位置
        TextAngle += 90

        ' The normal to the line is line angle + 90, brought into 0..180 so that the label lands
        ' on the upper side. Line angle 200 gives 290, which becomes 110.
        If TextAngle > 360 Then
            TextAngle -= 360
        ElseIf TextAngle > 180 Then
            TextAngle -= 180
        End If

        Dim Angle As Double
        Angle = TextAngle * Math.PI / 180
        MidPt.X = (pt1.X + pt2.X) / 2
        MidPt.Y = (pt1.Y + pt2.Y) / 2
        ' Abs on the sine keeps the Y offset upward for every normal, so the label is above the
        ' line. For a horizontal line (normal 90) from (0,0) to (1000,0), MidPt becomes (500,
        ' TextHight).
        MidPt.X = MidPt.X + TextHight * System.Math.Cos(Angle)
        MidPt.Y = MidPt.Y + Math.Abs(TextHight * System.Math.Sin(Angle))

        ' Starts the text half its width left of the offset centre; in the horizontal example X is
        ' 500 - width/2.
        obj.X = MidPt.X - TextWidth / 2
        obj.Y = MidPt.Y

        Dim roatatPt As New PointDouble(obj.X, obj.Y)
        ' Turns the start point about the label centre by the normal minus 90. For a horizontal
        ' line that is 0 and the point stays where it is.
        RotatePoint(roatatPt, TextAngle - 90, MidPt)
        obj.X = roatatPt.X
        obj.Y = roatatPt.Y
    End Sub
    Public Sub CalcLabDownPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim TextWidth As Double
        Dim TextHight As Double
        Dim MidPt As PointDouble

        '计算字符串的宽度
        Dim path As Drawing2D.GraphicsPath
        path = New Drawing2D.GraphicsPath
        Dim bounds As RectangleF
        Dim cursize As New SizeF
        cursize = New SizeF
        path.AddString(obj.TextStr, New FontFamily("arial"), CInt(FontStyle.Italic), obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        bounds = path.GetBounds()
        cursize.Width = bounds.Width
        cursize.Height = bounds.Height
        TextWidth = cursize.Width
        TextHight = cursize.Height / 2 + Hight
        Dim TextAngle As Double = 0
        '计算其角度
        obj.Angle = GetLineAngle(pt1, pt2)
        If obj.Angle = 360 Then obj.Angle = 0
        TextAngle = obj.Angle
        If obj.Angle >= 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If

        If obj.Angle <= 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        '计算文字的中心点位置
        TextAngle -= 90
        ' Here the normal is line angle - 90, pushed into 180..360. A horizontal line gives -90,
        ' which becomes 270, so the label goes below. A line at 100 degrees gives 10, which
        ' becomes 190.
        If TextAngle <= 0 Then
            TextAngle += 360
        ElseIf TextAngle < 180 Then
            TextAngle += 180
        End If

        Dim Angle As Double
        Angle = TextAngle * Math.PI / 180
        MidPt.X = (pt1.X + pt2.X) / 2
        MidPt.Y = (pt1.Y + pt2.Y) / 2
        MidPt.X = MidPt.X + TextHight * System.Math.Cos(Angle)
        ' Subtracting the absolute sine term always moves the label downward; for the horizontal
        ' case MidPt becomes (500, -TextHight).
        MidPt.Y = MidPt.Y - Math.Abs(TextHight * System.Math.Sin(Angle))

        obj.X = MidPt.X - TextWidth / 2
        obj.Y = MidPt.Y

        Dim roatatPt As New PointDouble(obj.X, obj.Y)
        RotatePoint(roatatPt, TextAngle - 90, MidPt)
        obj.X = roatatPt.X
        obj.Y = roatatPt.Y
    End Sub
    '将文字沿着角度旋转放在某个点
    Public Sub CalcLabPos1(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        ' Folds the line angle into an upright text angle. Unlike CalcLabPos the limits are
        ' strict, so exactly 180 is left as is and exactly 90 becomes 180 - 90.
        obj.Angle = GetLineAngle(pt1, pt2)
        '如果角度大于180 度小于360
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If
        '0度 到90度
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        Dim font As New Font("arial", obj.TextSize)
        Dim TextWidth As Double
        Dim TextHight As Double
        Dim cursize As New SizeF
        ' Measures with MeasureString on the canvas's Graphics, so the size depends on that
        ' device, unlike the glyph-path measuring in CalcLabPos.
        cursize = CadObj.g.g.MeasureString(obj.TextStr, font)
        font.Dispose()
        TextWidth = cursize.Width
        TextHight = cursize.Height / 2 + Hight
        Dim MidPoint As PointDouble
        ' The midpoint is rounded to whole units before offsetting.
        MidPoint.X = CInt((pt1.X + pt2.X) / 2)
        MidPoint.Y = CInt((pt1.Y + pt2.Y) / 2)
        '得到注记位置，
        MidPoint = GetExtendPt(MidPoint, Angle, TextHight)
        '并得到沿着旋转之后角度
        If Angle > 360 Then Angle -= 360
        ' The text is centred by moving half its width at right angles to Angle: Angle 45 moves
        ' along 135, Angle 270 along 180.
        If Angle > 180 Then
            Angle -= 90
        Else
            Angle += 90
        End If
        '计算中点位置
        MidPoint = GetExtendPt(MidPoint, Angle, CInt(TextWidth / 2))
        ' The resulting point is stored as the text anchor.
        obj.X = MidPoint.X
        obj.Y = MidPoint.Y
    End Sub
    Public Sub CalcLabDownPos1(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        ' Mirror of CalcLabPos1: identical steps except that the half-width shift runs the
        ' opposite way along the perpendicular.
        obj.Angle = GetLineAngle(pt1, pt2)
        '如果角度大于180 度小于360
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If
        '0度 到90度
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        Dim font As New Font("arial", obj.TextSize)
        Dim TextWidth As Double
        Dim TextHight As Double
        Dim cursize As New SizeF
        cursize = CadObj.g.g.MeasureString(obj.TextStr, font)
        TextWidth = cursize.Width
        TextHight = cursize.Height / 2 + Hight
        Dim MidPoint As PointDouble
        MidPoint.X = CInt((pt1.X + pt2.X) / 2)
        MidPoint.Y = CInt((pt1.Y + pt2.Y) / 2)
        '得到注记位置，
        MidPoint = GetExtendPt(MidPoint, Angle, TextHight)
        '并得到沿着旋转之后角度
        If Angle > 360 Then Angle -= 360
        If Angle > 180 Then
            Angle -= 90
        Else
            Angle += 90
        End If
        '计算中点位置
        MidPoint = GetExtendPt(MidPoint, Angle, -CInt(TextWidth / 2))
        obj.X = MidPoint.X
        obj.Y = MidPoint.Y
    End Sub
    Public Sub CalcArcLabPos(ByRef obj As TextObjectBlock, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)
        Dim AvgAngle As Double
        Dim TangentSlope As Double
        Dim midPt As PointDouble
        Dim pt1, pt2 As PointDouble
        ' Uses the arc's angular midpoint: span 0..90 gives 45, and midPt is Radius out from the
        ' centre at 45 degrees.
        AvgAngle = (StartAngle + EndAngle) / 2
        midPt = GetExtendPt(OriginPt, AvgAngle, Radius)
        TangentSlope = ComponentMath.GetTangentSlope(midPt, OriginPt, Radius, StartAngle, EndAngle)
        ' Builds a 2000-unit chord through midPt along the tangent, so that the line-based
        ' placement can fold the text angle to the arc's direction at that point.
        pt1 = GetExtendPt(midPt, TangentSlope + 180, 1000)
        pt2 = GetExtendPt(midPt, TangentSlope, 1000)
        ' Passing the radial angle AvgAngle as the offset direction pushes the label outward from
        ' the centre, since midPt already lies along that angle.
        CalcLabPos1(obj, pt1, pt2, CInt(AvgAngle), Hight)
    End Sub
    Public Sub CalcArcLabDowPos(ByRef obj As TextObjectBlock, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)
        Dim AvgAngle As Double
        Dim TangentSlope As Double
        Dim midPt As PointDouble
        Dim pt1, pt2 As PointDouble
        ' Same midpoint and tangent chord as CalcArcLabPos, placed with CalcLabDownPos1.
        AvgAngle = (StartAngle + EndAngle) / 2
        midPt = GetExtendPt(OriginPt, AvgAngle, Radius)
        TangentSlope = ComponentMath.GetTangentSlope(midPt, OriginPt, Radius, StartAngle, EndAngle)
        pt1 = GetExtendPt(midPt, TangentSlope + 180, 1000)
        pt2 = GetExtendPt(midPt, TangentSlope, 1000)
        CalcLabDownPos1(obj, pt1, pt2, CInt(AvgAngle), Hight)
    End Sub
    Public Sub GetFidsByType(ByVal cno As Integer, ByVal CadObj As CadCore, ByVal type As Integer, ByRef fids() As Integer)
        ' Collects, in layer order, the fids on layer cno whose record type equals type. fids
        ' comes back Nothing when the layer is empty or nothing matches. One GraphyRec is reused
        ' for every lookup.
        fids = Nothing
        Dim i As Integer
        Dim rec As New GraphyRec, AllFids() As Integer = Nothing
        CadObj.GetAllObjs(cno, AllFids)
        If AllFids Is Nothing Then Exit Sub
        If AllFids.Length < 1 Then Exit Sub
        For i = 0 To AllFids.Length - 1 Step 1
            CadObj.GetRecByfid(cno, AllFids(i), rec)
            If rec.type = type Then
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = AllFids(i)
            End If
        Next
    End Sub
    Public Sub CreateLayer(ByVal fnos() As Integer)
        ' Creates a file and adds a .DAM layer for each number as given (no paper offset). It
        ' stops at the first failure, leaving the layers already added in place.
        If fnos Is Nothing Then Exit Sub
        Dim fno As Integer
        Dim layerInfo As New GLayer
        For Each fno In fnos
            CadObj.CreateLayerFile(ProjectPath, fno)
            If Not CadObj.AddLayer(ProjectPath & fno & ".DAM", fno, fno, -1) Then
                MsgBox("增加图层不成功!", MsgBoxStyle.Information)
                Exit Sub
            End If
        Next
    End Sub
    Public Sub InitLayer(ByVal LayerName As String)
        Dim dbset As DataSet = Nothing
        Dim dbset1 As DataSet = Nothing
        Dim dbset2 As DataSet = Nothing
        Dim fno As Integer, layer As GLayer
        Dim rowdb As DataRow
        ' Skips all work if prj_layer_set already has a row for this paper and layer name; that
        ' row is written only after every sub-layer has been set up.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(LayerName)
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", dbset, "查询实际图层信息不成功") = False Then Return
        If dbset.Tables(0).Rows.Count > 0 Then Exit Sub
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName)
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", dbset, "查询图层信息不成功") = False Then Exit Sub
        layer = New GLayer
        For Each rowdb In dbset.Tables(0).Rows
            ' Real layer number = current paper * 100000 + configured number, e.g. paper 4 and fno
            ' 99 give 400099.
            fno = CadObj.CurPaper * 100000 + CInt(rowdb.Item("fno"))
            CadObj.CreateLayerFile(ProjectPath, fno)
            ' Prefers an existing .DAM file and otherwise loads the .MAP file of the same number.
            If IO.File.Exists(ProjectPath & fno & ".DAM") Then
                If Not CadObj.AddLayer(ProjectPath & fno & ".DAM", fno, fno, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            Else
                If Not CadObj.AddLayer(ProjectPath & fno & ".MAP", fno, fno, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(rowdb.Item("fno"))
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", dbset1, "查询图层信息不成功") = False Then Exit Sub
            ' A sub-layer without a style row ends the whole setup before the set rows are
            ' written, so the next call starts over from the first sub-layer.
            If dbset1.Tables(0).Rows.Count = 0 Then Exit Sub
            If CInt(dbset1.Tables(0).Rows(0).Item("selected")) = 1 Then  '此图层是否可选，这个我们可能不启用
                layer.Selected = True
            Else
                layer.Selected = False
            End If
            If CInt(dbset1.Tables(0).Rows(0).Item("usestyle")) = 1 Then  '这个图层是否用的控件自己的风格
                layer.UseLayerStyle = True
                layer.GraphyPenWidth = dbset1.Tables(0).Rows(0).Item("penwidth")
                layer.GraphyPenColor = dbset1.Tables(0).Rows(0).Item("pencolor")
                layer.BrushPattern = dbset1.Tables(0).Rows(0).Item("brushpattern")
                layer.BrushForeColor = dbset1.Tables(0).Rows(0).Item("brushforecolor")
                layer.BrushBackColor = dbset1.Tables(0).Rows(0).Item("brushbackcolor")
                layer.GraphySize = dbset1.Tables(0).Rows(0).Item("GraphySize")
                layer.GraphyFontColor = dbset1.Tables(0).Rows(0).Item("GraphyFontColor")
                layer.Captured = True
            Else
                layer.UseLayerStyle = False
                ' Without the layer-wide style, the pens and brushes are read row by row (ordered
                ' by id) and registered on the layer through AddLayerColor and AddLayerBrush.
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(rowdb.Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", dbset2, "查询图层信息不成功") = False Then Exit Sub
                For Each row As DataRow In dbset2.Tables(0).Rows
                    CadObj.AddLayerColor(fno, 0, CByte(row.Item("pencolorr")), CByte(row.Item("pencolorg")), CByte(row.Item("pencolorb")), CInt(row.Item("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(rowdb.Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", dbset2, "查询图层信息不成功") = False Then Exit Sub
                For Each row As DataRow In dbset2.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(row.Item("brushpattern")), CByte(row.Item("brushforecolorr")), CByte(row.Item("brushforecolorg")), CByte(row.Item("brushforecolorb")), CByte(row.Item("brushbackcolorr")), CByte(row.Item("brushbackcolorg")), CByte(row.Item("brushbackcolorb")))
                Next
            End If
            ' Label settings come from the same style row as the other flags.
            If CInt(dbset1.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                layer.NeedLabel = True
                layer.LabelColor = dbset1.Tables(0).Rows(0).Item("LabelColor")
                layer.LabelFont = dbset1.Tables(0).Rows(0).Item("LabelFont")
                layer.LabelSize = dbset1.Tables(0).Rows(0).Item("LabelSize")
            Else
                layer.NeedLabel = False
            End If
            ' One GLayer variable is filled on each pass and applied per real layer number.
            CadObj.SetLayerInfo(fno, layer)

        Next
        ' Records completion in both the 2D and 3D set tables, with the layer shown and an empty
        ' filter; this is the row that the early exit tests.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(LayerName)
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then Exit Sub
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CadObj.CurPaper)
        g_db.SqlParameters.Add(LayerName)
        If g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then Exit Sub
    End Sub
    ''初始化临时图层，没有初始化真实墙图层
    Public Sub InitLayer(ByVal LayerName As String, ByVal paperId As Integer)
        Dim dbset As DataSet = Nothing
        Dim dbset1 As DataSet = Nothing
        Dim dbset2 As DataSet = Nothing
        Dim fno As Integer, layer As GLayer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId)
        g_db.SqlParameters.Add(LayerName)
        ' Same completion check as the single-argument overload, but for an explicit paper id
        ' instead of CadObj.CurPaper.
        If g_db.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", dbset, "查询实际图层信息不成功") = False Then Return
        If dbset.Tables(0).Rows.Count > 0 Then Exit Sub

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName)
        If g_db.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", dbset, "查询图层信息不成功") = False Then Exit Sub
        ' With no configured sub-layers, nothing is created and no set rows are written.
        If dbset.Tables(0).Rows.Count = 0 Then Exit Sub
        layer = New GLayer
        Dim i As Integer
        For i = 0 To dbset.Tables(0).Rows.Count - 1 Step 1
            fno = paperId * 100000 + CInt(dbset.Tables(0).Rows(i).Item("fno"))
            CadObj.CreateLayerFile(ProjectPath, fno)
            ' Always opens the .DAM file created just before; there is no .MAP fallback in this
            ' overload.
            If Not CadObj.AddLayer(ProjectPath & fno & ".DAM", fno, fno, -1) Then
                MsgBox("增加图层不成功!", MsgBoxStyle.Information)
                Exit Sub
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dbset.Tables(0).Rows(i).Item("fno"))
            If g_db.QueryInterfacePara("select * from prj_layer_style where fno=?", dbset1, "查询图层信息不成功") = False Then Exit Sub
            If dbset1.Tables(0).Rows.Count = 0 Then Exit Sub
            If CInt(dbset1.Tables(0).Rows(0).Item("selected")) = 1 Then  '此图层是否可选，这个我们可能不启用
                layer.Selected = True
            Else
                layer.Selected = False
            End If
            If CInt(dbset1.Tables(0).Rows(0).Item("usestyle")) = 1 Then  '这个图层是否用的控件自己的风格
                layer.UseLayerStyle = True
                layer.GraphyPenWidth = dbset1.Tables(0).Rows(0).Item("penwidth")
                layer.GraphyPenColor = dbset1.Tables(0).Rows(0).Item("pencolor")
                layer.BrushPattern = dbset1.Tables(0).Rows(0).Item("brushpattern")
                layer.BrushForeColor = dbset1.Tables(0).Rows(0).Item("brushforecolor")
                layer.BrushBackColor = dbset1.Tables(0).Rows(0).Item("brushbackcolor")
                layer.GraphySize = dbset1.Tables(0).Rows(0).Item("GraphySize")
                layer.GraphyFontColor = dbset1.Tables(0).Rows(0).Item("GraphyFontColor")
                layer.Captured = True
            Else
                layer.UseLayerStyle = False
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dbset.Tables(0).Rows(i).Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", dbset2, "查询图层信息不成功") = False Then Exit Sub
                Dim row As DataRow
                For Each row In dbset2.Tables(0).Rows
                    CadObj.AddLayerColor(fno, 0, CByte(row.Item("pencolorr")), CByte(row.Item("pencolorg")), CByte(row.Item("pencolorb")), CInt(row.Item("penwidth")))
                Next
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(dbset.Tables(0).Rows(i).Item("fno"))
                If g_db.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", dbset2, "查询图层信息不成功") = False Then Exit Sub
                For Each row In dbset2.Tables(0).Rows
                    CadObj.AddLayerBrush(fno, 0, CByte(row.Item("brushpattern")), CByte(row.Item("brushforecolorr")), CByte(row.Item("brushforecolorg")), CByte(row.Item("brushforecolorb")), CByte(row.Item("brushbackcolorr")), CByte(row.Item("brushbackcolorg")), CByte(row.Item("brushbackcolorb")))
                Next
            End If
            If CInt(dbset1.Tables(0).Rows(0).Item("labelneed")) = 1 Then
                layer.NeedLabel = True
                layer.LabelColor = dbset1.Tables(0).Rows(0).Item("LabelColor")
                layer.LabelFont = dbset1.Tables(0).Rows(0).Item("LabelFont")
                layer.LabelSize = dbset1.Tables(0).Rows(0).Item("LabelSize")
            Else
                layer.NeedLabel = False
            End If
            CadObj.SetLayerInfo(fno, layer)
        Next
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId)
        g_db.SqlParameters.Add(LayerName)
        If g_db.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then Exit Sub
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(paperId)
        g_db.SqlParameters.Add(LayerName)
        If g_db.ExecSQLPara("insert into prj_layer3D_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then Exit Sub
    End Sub
    Public Shared Sub GetPaperId(ByRef paperid As Integer)
        ' Shared accessors for the paper id held in g_ProperParam, which GetRealCNO(Fno) also
        ' reads.
        paperid = g_ProperParam.PaperId
    End Sub
    Public Shared Sub SetPaperId(ByVal paperid As Integer)
        g_ProperParam.PaperId = paperid
    End Sub
    '根据该图纸的楼层号和fno 得到真实的fno
    Public Function GetRealCNO(ByVal Fno As Integer) As Integer
        Dim CNO As Integer
        ' Example: paper 12 and layer 201 give 1200201. The layer part must stay below 100000 or
        ' it would run into the paper digits.
        CNO = g_ProperParam.PaperId * 100000 + Fno
        Return CNO
    End Function
    Public Function GetRealCNO(ByRef paperid As Integer, ByVal fno As Integer) As Integer
        ' Same formula for an explicit paper. paperid is ByRef but is only read.
        Dim CNO As Integer = paperid * 100000 + fno
        Return CNO
    End Function
    Public Sub GetAxesFFNO(ByVal paperid As Integer, ByRef Axesffno() As Integer)
        '会轴网需要socket的数组,主要是用来定义各个图层的MAP文件所使用的图层
        ReDim Axesffno(8)

        Dim Cno As Integer
        ' Fills nine real layer numbers, in this fixed order, from AxesClass's layer constants
        ' offset by the paper, for callers that need every axis-grid layer of one paper.
        Cno = paperid * 100000 + AxesClass.FNO1
        Axesffno(0) = Cno
        Cno = paperid * 100000 + AxesClass.FNO2
        Axesffno(1) = Cno

        Cno = paperid * 100000 + AxesClass.FFNO1
        Axesffno(2) = Cno

        Cno = paperid * 100000 + AxesClass.FNO3
        Axesffno(3) = Cno
        Cno = paperid * 100000 + AxesClass.FNO4
        Axesffno(4) = Cno

        Cno = paperid * 100000 + AxesClass.FFNO2
        Axesffno(5) = Cno

        Cno = paperid * 100000 + AxesClass.OFNO
        Axesffno(6) = Cno
        Cno = paperid * 100000 + AxesClass.OFFNO
        Axesffno(7) = Cno

        Cno = paperid * 100000 + AxesClass.FNO5
        Axesffno(8) = Cno

    End Sub

    '=================================================
    '得到已有的标注线对象实体。
    '=================================================
    Public Sub GetLineObj(ByRef LineObj As PolyLineBlock, ByVal fno As Integer, ByVal fid As Integer)
        ' Reads the stored block of object fid on layer fno into the caller's variable.
        CadObj.GetObjValue(LineObj, fno, fid)
    End Sub

    '=================================================
    '得到已有的标注弧线对象实体
    '=================================================
    Public Sub GetArcObj(ByRef Arcobj As ArcBlock, ByVal fno As Integer, ByVal fid As Integer)
        CadObj.GetObjValue(Arcobj, fno, fid)
    End Sub
    '根据构建的fno fid得到构件属于哪个细墙
    Public Function GetWallPlyByFid(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim rec As New GraphyRec
        Dim LineObj As New PolyLineBlock
        ' Returns -1 when the object has no record; otherwise maps the record's type through
        ' GetWallPlyByType.
        If CadObj.GetRecByfid(fno, fid, rec) = True Then
            Return GetWallPlyByType(rec.type)

        End If
        Return -1
    End Function
    Public Function IsCurRow() As Boolean
        ' True only when the component grid has a current row; the grid-reading methods below
        ' depend on this.
        If g_ProperParam.gridComponent.CurrentRow Is Nothing Then
            Return False
        End If
        Return True
    End Function
    '得到初始化段的时候构件的type
    Public Function GetCurType() As Integer
        ' With no grid row the result is -1.
        If IsCurRow() = False Then Return -1
        ' In library mode the grid's ID column holds a library id, and 0 maps straight to 0.
        If g_ProperParam.IsPub Then
            Dim pubid As Integer = CInt(g_ProperParam.gridComponent.CurrentRow.Cells(CInt(GridColumn.ID)).Value)
            If pubid = 0 Then
                Return 0
            End If
            ' Gets or creates the per-paper instance for that library id; a new instance also gets
            ' its property rows, so callers always receive an id with properties.
            Dim type As Integer = g_ProperParam.IsRepeatIns_cpt_item(pubid, CadObj.CurPaper)
            If type = -1 Then
                type = g_ProperParam.InsertIns_cpt_item(pubid, CadObj.CurPaper)
                g_ProperParam.InsertIns_cpt_item_property(type)
            End If
            Return type
        Else
            ' In project mode the grid ID already is the instance type and is returned as is.
            Return CInt(g_ProperParam.gridComponent.CurrentRow.Cells(CInt(GridColumn.ID)).Value)
        End If

    End Function
    '根据pubid ,paperid, 获取构件类型值ins_cpt_item
    Public Function GetTypeBypubid(ByVal pubid As Integer) As Integer
        ' Same get-or-create as GetCurType, but for a given library id on the current paper; 0
        ' still maps to 0.
        If pubid = 0 Then
            Return 0
        End If
        Dim type As Integer = g_ProperParam.IsRepeatIns_cpt_item(pubid, CadObj.CurPaper)
        If type = -1 Then
            type = g_ProperParam.InsertIns_cpt_item(pubid, CadObj.CurPaper)
            g_ProperParam.InsertIns_cpt_item_property(type)
        End If
        Return type
    End Function
    Public Function GetInsIdBypubidPaperid(ByVal pubid As Integer, ByVal paperid As Integer) As Integer
        ' Get-or-create for any paper. There is no 0 shortcut here, so a 0 library id goes through
        ' the lookup.
        Dim type As Integer = g_ProperParam.IsRepeatIns_cpt_item(pubid, paperid)
        If type = -1 Then
            type = g_ProperParam.InsertIns_cpt_item(pubid, paperid)
            g_ProperParam.InsertIns_cpt_item_property(type)
        End If
        Return type
    End Function

    Public Sub DWg_ProperParam(ByVal type As Integer)
        Dim className, classTypeName As String
        Dim classNameID As Integer
        ' Makes the property panel show the component of a given type: it fills both combo texts
        ' and selects the grid row whose ID matches, which is the library id in library mode and
        ' the type itself otherwise.
        classTypeName = GetClassTypeName(type)
        classNameID = GetPubId(type)
        className = GetClassNameByPubid(classNameID)
        Dim i, k As Integer

        ' On the first matching row the grid selection and search text are set and the method
        ' returns; with no match only the combos change.
        If g_ProperParam.IsPub Then
            g_ProperParam.ComboType.Text = classTypeName
            g_ProperParam.ComboClass.Text = className
            For i = 0 To g_ProperParam.gridComponent.Rows.Count - 1 Step 1
                If CInt(g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.ID)).Value) = classNameID Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name))
                    g_ProperParam.txtSearCh.Text = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name)).Value
                    Return
                End If
            Next
        Else
            ' Project mode matches the grid ID against the instance type directly.
            g_ProperParam.ComboType.Text = classTypeName
            g_ProperParam.ComboClass.Text = className
            For k = 0 To g_ProperParam.gridComponent.Rows.Count - 1 Step 1
                If CInt(g_ProperParam.gridComponent.Rows(k).Cells(CInt(GridColumn.ID)).Value) = type Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(k).Cells(CInt(GridColumn.Name))
                    g_ProperParam.txtSearCh.Text = g_ProperParam.gridComponent.Rows(k).Cells(CInt(GridColumn.Name)).Value
                    Return
                End If
            Next
        End If
    End Sub

    '根据fno fid v显示选择的构件类型和属性
    Public Sub ShowCurObjInfo(ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New GraphyRec
        ' Looks up the clicked object's record and then does the same combo and grid selection as
        ' DWg_ProperParam for its type.
        CadObj.GetRecByfid(fno, fid, rec)
        If rec Is Nothing Then Exit Sub
        Dim type As Integer = rec.type
        Dim i, j As Integer
        Dim className, classTypeName As String
        Dim classNameID As Integer
        If g_ProperParam.IsPub Then
            classNameID = GetPubId(type)
            classTypeName = GetClassTypeName(type)
            className = GetClassNameByPubid(classNameID)
            g_ProperParam.ComboType.Text = classTypeName
            g_ProperParam.ComboClass.Text = className
            For i = 0 To g_ProperParam.gridComponent.Rows.Count - 1 Step 1
                If CInt(g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.ID)).Value) = classNameID Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name))
                    g_ProperParam.txtSearCh.Text = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name)).Value
                    Exit For
                End If
            Next
        Else
            classNameID = GetPubId(type)
            classTypeName = GetClassTypeName(type)
            className = GetClassNameByPubid(classNameID)
            g_ProperParam.ComboType.Text = classTypeName
            g_ProperParam.ComboClass.Text = className
            For j = 0 To g_ProperParam.gridComponent.Rows.Count - 1 Step 1
                If CInt(g_ProperParam.gridComponent.Rows(j).Cells(CInt(GridColumn.ID)).Value) = type Then
                    g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(j).Cells(CInt(GridColumn.Name))
                    g_ProperParam.txtSearCh.Text = g_ProperParam.gridComponent.Rows(j).Cells(CInt(GridColumn.Name)).Value
                    Exit For
                End If
            Next
        End If
        ' Runs after the row is chosen, so the property display follows the newly selected
        ' component.
        g_ProperParam.SetCurObjproperty(fno, fid)

    End Sub

    '=================================================
    '计算一组点之间的最佳注记位置。
    '=================================================
    Public Function GetLabLoction(ByVal Ps() As PointDouble) As PointDouble
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
        Dim pt As New PointDouble
        Dim i As Integer
        ' The starting extremes are the Integer limits, so the first point always replaces them.
        x1 = Integer.MaxValue
        x2 = Integer.MinValue
        y1 = Integer.MaxValue
        y2 = Integer.MinValue
        For i = 0 To Ps.Length - 1 Step 1
            If Ps(i).X < x1 Then x1 = Ps(i).X
            If Ps(i).X > x2 Then x2 = Ps(i).X
            If Ps(i).Y < y1 Then y1 = Ps(i).Y
            If Ps(i).Y > y2 Then y2 = Ps(i).Y
        Next
        ' Returns the centre of the bounding box: (0,0),(10,4),(6,-2) span x 0..10 and y -2..4,
        ' giving (5,1).
        pt.X = (x1 + x2) / 2
        pt.Y = (y1 + y2) / 2
        Return pt
    End Function
    Public Function GetLabLoction(ByVal Union As UnionBlock) As PointDouble
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
        Dim pt As New PointDouble
        Dim Ps() As PointDouble = Nothing
        ' Works on the union flattened into points. A union yielding no points returns the default
        ' point value.
        LayerObjectClass.UnionTransPs(Union, Ps)
        If Ps Is Nothing Then Exit Function
        Dim i As Integer
        x1 = Integer.MaxValue
        x2 = Integer.MinValue
        y1 = Integer.MaxValue
        y2 = Integer.MinValue
        For i = 0 To Ps.Length - 1 Step 1
            If Ps(i).X < x1 Then x1 = Ps(i).X
            If Ps(i).X > x2 Then x2 = Ps(i).X
            If Ps(i).Y < y1 Then y1 = Ps(i).Y
            If Ps(i).Y > y2 Then y2 = Ps(i).Y
        Next
        ' CInt rounds to the nearest whole number, with halves going to the even neighbour: a
        ' centre of 4.5 becomes 4 and 5.5 becomes 6.
        pt.X = CInt((x1 + x2) / 2)
        pt.Y = CInt((y1 + y2) / 2)
        Return pt
    End Function
    Public Function GetLabLoction(ByVal LineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock) As PointDouble
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
        Dim pt As New PointDouble
        Dim Ps() As PointDouble = Nothing
        Dim i, k As Integer
        If Not LineObjs Is Nothing Then
            For i = 0 To LineObjs.Length - 1 Step 1
                ' Each line contributes only its first two points, growing Ps two slots at a time.
                If Ps Is Nothing Then ReDim Ps(1) Else ReDim Preserve Ps(Ps.Length + 1)
                Ps(Ps.Length - 2) = LineObjs(i).ps(0)
                Ps(Ps.Length - 1) = LineObjs(i).ps(1)
            Next
        End If
        If Not ArcObjs Is Nothing Then
            For k = 0 To ArcObjs.Length - 1 Step 1
                If Ps Is Nothing Then ReDim Ps(1) Else ReDim Preserve Ps(Ps.Length + 1)
                ' Each arc contributes only its begin and end points, so the arc's bulge does not
                ' widen the box.
                GetBegEndPt(ArcObjs(k), Ps(Ps.Length - 2), Ps(Ps.Length - 1))
            Next
        End If
        If Ps Is Nothing Then Exit Function
        x1 = Integer.MaxValue
        x2 = Integer.MinValue
        y1 = Integer.MaxValue
        y2 = Integer.MinValue
        For i = 0 To Ps.Length - 1 Step 1
            If Ps(i).X < x1 Then x1 = Ps(i).X
            If Ps(i).X > x2 Then x2 = Ps(i).X
            If Ps(i).Y < y1 Then y1 = Ps(i).Y
            If Ps(i).Y > y2 Then y2 = Ps(i).Y
        Next
        ' The result is rounded to whole units as in the union overload; with no pieces the
        ' default point is returned.
        pt.X = CInt((x1 + x2) / 2)
        pt.Y = CInt((y1 + y2) / 2)
        Return pt
    End Function
    '根据楼层Id 得到所有绘图层的Id
    Private Function GetPaperIdByFloorID(ByVal CurPaperid As Integer) As Integer()
        Dim layerfrom As Integer
        ' Returns the ids of all papers sharing the given paper's layerfrom value, or Nothing on a
        ' failed or empty query.
        layerfrom = Getlayerfrom(CurPaperid)
        Dim dbset As DataSet = Nothing
        Dim sqlstr As String = "select id from prj_paper where layerfrom=?"
        Dim paperids() As Integer = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layerfrom)
        If g_db.QueryInterfacePara(sqlstr, dbset, "得柱图纸id出错！") = False Then Return Nothing
        If dbset.Tables(0).Rows.Count = 0 Then Return Nothing
        Dim k As Integer
        For k = 0 To dbset.Tables(0).Rows.Count - 1 Step 1
            If paperids Is Nothing Then ReDim paperids(0) Else ReDim Preserve paperids(paperids.Length)
            paperids(paperids.Length - 1) = dbset.Tables(0).Rows(k).Item("id")
        Next

        Return paperids
    End Function
    Public Function GetFloorHeightByPaperId(ByVal Paperid As Integer) As Integer
        ' Every paper reports 3000; the paper id is not consulted.
        Return 3000
    End Function
    Public Sub FilterFid(ByVal fids() As Integer, ByRef Outfids() As Integer)
        If fids Is Nothing Then Exit Sub
        Dim i, k As Integer
        ' Removes duplicates and keeps first occurrences in order: [5,3,5,7,3] gives [5,3,7]. The
        ' nested scan makes it quadratic in the input length.
        ReDim Outfids(0)
        Outfids(0) = fids(0)
        For i = 1 To fids.Length - 1 Step 1
            For k = 0 To Outfids.Length - 1 Step 1
                If fids(i) = Outfids(k) Then
                    Exit For
                End If
            Next
            ' When the inner loop runs to the end without Exit For, k equals Outfids.Length, which
            ' means no match was found and the value is appended.
            If k >= Outfids.Length Then
                ReDim Preserve Outfids(Outfids.Length)
                Outfids(Outfids.Length - 1) = fids(i)
            End If
        Next
    End Sub
    '根据鼠标单击位置提取构件的一部分
    Public Function GetPartObj(ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByRef reObj As GraphicsBlock) As Boolean
        Dim obj As GraphicsBlock
        reObj = Nothing
        ' Finds the piece of an object nearest to pt and returns it as a new standalone block in
        ' reObj. The result is False when the object is missing, has no candidate piece, or is
        ' neither a polyline nor a union.
        obj = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return False
        Dim Radius As Double
        Dim dis As Double = Double.MaxValue
        If TypeOf obj Is PolyLineBlock Then
            Dim line As PolyLineBlock
            line = obj
            Dim i As Integer
            Dim dis1 As Double
            ' For a polyline every segment counts, whether or not the perpendicular foot falls
            ' inside it; ties keep the earlier segment.
            For i = 0 To line.ps.Length - 2 Step 1
                dis1 = GetPtToLine(line.ps(i), line.ps(i + 1), pt)
                If dis1 < dis Then
                    reObj = LayerObjectClass.ConstructGraphy(line.ps(i), line.ps(i + 1))
                    dis = dis1
                End If
            Next
            If reObj Is Nothing Then Return False Else Return True
        ElseIf TypeOf obj Is UnionBlock Then
            Dim _union As UnionBlock
            Dim AreaPolyLine As PolyLineBlock
            _union = obj
            Dim k, i As Integer
            Dim NormalPt As PointDouble, dis1 As Double
            ' Union data is a VB Collection, which is 1-based, hence 1 to Count.
            For k = 1 To _union.data.Count Step 1
                If TypeOf _union.data(k) Is PolyLineBlock Then
                    AreaPolyLine = _union.data(k)
                    For i = 0 To AreaPolyLine.ps.Length - 2 Step 1
                        NormalPt = NormalLineInterSect(pt, AreaPolyLine.ps(i), AreaPolyLine.ps(i + 1))
                        ' Within a union a line segment counts only when the perpendicular from pt
                        ' meets it inside its ends.
                        If IsBreakLine(AreaPolyLine.ps(i), AreaPolyLine.ps(i + 1), NormalPt) Then
                            dis1 = GetPtToLine(AreaPolyLine.ps(i), AreaPolyLine.ps(i + 1), pt)
                            If dis1 < dis Then
                                reObj = LayerObjectClass.ConstructGraphy(AreaPolyLine.ps(i), AreaPolyLine.ps(i + 1))
                                dis = dis1
                            End If
                        End If
                    Next
                Else
                    Dim AreArc As ArcBlock = _union.data(k)
                    Dim OriginPt2 As PointDouble
                    Dim Angle As Double
                    ' The arc's centre and radius come from its bounding square, and its stored
                    ' angles are turned back into the drawn span.
                    OriginPt2 = GetOriginPtByMbr(AreArc.DblMbr)
                    Radius = GetRadiusByMbr(AreArc.DblMbr)
                    Dim EndAngle As Double = 360 - AreArc.EndAng
                    Dim StartAngle As Double = 360 - AreArc.StartAng
                    Angle = GetLineAngle(pt, OriginPt2)
                    Dim Pt1 As PointDouble
                    Pt1 = GetExtendPt(OriginPt2, Angle, Radius)
                    ' The arc counts only when the point at radius in pt's direction from the
                    ' centre lies within the span. Its distance is then |distance to centre -
                    ' radius|; a point 130 from a centre of radius 100 scores 30.
                    If IsBreakArc(OriginPt2, Radius, EndAngle, StartAngle, Pt1) = True Then
                        Dim dis2 As Double
                        dis2 = CalcDistance(OriginPt2, pt)
                        Dim dist As Double
                        dist = Math.Abs(dis2 - Radius)
                        If dist < dis Then
                            reObj = LayerObjectClass.ConstructGraphy(OriginPt2, Radius, EndAngle, StartAngle)
                            dis = dist
                        End If
                    End If
                End If
            Next
            If reObj Is Nothing Then Return False Else Return True
        Else
            Return False
        End If
    End Function

    '增加选择对象的方法
    Public Sub AddSelectObj(ByVal Selectfnos() As Integer, ByVal fids() As Integer, Optional ByVal IsRePaint As Boolean = False)
        '如果为空,临时的fno数组也为空的话 返回
        If Selectfnos Is Nothing Then Exit Sub
        If fids Is Nothing Then Exit Sub
        '得到所选择的fno

        Dim fno, Cpaper, i, j As Integer
        ' The division yields a Double that is rounded on assignment, so 300099 / 100000 = 3.00099
        ' gives paper 3.
        Cpaper = Selectfnos(0) / 100000
        fno = LayerObjectClass.GetFNO(Selectfnos(0))
        Dim SelectFnos1() As Integer = Nothing
        ' Expands the layer into every layer sharing its prj_layer_fno name, so one component
        ' drawn across several layers is highlighted on all of them.
        Getfnos(fno, SelectFnos1)
        If SelectFnos1 Is Nothing Then Exit Sub
        Dim fid As Integer
        For j = 0 To fids.Length - 1 Step 1
            fid = fids(j)
            '将所有的墙图层中选中id=fid的图元选中
            For i = 0 To SelectFnos1.Length - 1 Step 1
                ' Only Selectfnos(0) is used to pick the paper and layer group; every fid is
                ' selected on every layer of that group.
                CadObj.AppendSelected(GetRealCNO(Cpaper, SelectFnos1(i)), fid, IsRePaint)
            Next
        Next
    End Sub
    '增加选择对象的方法,返回fid所在的第一个图层fno
    Public Function AddSelectObj(ByVal Selectfno As Integer, ByVal fid As Integer, Optional ByVal IsRePaint As Boolean = False) As Integer

        Dim fno, Cpaper, i As Integer
        ' Same paper and layer-group derivation as the array overload, for one fid.
        Cpaper = Selectfno / 100000
        fno = LayerObjectClass.GetFNO(Selectfno)

        Dim SelectFnos1() As Integer = Nothing
        Getfnos(fno, SelectFnos1)
        If SelectFnos1 Is Nothing Then Return 0
        '将所有的墙图层中选中id=fid的图元选中
        For i = 0 To SelectFnos1.Length - 1 Step 1
            CadObj.AppendSelected(GetRealCNO(Cpaper, SelectFnos1(i)), fid, IsRePaint)
        Next
        ' Returns the real number of the group's first layer, or 0 when the group lookup gave
        ' nothing.
        Return GetRealCNO(Cpaper, SelectFnos1(0))
    End Function
    Public Sub SetWallVisible()
        ' The source paper is found by PaperClass.GetPaperId from the current paper's layerfrom.
        ' The four wall layers are then shown through CNOArry.
        Dim paperid As Integer = Func.PaperClass.GetPaperId(3, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(3)
        CNOArry(0) = CadObj.GetRealFno(paperid, WallClass.QCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, WallClass.QCNO1)  '优化墙为了 拆分墙找边
        CNOArry(2) = CadObj.GetRealFno(paperid, WallClass.QCNO2)
        CNOArry(3) = CadObj.GetRealFno(paperid, WallClass.QFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True) '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetBaoWenVisible()
        ' Same pattern as SetWallVisible for a fixed set of layers; only the layer constants and
        ' the argument to GetPaperId differ.
        Dim paperid As Integer = Func.PaperClass.GetPaperId(3, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(2)
        CNOArry(0) = CadObj.GetRealFno(paperid, BaoWenClass.BWCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, BaoWenClass.BWLABCNO)
        CNOArry(2) = CadObj.GetRealFno(paperid, BaoWenClass.BWFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True) '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetGirderVisible()
        Dim paperid As Integer = Func.PaperClass.GetPaperId(2, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(2)
        CNOArry(0) = CadObj.GetRealFno(paperid, GirderClass.LCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, GirderClass.LCNO1)
        CNOArry(2) = CadObj.GetRealFno(paperid, GirderClass.LFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定

    End Sub
    Public Sub SetQFGVisible()
        Dim paperid As Integer = Func.PaperClass.GetPaperId(3, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(2)
        CNOArry(0) = CadObj.GetRealFno(paperid, QFGGirderClass.QFGLCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, QFGGirderClass.QFGLCNO1)
        CNOArry(2) = CadObj.GetRealFno(paperid, QFGGirderClass.QFGLFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetBoardVisible()
        Dim paperid As Integer = Func.PaperClass.GetPaperId(2, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(paperid, BoardClass.PBCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, BoardClass.PBFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetMTJVisible()
        Dim paperid As Integer = Func.PaperClass.GetPaperId(3, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(paperid, LayMTJClass.MTCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, LayMTJClass.MTFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetPoleVisible()
        Dim paperid As Integer = Func.PaperClass.GetPaperId(1, getlayerfrom(CadObj.CurPaper))
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(paperid, PoleClass.ZCNO)
        CNOArry(1) = CadObj.GetRealFno(paperid, PoleClass.ZFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetTempVisible()
        ' The temp layers always belong to the current paper, so no paper lookup is done.
        ReDim CNOArry(1)
        CNOArry(0) = CadObj.GetRealFno(CadObj.CurPaper, BaseComponet.TCNO)
        CNOArry(1) = CadObj.GetRealFno(CadObj.CurPaper, BaseComponet.TFCNO)
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)  '默认设置所有图层可见，这样不会出现有些专业的层锁定
    End Sub
    Public Sub SetCurFloorLayerVisible()
        Dim paperid() As Integer = Nothing
        ' Computes every paper that shares the current paper's layerfrom, and the visibility calls
        ' below act on all of them.
        Func.PaperClass.CalPaperIds(g_db, Func.PaperClass.getlayerfrom(CadObj.CurPaper), paperid)
        LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, paperid)  '将添加构件都设置成不可见
        Func.LayerVisibleClass.SetfloorLayerVisible(g_db, CadObj, paperid)  '将删除构件都设置成可见
    End Sub
    Public Sub ResetState()
        ' Full reset: visibility first, then the combos are re-enabled, the class list is
        ' refreshed, and the grid row, prompt and component mode are reset.
        SetCurFloorLayerVisible()
        g_ProperParam.ComboType.Enabled = True
        g_ProperParam.ComboClass.Enabled = True
        Dim i As Integer
        If g_ProperParam.gridComponent.CurrentRow Is Nothing Then
            ReSetpub_cpt_class(g_ProperParam.ComboClass.Text)
            CadObj.SetStatusTip("")
            ReckonObj.SetComponentMode(ComponentType.None)
            Exit Sub
        End If
        i = g_ProperParam.gridComponent.CurrentRow.Index
        ' The refill can change the grid, so the previous row index is captured first and clamped
        ' afterwards.
        ReSetpub_cpt_class(g_ProperParam.ComboClass.Text)
        ' i is the row index from before the class list was refilled. If the grid now has fewer
        ' rows, the last row is selected, if there is one.
        If g_ProperParam.gridComponent.Rows.Count - 1 < i Then i = g_ProperParam.gridComponent.Rows.Count - 1
        If i >= 0 Then g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name))

        CadObj.SetStatusTip("")
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub
    Public Sub ClearState()
        ' Like ResetState but it leaves ReckonObj's component mode alone and resets layer
        ' visibility last rather than first.
        g_ProperParam.ComboType.Enabled = True
        g_ProperParam.ComboClass.Enabled = True
        Dim i As Integer
        If g_ProperParam.gridComponent.CurrentRow Is Nothing Then
            ReSetpub_cpt_class(g_ProperParam.ComboClass.Text)
            CadObj.SetStatusTip("")
            Exit Sub
        End If
        i = g_ProperParam.gridComponent.CurrentRow.Index
        ReSetpub_cpt_class(g_ProperParam.ComboClass.Text)
        If g_ProperParam.gridComponent.Rows.Count - 1 < i Then i = g_ProperParam.gridComponent.Rows.Count - 1
        If i >= 0 Then g_ProperParam.gridComponent.CurrentCell = g_ProperParam.gridComponent.Rows(i).Cells(CInt(GridColumn.Name))
        CadObj.SetStatusTip("")
        SetCurFloorLayerVisible()
    End Sub
    '设置当前的pub_cpt_class
    Private Sub ReSetpub_cpt_class(ByVal classstr As String)
        Dim dbset As DataSet = Nothing
        Dim sqlstr As String
        Dim rowdb As DataRow
        ' Refills ComboClass with every class name belonging to the type currently shown in
        ' ComboType, then restores the previous class text.
        sqlstr = "select a.typename from pub_cpt_class a ,pub_cpt_type b where b.cpttype=? and b.id=a. pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(g_ProperParam.ComboType.Text)
        If g_db.QueryInterfacePara(sqlstr, dbset, "查询构件类型表不成功！") = False Then Return
        g_ProperParam.ComboClass.Items.Clear()
        For Each rowdb In dbset.Tables(0).Rows

            g_ProperParam.ComboClass.Items.Add(rowdb.Item("typename"))
        Next
        g_ProperParam.ComboClass.Text = classstr
    End Sub
    '单去掉点击空白处，取消选中的fid  输入nos 或者 fnos重复的fid
    Public Sub Filterfnofids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef refnos() As Integer, ByRef refids() As Integer)
        ' Keeps the first (fno, fid) pair for each distinct fid, in input order, appended to
        ' whatever refnos and refids already hold. fnos must be at least as long as fids.
        If fids Is Nothing Then Exit Sub
        Dim finofids As New Collection
        Dim i As Integer
        For i = 0 To fids.Length - 1 Step 1
            If finofids.Contains(CStr(fids(i))) = False Then
                finofids.Add(fids(i), CStr(fids(i)))
                If refnos Is Nothing Then
                    ReDim refnos(0)
                    ReDim refids(0)
                Else
                    ReDim Preserve refnos(refnos.Length)
                    ReDim Preserve refids(refids.Length)
                End If
                ' Both arrays grow in step, so refnos.Length - 1 is also the last index of refids.
                refnos(refnos.Length - 1) = fnos(i)
                refids(refnos.Length - 1) = fids(i)
            End If
        Next

    End Sub

    '单去掉点击空白处，取消选中的fid  输入nos 或者 fnos重复的fid,并将相同的fid所在的fno放在一个集合中
    Public Sub Filterfnofids(ByVal fnos() As Integer, ByVal fids() As Integer, ByRef fnofids As Collection, ByRef refids() As Integer)
        If fids Is Nothing Then Exit Sub
        ' Groups fnos by fid: the Collection maps each fid (as a string key) to the array of every
        ' fno it appeared with, and refids lists each fid once in first-seen order.
        fnofids = New Collection
        Dim i As Integer
        For i = 0 To fids.Length - 1 Step 1
            Dim Temfnos() As Integer
            If fnofids.Contains(CStr(fids(i))) = False Then
                ReDim Temfnos(0)
                Temfnos(0) = fnos(i)
                fnofids.Add(Temfnos, CStr(fids(i)))
                If refids Is Nothing Then
                    ReDim refids(0)
                Else
                    ReDim Preserve refids(refids.Length)
                End If
                refids(refids.Length - 1) = fids(i)
            Else
                ' ReDim Preserve allocates a new array, so the Collection still points at the old
                ' one; the key is removed and re-added with the grown array. This moves the
                ' entry's position, which is why callers go through refids rather than the
                ' Collection's order.
                Temfnos = fnofids(CStr(fids(i)))
                ReDim Preserve Temfnos(Temfnos.Length)
                Temfnos(Temfnos.Length - 1) = fnos(i)
                fnofids.Remove(CStr(fids(i)))
                fnofids.Add(Temfnos, CStr(fids(i)))
            End If
        Next
    End Sub
    ';;;;;;;;查询图纸信息的方法
    Public Shared Function GetCPTClassByFno(ByVal fno As Integer, ByRef cptclass As BaseComponet) As Integer
        Dim ClassID As Integer = 0
        ' Maps a layer number without its paper part to a new handler instance and its group's
        ' representative number: 202 gives WallClass and 201, 605 gives BaoWenClass and 604. Cases
        ' are tested in order, and any unmatched number goes to DXFEntity with ClassID = fno.
        Select Case fno
            Case 1 To 10
                cptclass = New AxesClass
                ClassID = 1
            Case 94, 95
                cptclass = New SizeLenClass
                ClassID = 94
            Case 97
                cptclass = New AssistanCPTClass
                ClassID = 97
            Case 101, 102
                cptclass = New PoleClass
                ClassID = 101
            Case 201, 202, 203, 204
                cptclass = New WallClass
                ClassID = 201
            Case 301, 302, 303, 304
                cptclass = New GirderClass
                ClassID = 301
            Case 403
                cptclass = New BoardWDClass
                ClassID = 403
            Case 401, 402
                cptclass = New BoardClass
                ClassID = 401
            Case 501, 502, 503
                cptclass = New DoorClass
                ClassID = 501
            Case 601, 602, 603
                cptclass = New DecorateClass
                ClassID = 601
            Case 604, 605, 606
                cptclass = New BaoWenClass
                ClassID = 604
            Case 308, 309, 310
                cptclass = New QFGGirderClass
                ClassID = 308
            Case 801, 802, 803, 804
                cptclass = New DrawTTJClass
                ClassID = 801
            Case 805, 806
                cptclass = New DJCTClass
                ClassID = 805
            Case 807, 808
                cptclass = New LayMTJClass
                ClassID = 807
            Case 809, 810, 811, 812
                cptclass = New DrawJCLClass
                ClassID = 809
            Case 701, 702
                cptclass = New WQJSJClass
                ClassID = 701
            Case 703, 704
                cptclass = New JZMJClass
                ClassID = 703
            Case 705, 706
                cptclass = New PZCDClass
                ClassID = 705
            Case 813, 814
                cptclass = New DBFSClass
                ClassID = 813
            Case 815, 816
                cptclass = New CBFSClass
                ClassID = 815
            Case 817, 818
                cptclass = New SKFSClass
                ClassID = 817
                '板上的构件
            Case 707, 708, 709
                cptclass = New dbhjdClass
                ClassID = 707
            Case 819, 820, 821
                cptclass = New LBQHJDClass
                ClassID = 819
            Case 822, 823
                cptclass = New JKKWClass
                ClassID = 822
            Case 824, 825, 826
                cptclass = New KTBClass
                ClassID = 824

            Case 827, 828
                cptclass = New LayJSJClass
                ClassID = 827
            Case 829, 830, 831
                cptclass = New MGSSClass
                ClassID = 829
            Case 832, 833, 834
                cptclass = New YXClass
                ClassID = 832
                '楼梯
            Case 404, 405
                cptclass = New StairsClass
                ClassID = 404
            ' Numbers at or above CADFNO get the same result as the Case Else branch.
            Case Is >= CADFNO
                cptclass = New DXFEntity
                ClassID = fno
            Case Else
                cptclass = New DXFEntity
                ClassID = fno
        End Select
        Return ClassID

    End Function
    Public Shared Function GetCPTClass(ByVal db As DbClass, ByVal className As String, ByRef cptclass As BaseComponet) As Integer
        cptclass = Nothing
        Dim dbset As DataSet = Nothing
        Dim ClassID As Integer
        ' Looks up the first fno linked to the class name and dispatches through GetCPTClassByFno.
        ' A failed or empty lookup returns 0 with cptclass left Nothing.
        Dim sqlstr As String = "select a.fno  from pub_class_fno a ,pub_cpt_class b where b.typename=? and b.id=a.pid"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(className)
        If db.QueryInterfacePara(sqlstr, dbset, "") = False Then Return 0
        If dbset.Tables(0).Rows.Count = 0 Then Return 0
        ClassID = dbset.Tables(0).Rows(0).Item(0)


        Return GetCPTClassByFno(ClassID, cptclass)

    End Function
    Private Sub Getfnos(ByVal fno As Integer, ByRef fnos() As Integer)
        ' Finds the layer name of fno, then returns every fno with that name in query order. If
        ' the name is not found the result is just [fno]; if a query fails, fnos is Nothing.
        fnos = Nothing
        Dim dbset As DataSet = Nothing, str As String
        Dim sqlstr As String = "select name from prj_layer_fno where fno=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If g_db.QueryInterfacePara(sqlstr, dbset, "") = False Then Exit Sub
        If dbset.Tables(0).Rows.Count = 0 Then
            If fnos Is Nothing Then
                ReDim fnos(0)
                fnos(0) = fno
            Else
                ReDim Preserve fnos(fnos.Length)
                fnos(fnos.Length - 1) = fno
            End If
            Exit Sub
        End If
        str = dbset.Tables(0).Rows(0).Item("name")
        ' Second lookup reuses dbset, replacing the first result.
        sqlstr = "select fno from prj_layer_fno where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(str)
        If g_db.QueryInterfacePara(sqlstr, dbset, "") = False Then Exit Sub
        If dbset.Tables(0).Rows.Count = 0 Then Exit Sub
        ReDim fnos(dbset.Tables(0).Rows.Count - 1)
        Dim i As Integer = 0
        For i = 0 To dbset.Tables(0).Rows.Count - 1
            fnos(i) = dbset.Tables(0).Rows(i).Item("fno")
        Next
    End Sub
    Public Sub GetCADFno(ByRef fnos() As Integer)
        ' Appends to the caller's fnos rather than replacing it, so repeated calls accumulate
        ' entries.
        Dim sqlstr As String = "select fno from prj_layer_cad"
        Dim dbset As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, dbset, "查询CAD图层表出错") = False Then
            Exit Sub
        Else
            If dbset.Tables(0).Rows.Count <> 0 Then
                Dim i As Integer
                For i = 0 To dbset.Tables(0).Rows.Count - 1
                    If fnos Is Nothing Then
                        ReDim fnos(0)
                    Else
                        ReDim Preserve fnos(fnos.Length)
                    End If
                    ' Each configured CAD layer is offset by CADpaperid the same way GetRealCNO
                    ' offsets by a paper id.
                    fnos(fnos.Length - 1) = CInt(dbset.Tables(0).Rows(i).Item(0)) + CADpaperid * 100000
                Next
            End If
        End If
        dbset.Dispose()
        dbset = Nothing
    End Sub
    Public Sub GetAssistanCPTClassFno(ByVal curPaper As Integer, ByRef fnos() As Integer)
        Dim i As Integer
        Dim paperid() As Integer
        ' For every paper on the same floor (same layerfrom), appends three real layer numbers in
        ' a fixed order: ACNO, sizeFFno and SizeFno. The caller's existing entries are kept.
        paperid = GetPaperIdByFloorID(curPaper)
        If paperid Is Nothing Then Exit Sub
        For i = 0 To paperid.Length - 1 Step 1
            If fnos Is Nothing Then
                ReDim fnos(2)
            Else
                ReDim Preserve fnos(fnos.Length + 2)
            End If
            fnos(fnos.Length - 3) = GetRealCNO(paperid(i), AssistanCPTClass.ACNO)
            fnos(fnos.Length - 2) = GetRealCNO(paperid(i), SizeLenClass.sizeFFno)
            fnos(fnos.Length - 1) = GetRealCNO(paperid(i), SizeLenClass.SizeFno)
        Next
    End Sub
    '增加选择的实体 ,参数为选择的图层和图层中
    Public Sub AddSelectfnofids(ByVal Selectfnos() As Integer, ByVal fids() As Integer, ByRef refnofids As Collection, ByRef keys() As Integer, Optional ByVal IsRePaint As Boolean = False)
        Dim i As Integer, j As Integer

        Dim fno, Cpaper As Integer
        Dim fnos() As Integer
        Dim fnofids As Collection = Nothing
        Dim subfnos() As Integer
        Dim subrealfnos() As Integer
        Dim PieceCCno As Integer

        If Selectfnos Is Nothing Then Exit Sub
        If fids Is Nothing Then Exit Sub
        ' keys is cleared, then filled by Filterfnofids with each distinct fid once, in first-seen
        ' order.
        keys = Nothing
        Filterfnofids(Selectfnos, fids, fnofids, keys)
        If fnofids Is Nothing Then Exit Sub
        refnofids = New Collection
        For i = 0 To keys.Length - 1 Step 1
            subfnos = fnofids(CStr(keys(i)))
            ' The group of the fid's first fno decides both the paper and the set of sibling
            ' layers.
            fno = LayerObjectClass.GetFNO(subfnos(0))
            PieceCCno = keys(i)
            Cpaper = LayerObjectClass.GetPaperIdByFno(subfnos(0))
            fnos = Nothing
            Getfnos(fno, fnos)
            If fnos Is Nothing Then Continue For
            ReDim subrealfnos(fnos.Length - 1)
            For j = 0 To fnos.Length - 1 Step 1
                subrealfnos(j) = GetRealCNO(Cpaper, fnos(j))
                CadObj.AppendSelected(subrealfnos(j), PieceCCno, IsRePaint)
            Next
            ' Stores, per fid key, the real layer numbers the fid was selected on; a fid whose
            ' layer group is empty is skipped.
            refnofids.Add(subrealfnos, CStr(keys(i)))
        Next
    End Sub
    Public Function IsCross(ByVal upheight1 As Integer, ByVal downHeight1 As Integer, ByVal upheight2 As Integer, ByVal downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean
        ' Tests whether two vertical ranges overlap and returns the overlap height. Ranges 0..10
        ' and 2..5 give 3. Ranges that only touch (one top equals the other bottom) return False.
        ' Equal tops always return True.
        CrossHeight = 0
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
            ' With equal tops the overlap runs down to the higher bottom: tops 10 and bottoms 2
            ' and 6 give 4.
            If downHeight1 >= downHeight2 Then
                CrossHeight = upheight1 - downHeight1
            Else
                CrossHeight = upheight2 - downHeight2
            End If
            Return True
        End If
    End Function
    '设置paprid
    Public Sub SetFirstFno(ByVal fnos() As Integer, ByRef SelectFnos() As Integer)
        Dim i As Integer
        Dim fno, cpaper As Integer
        SelectFnos = Nothing
        If fnos Is Nothing Then Exit Sub
        ' The layer group comes from fnos(0), but the paper comes from CadObj.SelectFno(0), which
        ' must already be set.
        fno = LayerObjectClass.GetFNO(fnos(0))
        cpaper = LayerObjectClass.GetPaperIdByFno(CadObj.SelectFno(0))
        Dim cno As Integer = LayerObjectClass.GetFNO(fnos(0))
        Dim rfnos() As Integer = Nothing
        Getfnos(cno, rfnos)
        If rfnos Is Nothing Then Exit Sub
        ReDim SelectFnos(rfnos.Length - 1)
        For i = 0 To rfnos.Length - 1
            SelectFnos(i) = GetRealCNO(cpaper, rfnos(i))
        Next
    End Sub
    '得到墙上的相同的构件
    Public Sub GetSameCPT(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal SelectFnos() As Integer, ByRef Refnos() As Integer, ByRef Refids() As Integer)
        Dim Reftmnos() As Integer = Nothing
        Dim Reftmids() As Integer = Nothing
        ' First narrows the input to items on selectable layers (and matching door pen codes),
        ' then keeps those whose record type equals the first survivor's.
        GetStartCptFno(fnos(0), SelectFnos, fnos, fids, Reftmnos, Reftmids)
        '确定构件的类型
        If Reftmids Is Nothing Then Exit Sub
        Dim fno As Integer = fnos(0)

        Dim rec As New GraphyRec
        Dim Type As Integer = 0
        CadObj.GetRecByfid(fno, Reftmids(0), rec)
        Type = rec.type
        ReDim Refnos(0)
        Refnos(0) = Reftmnos(0)
        ReDim Refids(0)
        Refids(0) = Reftmids(0)
        Dim k As Integer
        ' All records are read from layer fnos(0), whatever layer each fid came from.
        For k = 1 To Reftmids.Length - 1 Step 1
            rec = New GraphyRec
            CadObj.GetRecByfid(fno, Reftmids(k), rec)
            If Type = rec.type Then
                ReDim Preserve Refnos(Refnos.Length)
                ReDim Preserve Refids(Refids.Length)
                Refnos(Refnos.Length - 1) = Reftmnos(k)
                Refids(Refids.Length - 1) = Reftmids(k)
            End If
        Next
    End Sub
    '设置开始选中的
    Public Sub SetStartSelectCpt(ByVal fnos() As Integer, ByVal fids() As Integer, ByVal SelectFnos() As Integer)
        If fnos Is Nothing Then Exit Sub
        ' Clears the previous selection, then chooses same-type filtering or plain filtering
        ' according to SetToolClass.IsSameCPT.
        CadObj.ClearSelected(True)

        Dim reFno() As Integer = Nothing
        Dim refid() As Integer = Nothing
        If SetToolClass.IsSameCPT Then
            GetSameCPT(fnos, fids, SelectFnos, reFno, refid)
        Else

            GetStartCptFno(fnos(0), SelectFnos, fnos, fids, reFno, refid)
        End If

        If refid Is Nothing Or reFno Is Nothing Then Exit Sub
        ' The chosen lists become the canvas's selection state, and AddSelectObj then highlights
        ' each fid on every sibling layer of SetToolClass.SelectFnos(0).
        CadObj.SelectFno = reFno
        CadObj.SelectFid = refid
        AddSelectObj(SetToolClass.SelectFnos, CadObj.SelectFid, False)
    End Sub
    Public Sub GetStartCptFno(ByVal startFno As Integer, ByVal SelectFnos() As Integer, ByVal fnos() As Integer, ByVal fids() As Integer, ByRef temfnos() As Integer, ByRef temfids() As Integer)

        If fnos Is Nothing Or fids Is Nothing Or SelectFnos Is Nothing Then Exit Sub
        Dim fno, k As Integer
        Dim obj As GraphicsBlock = Nothing
        Dim Type As Integer = 0
        ' For the door layers, the first object's PenCode acts as its kind. A PenCode of 0 falls
        ' through to the unfiltered branch, the same as any other layer.
        If LayerObjectClass.GetFNO(startFno) = DoorClass.MFCNO Or LayerObjectClass.GetFNO(startFno) = DoorClass.MCNO1 Or LayerObjectClass.GetFNO(startFno) = DoorClass.MCNO Then
            obj = CadObj.GetObjValue(startFno, fids(0))
            If obj Is Nothing Then Exit Sub
            Type = obj.PenCode
        End If
        ' Results are appended to temfnos and temfids, which are not cleared first.
        If Type <> 0 Then
            For fno = 0 To fnos.Length - 1 Step 1
                k = 0
                For k = 0 To SelectFnos.Length - 1 Step 1
                    ' The same loop-exit idiom as FilterFid: k reaching SelectFnos.Length means
                    ' this fno is not selectable.
                    If fnos(fno) = SelectFnos(k) Then Exit For
                Next
                If k < SelectFnos.Length Then
                    obj = CadObj.GetObjValue(fnos(fno), fids(fno))
                    If obj Is Nothing Then Exit Sub
                    If Type = obj.PenCode Then
                        If temfids Is Nothing Then
                            ReDim temfids(0)
                            ReDim temfnos(0)
                        Else
                            ReDim Preserve temfids(temfids.Length)
                            ReDim Preserve temfnos(temfnos.Length)
                        End If
                        temfids(temfids.Length - 1) = fids(fno)
                        temfnos(temfnos.Length - 1) = fnos(fno)
                    End If
                End If
            Next
        Else
            ' Without a door kind, every pair on a selectable layer is kept in input order.
            For fno = 0 To fnos.Length - 1 Step 1
                k = 0
                For k = 0 To SelectFnos.Length - 1 Step 1
                    If fnos(fno) = SelectFnos(k) Then Exit For
                Next
                If k < SelectFnos.Length Then
                    If temfids Is Nothing Then
                        ReDim temfids(0)
                        ReDim temfnos(0)
                    Else
                        ReDim Preserve temfids(temfids.Length)
                        ReDim Preserve temfnos(temfnos.Length)
                    End If
                    temfids(temfids.Length - 1) = fids(fno)
                    temfnos(temfnos.Length - 1) = fnos(fno)
                End If
            Next
        End If
    End Sub
    Public Function GetWallAreaObj(ByVal wfno As Integer, ByVal fid As Integer) As GraphicsBlock
        Dim pos1, Pos2 As PointDouble
        Dim obj1 As GraphicsBlock
        ' Builds the closed area of a wall from the same fid on three consecutive layers (wfno,
        ' wfno+1, wfno+2). If any object or endpoint is missing, the result is Nothing.
        obj1 = CadObj.GetObjValue(wfno, fid)
        If obj1 Is Nothing Then Return Nothing
        pos1 = New PointDouble
        Pos2 = New PointDouble
        obj1.GetBegEndPoint(pos1, Pos2)
        If IsPtDblNothing(pos1) Or IsPtDblNothing(Pos2) Then Return Nothing
        Dim obj2 As GraphicsBlock
        obj2 = CadObj.GetObjValue(wfno + 1, fid)
        If obj2 Is Nothing Then Return Nothing
        Dim pos3, pos4 As PointDouble
        pos3 = New PointDouble
        pos4 = New PointDouble
        obj2.GetBegEndPoint(pos3, pos4)
        If IsPtDblNothing(pos3) Or IsPtDblNothing(pos4) Then Return Nothing
        Dim obj3 As GraphicsBlock
        obj3 = CadObj.GetObjValue(wfno + 2, fid)
        If obj3 Is Nothing Then Return Nothing
        Dim pos5, pos6 As PointDouble
        pos5 = New PointDouble
        pos6 = New PointDouble
        obj3.GetBegEndPoint(pos5, pos6)
        If IsPtDblNothing(pos5) Or IsPtDblNothing(pos6) Then Return Nothing
        If TypeOf (obj2) Is PolyLineBlock Then
            ' Straight walls give one closed seven-point ring: the second-layer line, across to
            ' the first layer's end, back along the third-layer line, and round to the start, with
            ' the first point repeated to close it.
            Dim ps(6) As PointDouble
            ps(0) = pos3
            ps(1) = pos4
            ps(2) = Pos2
            ps(3) = pos6
            ps(4) = pos5
            ps(5) = pos1
            ps(6) = ps(0)
            Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ps)
            Return obj
        ElseIf TypeOf (obj2) Is ArcBlock Then
            ' Curved walls are assembled from four connecting segments plus the second- and
            ' third-layer arcs. Any other kind of second-layer object returns Nothing.
            Dim lineObj(3) As PolyLineBlock, ArcObj(1) As ArcBlock
            lineObj(0) = LayerObjectClass.ConstructGraphy(pos3, pos1)
            lineObj(1) = LayerObjectClass.ConstructGraphy(pos1, pos5)
            lineObj(2) = LayerObjectClass.ConstructGraphy(pos4, Pos2)
            lineObj(3) = LayerObjectClass.ConstructGraphy(Pos2, pos6)
            ArcObj(0) = obj2
            ArcObj(1) = obj3
            Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy(lineObj, ArcObj)
            Return obj
        End If
        Return Nothing
    End Function
    '得到所选择构件的颜色
    Public Function GetSrcPenColor(ByVal className As String) As Drawing.Pen
        Dim R, G, B As Integer
        Dim dbset As DataSet = Nothing
        Dim Color As Drawing.Color
        Dim userpen As Drawing.Pen
        ' Finds the pen whose id equals the class's pencode among the pens of the class's layer,
        ' and returns a pen in that colour.
        Dim sqlstr As String = "select c.pencolorr, c.pencolorg, c.pencolorb from prj_layer_sub a ,prj_layer_fno b ,prj_layer_pen c where a.name=? and a.layername=b.name and b.fno=c.fno and a.pencode=c.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        g_db.QueryInterfacePara(sqlstr, dbset, "")
        ' With no match the shared Pens.White is returned; a system pen like this must not be
        ' disposed, while the new pen below belongs to the caller.
        If dbset.Tables(0).Rows.Count = 0 Then Return Drawing.Pens.White
        R = CInt(dbset.Tables(0).Rows(0).Item("pencolorr"))
        G = CInt(dbset.Tables(0).Rows(0).Item("pencolorg"))
        B = CInt(dbset.Tables(0).Rows(0).Item("pencolorb"))
        Color = Drawing.Color.FromArgb(R, G, B)
        userpen = New Drawing.Pen(Color)
        Return userpen
    End Function
    '判断绘制到的实体是否重合
    Public Function IsCoincide(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal penCode As Integer) As Boolean
        Dim Mbr As New MBRVar
        Dim ObjGraphy() As GraphicsBlock = Nothing
        If Graphy Is Nothing Then Return False
        ' Searches the objects in the graphic's bounding box on layer fno for one with the same
        ' pen code lying on it. Any non-polyline input is handled as an ArcBlock.
        If TypeOf Graphy Is PolyLineBlock Then
            Dim ps() As PointDouble
            ReDim ps(1)
            ps = CType(Graphy, PolyLineBlock).ps
            LayerObjectClass.GetMbrValue(Graphy, Mbr)
            LayerObjectClass.GetGraphyByMBR(CadObj, Mbr, fno, ObjGraphy)
            If ObjGraphy Is Nothing Then Exit Function
            Dim Temobj As GraphicsBlock
            For Each Temobj In ObjGraphy
                If TypeOf Temobj Is PolyLineBlock And Temobj.PenCode = penCode Then
                    Dim PolyPt() As PointDouble
                    ReDim PolyPt(1)
                    PolyPt = CType(Temobj, PolyLineBlock).ps
                    ' Compares only the first two points of each polyline, so multi-segment lines
                    ' are judged by their first segment.
                    If IsLineAtLine(PolyPt(0), PolyPt(1), ps(0), ps(1)) = True Then
                        Return True
                    End If
                End If
            Next
        Else
            Dim arc As ArcBlock = Graphy
            LayerObjectClass.GetMbrValue(Graphy, Mbr)
            LayerObjectClass.GetGraphyByMBR(CadObj, Mbr, fno, ObjGraphy)
            If ObjGraphy Is Nothing Then Exit Function
            Dim Temobj As GraphicsBlock, Temarc As ArcBlock
            For Each Temobj In ObjGraphy
                If TypeOf Temobj Is ArcBlock And Temobj.PenCode = penCode Then
                    Temarc = New ArcBlock
                    Temarc = Temobj
                    ' Both arcs are turned back from stored to drawn angles with 360 - EndAng and
                    ' 360 - StartAng before being compared.
                    If IsArcAtArc(GetOriginPtByMbr(arc.DblMbr), GetRadiusByMbr(arc.DblMbr), 360 - arc.EndAng, 360 - arc.StartAng, GetOriginPtByMbr(Temarc.DblMbr), GetRadiusByMbr(Temarc.DblMbr), 360 - Temarc.EndAng, 360 - Temarc.StartAng) = True Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function
    Public Function IsSameArea(ByVal Graphy As GraphicsBlock, ByVal fno As Integer, ByVal pencode As Integer) As Boolean
        Dim Mbr As New MBRVar
        If Graphy Is Nothing Then Return False
        ' Like IsCoincide but for any graphic type, with the equality test left to
        ' LayerObjectClass.IsSameGraphy.
        LayerObjectClass.GetMbrValue(Graphy, Mbr)
        Dim objgraphy() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, Mbr, fno, objgraphy)
        If objgraphy Is Nothing Then Return False
        Dim obj As GraphicsBlock
        For Each obj In objgraphy
            If obj.PenCode = pencode Then

                If LayerObjectClass.IsSameGraphy(Graphy, obj) = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Public Function IsTWall(ByVal type As Integer) As Boolean
        If type = 0 Then Return False
        ' Type 0 is never a wall. Otherwise the class name found for the type's library id is
        ' compared with three fixed names.
        Dim classname As String = Func.DBOperationClass.GetClassNameByPubid(Func.DBOperationClass.GetPubId(type))
        If classname = "砼外墙" Or classname = "砼内墙" Or classname = "电梯井墙" Then
            Return True
        End If
        Return False
    End Function
    Public Sub DrawColseLineArc1(ByVal lineShapes() As LineShape, ByVal ArcShapes() As ArcShape)

        ' Draws the shapes onto the current paper's TCNO temp layer through a GirderBreakClass
        ' helper that shares this canvas: arcs first, then lines.
        Dim junk As New GirderBreakClass
        junk.CadObj = Me.CadObj
        junk.fno = Me.GetRealCNO(BaseComponet.TCNO)

        '1.画弧
        If Not ArcShapes Is Nothing Then
            Dim i As Integer
            For i = 0 To ArcShapes.Length - 1 Step 1
                junk.DrawArc(ArcShapes(i).OriginPt, ArcShapes(i).Radius, ArcShapes(i).StartAngle, ArcShapes(i).EndAngle, 0)
            Next
        End If

        '2.画线

        If Not lineShapes Is Nothing Then
            Dim i As Integer
            For i = 0 To lineShapes.Length - 1 Step 1
                junk.DrawLine(lineShapes(i).Pt1, lineShapes(i).pt2, 0)
            Next
        End If
    End Sub
    '在真实屏幕上画
    Public Sub DrawSrc(ByVal ps() As PointDouble, ByVal srcPen As Drawing.Pen)
        If ps Is Nothing Then Exit Sub
        Dim p1, p2 As Point
        Dim i As Integer
        ' Draws straight onto the canvas Graphics in screen coordinates, with nothing stored in a
        ' layer, so the next repaint removes it. Each pair of consecutive points becomes one
        ' segment.
        For i = 0 To ps.Length - 2 Step 1
            p1 = PointDblToPoint(CadObj.RealToSrc(ps(i)))
            p2 = PointDblToPoint(CadObj.RealToSrc(ps(i + 1)))
            CadObj.g.DrawLine(srcPen, p1, p2)
        Next
    End Sub
    Public Sub DrawSrc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal sAng As Double, ByVal eAng As Double, ByVal userpen As Drawing.Pen)

        Dim pa As Double
        Dim pt1 As New PointDouble
        ' The screen radius comes from converting a point one world radius left of the centre.
        ' If the radius shrinks to zero pixels, nothing is drawn.
        pt1.X = OriginPt.X - Radius
        pt1.Y = OriginPt.Y
        OriginPt = CadObj.RealToSrc(OriginPt)
        pt1 = CadObj.RealToSrc(pt1)
        Radius = CalcDistance(pt1, OriginPt)
        If Radius = 0 Then Return
        ' GDI+ DrawArc takes a start angle and a sweep. The span is mirrored here as 360 minus
        ' each end, with the ends swapped: 30..90 becomes start 270 and sweep 60.
        pa = 0
        pa = 360 - eAng
        eAng = 360 - sAng
        sAng = pa
        pa = eAng - sAng
        CadObj.g.DrawArc(userpen, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(sAng), CSng(pa))
    End Sub
    '在真实屏幕上画graphy
    Public Sub DrawSrc(ByVal graphy As GraphicsBlock)
        If graphy Is Nothing Then
            Exit Sub
        End If
        ' A new green pen is created on every call.
        Dim color1 As Drawing.Color = Drawing.Color.FromArgb(0, 255, 0)
        Dim userpen As New Drawing.Pen(color1)
        If TypeOf (graphy) Is PolyLineBlock Then
            DrawSrc(CType(graphy, PolyLineBlock).ps, userpen)
        ElseIf TypeOf (graphy) Is ArcBlock Then
            Dim OriginPt As PointDouble
            Dim Radius As Double
            Dim sAng As Double
            Dim eAng As Double
            OriginPt = GetOriginPtByMbr(graphy.DblMbr)
            Radius = GetRadiusByMbr(graphy.DblMbr)
            sAng = 360 - CType(graphy, ArcBlock).EndAng
            eAng = 360 - CType(graphy, ArcBlock).StartAng
            DrawSrc(OriginPt, Radius, sAng, eAng, userpen)
        Else
            If TypeOf (graphy) Is UnionBlock Then
                Dim k As Integer
                For k = 1 To CType(graphy, UnionBlock).data.Count Step 1
                    Dim tem As GraphicsBlock = CType(graphy, UnionBlock).data(k)
                    If TypeOf (tem) Is PolyLineBlock Then
                        Dim pt1, pt2 As Point
                        pt1 = PointDblToPoint(CadObj.RealToSrc(CType(tem, PolyLineBlock).ps(0)))
                        pt2 = PointDblToPoint(CadObj.RealToSrc(CType(tem, PolyLineBlock).ps(1)))
                        CadObj.g.DrawLine(userpen, pt1, pt2)
                    Else
                        Dim OriginPt As PointDouble
                        Dim Radius As Double
                        Dim sAng As Double
                        Dim eAng As Double
                        OriginPt = GetOriginPtByMbr(tem.DblMbr)
                        Radius = GetRadiusByMbr(tem.DblMbr)
                        eAng = 360 - CType(tem, ArcBlock).EndAng
                        sAng = 360 - CType(tem, ArcBlock).StartAng
                        ' Union arcs are converted the same way as the single-arc branch; only the
                        ' local variable names are swapped. Union lines draw only their first two
                        ' points.
                        DrawSrc(OriginPt, Radius, eAng, sAng, userpen)

                    End If
                Next
            ElseIf TypeOf (graphy) Is EllipseBlock Then
                Dim OriginPt As PointDouble
                Dim Radius As Double
                OriginPt = GetOriginPtByMbr(graphy.DblMbr)
                Radius = GetRadiusByMbr(graphy.DblMbr)
                ' Circles are drawn as a full 0..360 span, which becomes start 0 with sweep 360
                ' after the mirroring.
                DrawSrc(OriginPt, Radius, 0, 360, userpen)
            End If
        End If
    End Sub

End Class
