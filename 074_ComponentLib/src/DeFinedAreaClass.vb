' Runs an interactive CAD command that defines a named custom area. The user enters a name, draws
' a closed outline with the DrawAreaModleClass helper, then picks an insertion point, and the
' outline is written to the pub_cpt_graphy tables as signed offsets from that point. Control moves
' Init, TextEnter (name), LeftClick/MouseMove/RightClick (drawing, delegated to DrawAreaObj),
' RightClick (closing the region into Lines and Arcs), and LeftClick again (insertion point, then
' Drawbmp saves it). The phase flags IsEnterName and IsEnterPt decide which step a mouse event
' belongs to. The fields Lines, Arcs, InsertPt, MapId and the Param cache carry the area from one
' step to the next.
Imports System.Drawing
Imports CadLib
Imports CadLib.ToolInfo
Imports CadLib.TipType
Imports CadLib.CursorType
Imports Func
Imports CPT3D
Public Class DeFinedAreaClass

    Inherits BaseComponet
    Public InsFno As Integer
    ''' <summary>
    ''' Insertion point in drawing coordinates, taken on the final left click; SetDefindAreaObj may
    ''' rotate it in place with the outline, and every saved offset is measured from it.
    ''' </summary>
    Private InsertPt As PointDouble = New PointDouble
    Dim name As String = ""
    ''' <summary>
    ''' True while the command waits for the area name; LeftClick and RightClick ignore clicks in
    ''' this phase, and TextEnter consumes the next text as the name.
    ''' </summary>
    Dim IsEnterName As Boolean = True
    ''' <summary>
    ''' True once a single closed region has been captured, so that the next left click is read as
    ''' the insertion point rather than being passed to DrawAreaObj.
    ''' </summary>
    Private IsEnterPt As Boolean = False
    ''' <summary>
    ''' Only the size of this bitmap is used: 300 by 200 sets the frame for the scale in Drawbmp and
    ''' the pixel mapping in TransPoint.
    ''' </summary>
    Private bmp As New Bitmap(300, 200)
    ''' <summary>
    ''' Offsets already written as graphy parameters, each with its id and axis flag (IsX 1 for X, 0
    ''' for Y); an offset within 0.1 of a cached one on the same axis reuses that id instead of
    ''' adding a row.
    ''' </summary>
    Dim Param As ZDYPapram() = Nothing
    ''' <summary>
    ''' Id of the graphic currently being saved; it is the pid for every parameter row and ZDY row
    ''' that Drawbmp, SaveLine and SaveArc insert.
    ''' </summary>
    Dim MapId As Integer = 0
    Dim DrawAreaObj As DrawAreaModleClass
    ''' <summary>
    ''' Lines and Arcs hold the straight edges and arcs of the one closed region that RightClick
    ''' accepted; SetInitState clears them and Drawbmp reads them.
    ''' </summary>
    Dim Lines As LineShape() = Nothing
    Dim Arcs As ArcShape() = Nothing
    '0代表定义区域，1代表删除区域，
    Public Shared defindType As Integer = 0

    ''' <summary>
    ''' Init branches on the shared defindType and acts only for the values 1 and 2. For 1 it builds
    ''' a fresh drawing helper on a temporary layer and enters the naming phase. For 2 it runs the
    ''' area dialog and then cancels the command at once.
    ''' </summary>
    Public Overrides Sub Init()
        If defindType = 1 Then
            DrawAreaObj = New DrawAreaModleClass()
            DrawAreaObj.subInit(CadObj, False)
            InitLayer("临时图层")
            SetInitState()
            CadObj.Repaint(1)
        ElseIf defindType = 2 Then
            Dim Dlg As New DefindAreaDlg
            ' Cancelling the dialog returns with no redraw and no Esc, so the command state is
            ' left as it was.
            If Dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Dlg.Dispose() : Return
            Dlg.Close()
            Dlg.Dispose()
            '如果编号改变之后，重新定义
            If g_ProperParam.IsZDYArea Then
                ' After a confirmed dialog, the map form is shown for the current PubID, and the
                ' flag is cleared so that a later run redraws only, unless something sets the flag
                ' again.
                Dim MapFormClassObj As New MapFormClass
                MapFormClassObj.ShowMapFormDlg(g_ProperParam.PubID, 0, g_db)
                g_ProperParam.IsZDYArea = False
            Else
                '否则只重绘
                g_ProperParam.RaiseProPer(True, 0)
            End If
            ' Sends Esc. When this branch runs with no drawing helper, KeyPress goes directly to
            ' DeleteTempDrawing and ResetState.
            KeyPress(27)
        End If
    End Sub

    ''' <summary>
    ''' The first text entered becomes the area name. Every later entry, such as a typed coordinate
    ''' or length, is passed to the drawing helper.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If IsEnterName Then
            name = Value1
            IsEnterName = False
            ' Switching to the polygon tool starts the outline-drawing phase; the tip is cleared
            ' because the helper shows its own prompts from here on.
            CadObj.SetTool(ToolInfo_Polygon, Nothing, True)
            CadObj.SetTipInfo(TipType_None, "", "")
            Return
        End If
        DrawAreaObj.subTextEnter(Value1, Value2)
    End Sub

    ''' <summary>
    ''' In the drawing phase a left click adds a vertex through DrawAreaObj. In the insertion phase
    ''' it fixes InsertPt, saves the area, tears down the temporary graphics, and then opens the map
    ''' form or raises a property refresh.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsEnterName Then
            Return
        End If
        If IsEnterPt = False Then
            DrawAreaObj.subLeftClick(X, Y, ret)
        Else
            ' TraceReal(0) gives the picked point in drawing units, not screen pixels; all saved
            ' offsets depend on it.
            InsertPt = CadObj.TraceReal(0)
            ' Drawbmp must run before the cleanup calls, while Lines, Arcs, name and InsertPt
            ' still describe the region just closed.
            Drawbmp(Lines, Arcs)
            DeleteTempDrawing()
            ResetState()
            CadObj.Repaint(1)
            ' This is the same choice Init makes after its dialog, but the IsZDYArea flag is not
            ' cleared here.
            If g_ProperParam.IsZDYArea Then
                Dim MapFormClassObj As New MapFormClass
                MapFormClassObj.ShowMapFormDlg(g_ProperParam.PubID, 0, g_db)
            Else
                g_ProperParam.RaiseProPer(True, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any key the drawing helper does not handle (subKeyPress returns False), or any key when no
    ''' helper exists, cancels the command by removing temporary graphics and resetting state.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If DrawAreaObj Is Nothing Then
            DeleteTempDrawing()
            ResetState()
        Else
            If DrawAreaObj.subKeyPress(key) = False Then
                DeleteTempDrawing()
                ResetState()
            End If
        End If
    End Sub

    ''' <summary>
    ''' DrawAreaObj exists only after Init has run with defindType 1, so mouse moves before that are
    ''' ignored.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If DrawAreaObj Is Nothing Then
            Return
        End If
        DrawAreaObj.subMouseMove(p)
    End Sub

    ''' <summary>
    ''' Leaving the command always removes the temporary drawing and clears state, whatever phase it
    ''' was in.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Right click ends the current outline. If the helper refuses (False), the command is
    ''' cancelled as if Esc were pressed. Otherwise the helper's segments are split into closed
    ''' regions, and exactly one region moves the command to the insertion-point phase.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If IsEnterName Then
            Return
        Else
            If DrawAreaObj.subRightClick(X, Y, ret) = False Then
                DrawAreaObj.InitParam()
                DrawAreaObj.ClearParam()
                KeyPress(27)
            Else
                Dim colses() As Collection = Nothing
                ' CreateArea fills colses with one Collection per closed region it finds; Nothing
                ' means no closed region was formed.
                DrawAreaObj.CreateArea(colses)
                If colses IsNot Nothing Then
                    '如果闭合区域只有一个的话，则求出LineShape数组和ArcShape数组
                    If colses.Length > 1 Then
                        ' More than one region means the strokes cross, so the outline is
                        ' discarded and Init restarts the command from the naming phase.
                        MsgBox("定义的区域有交叉，请重新定义", MsgBoxStyle.Information, "三维算量")
                        DrawAreaObj.ClearParam()
                        Init()
                        CadObj.Repaint(1)
                        Return
                    End If
                    '求出某个闭合区域的所有线和圆弧
                    GetLinesArcs(colses(0), Lines, Arcs)
                    ' Draws the captured outline as a preview on the temporary layer, so the user
                    ' can see it while choosing the insertion point.
                    DrawAssistan(Lines, Arcs)
                    DrawAreaObj.ClearParam()
                    DrawAreaObj.InitParam()
                    CadObj.SetTipInfo(TipType_Normal, "请输入插入点", "")
                    ' From now on LeftClick takes the insertion-point path, and the point tool
                    ' lets the user pick a single location.
                    IsEnterPt = True
                    CadObj.SetTool(ToolInfo_Point, Nothing, True)
                    CadObj.Repaint(1)
                Else
                    '点右键删除前面的步骤用Esc代替
                    DrawAreaObj.InitParam()
                    DrawAreaObj.ClearParam()
                    DeleteTempDrawing()
                    ResetState()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns each LineShape into a polyline block and each ArcShape into an arc block, then hands
    ''' both arrays to ApendAssistan. An array stays Nothing when its input is Nothing or empty.
    ''' </summary>
    Private Sub DrawAssistan(ByVal lineObjs() As LineShape, ByVal arcObjs() As ArcShape)
        Dim Pls() As PolyLineBlock = Nothing
        Dim ArcBlocks() As ArcBlock = Nothing
        If lineObjs IsNot Nothing Then
            Dim i As Integer = 0
            For i = 0 To lineObjs.Length - 1
                If Pls Is Nothing Then
                    ReDim Pls(0)
                Else
                    ' The array grows by one slot per item: with three lines the bounds go 0, then
                    ' 1, then 2, and each new block fills the last slot.
                    ReDim Preserve Pls(Pls.Length)
                End If
                Pls(Pls.Length - 1) = LayerObjectClass.ConstructGraphy(lineObjs(i).Pt1, lineObjs(i).Pt2)
            Next
        End If
        If arcObjs IsNot Nothing Then
            Dim i As Integer = 0
            For i = 0 To arcObjs.Length - 1
                If ArcBlocks Is Nothing Then
                    ReDim ArcBlocks(0)
                Else
                    ReDim Preserve ArcBlocks(ArcBlocks.Length)
                End If
                ArcBlocks(ArcBlocks.Length - 1) = ArcObj(arcObjs(i).OriginPt, arcObjs(i).Radius, arcObjs(i).StartAngle, arcObjs(i).EndAngle)
            Next
        End If
        ApendAssistan(Pls, ArcBlocks)
    End Sub

    ''' <summary>
    ''' Adds the preview lines and arcs as one union record on the layer GetRealCNO resolves from
    ''' TCNO. Nothing is added when both arrays are Nothing.
    ''' </summary>
    Private Sub ApendAssistan(ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock)
        If lineObjs Is Nothing And ArcObjs Is Nothing Then
            Return
        End If
        Dim Record As New GraphyRec
        ' Each preview record takes a new fid from the project sequence, so it does not collide
        ' with existing graphics.
        Record.fid = ProjFid.NextVal
        Record.type = 0
        AddUnion(GetRealCNO(TCNO), Record, CadObj, lineObjs, ArcObjs, 0, 0)
    End Sub


    ''' <summary>
    ''' Reads the graphics referenced by one region collection and appends them to the ByRef arrays.
    ''' Polyline blocks become LineShapes from their begin and end points; every other block is cast
    ''' to ArcBlock. Existing array contents are kept, so the caller must pass cleared arrays.
    ''' </summary>
    Private Sub GetLinesArcs(ByVal colse As Collection, ByRef Lines() As LineShape, ByRef Arcs() As ArcShape)
        '遍历该区域的所有线和圆弧，将线和圆弧分别定义成LineShape和ArcShape
        Dim Graphy As GraphicsBlock = Nothing
        ' Items are read from index 2 onward; the region collection's first item, at index 1, is
        ' skipped.
        For i As Integer = 2 To colse.Count
            Graphy = CadObj.GetObjValue(CType(colse(i), UserPoint).fno, CType(colse(i), UserPoint).fid)
            ' A reference whose graphic cannot be found is skipped rather than ending the loop.
            If Graphy Is Nothing Then Continue For
            If TypeOf (Graphy) Is PolyLineBlock Then
                Dim p1, p2 As PointDouble
                Graphy.GetBegEndPoint(p1, p2)
                If Lines Is Nothing Then
                    ReDim Lines(0)
                Else
                    ReDim Preserve Lines(Lines.Length)
                End If
                Lines(Lines.Length - 1).Pt1 = p1
                Lines(Lines.Length - 1).Pt2 = p2
            Else
                If Arcs Is Nothing Then
                    ReDim Arcs(0)
                Else
                    ReDim Preserve Arcs(Arcs.Length)
                End If
                Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(Graphy.DblMbr)
                Dim RaduisBig As Double = ComponentMath.GetRadiusByMbr(Graphy.DblMbr)
                ' For an arc, the centre and radius come from its bounding rectangle, and the
                ' angles are mirrored and swapped. For example, StartAng 30 and EndAng 90 give
                ' StartAngle 270 and EndAngle 330.
                Dim StartAngle As Double = 360 - CType(Graphy, ArcBlock).EndAng
                Dim EndAngle As Double = 360 - CType(Graphy, ArcBlock).StartAng
                Arcs(Arcs.Length - 1).OriginPt = OriginPt
                Arcs(Arcs.Length - 1).Radius = RaduisBig
                Arcs(Arcs.Length - 1).StartAngle = StartAngle
                Arcs(Arcs.Length - 1).EndAngle = EndAngle
            End If
        Next
    End Sub

    ''' <summary>
    ''' Computes the bounding rectangle of all line endpoints, arc start and end points, and the
    ''' insertion point. Only arc endpoints are gathered, not intermediate points on the arc. With
    ''' no lines and no arcs, mbr is returned unchanged.
    ''' </summary>
    Private Sub GetRectArea(ByVal Lineobjs() As LineShape, ByVal ArcObjs() As ArcShape, ByVal InsertPt As PointDouble, ByRef mbr As MBRVar)
        Dim pts() As PointDouble = Nothing
        If Lineobjs IsNot Nothing Then
            For i As Integer = 0 To Lineobjs.Length - 1
                If pts Is Nothing Then
                    ReDim pts(1)
                Else
                    ' Each shape adds two slots: after one line pts has 2 elements, and after the
                    ' next ReDim it has 4, with the new pair written to the last two slots.
                    ReDim Preserve pts(pts.Length + 1)
                End If
                pts(pts.Length - 2) = Lineobjs(i).Pt1
                pts(pts.Length - 1) = Lineobjs(i).Pt2
            Next
        End If
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                If pts Is Nothing Then
                    ReDim pts(1)
                Else
                    ReDim Preserve pts(pts.Length + 1)
                End If
                pts(pts.Length - 2) = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                pts(pts.Length - 1) = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).EndAngle, ArcObjs(i).Radius)
            Next
        End If
        If pts Is Nothing Then Return
        ' One extra slot is added so that the insertion point always lies inside the rectangle,
        ' even when it was picked outside the outline.
        ReDim Preserve pts(pts.Length)
        pts(pts.Length - 1) = InsertPt
        LayerObjectClass.GetMbrValue(pts, mbr)
    End Sub

    ''' <summary>
    ''' True only when the component class name for pubId exactly matches the isolated-foundation
    ''' (pile cap) class name; Drawbmp then adds a default height parameter.
    ''' </summary>
    Private Function IsDLJC(ByVal pubId As Integer) As Boolean
        Dim clsName As String = DBOperationClass.GetClassNameByPubid(pubId)
        If clsName = "独立基础(桩承台)" Then
            Return True
        End If
        Return False
    End Function

    '调用ComponentMath类计算是否有正交90度的情况，如果有则将所有线和圆弧位置偏移
    Private Sub SetDefindAreaObj(ByRef LineShapes() As LineShape, ByRef ArcShapes() As ArcShape, ByRef InsertPt As PointDouble)
        ' Builds a union graphic from the shapes. The shapes stay as they are if a horizontal edge
        ' is followed directly by a 90 degree edge. Otherwise, at the first polyline whose angle
        ' plus 90 matches an earlier polyline's angle, the union and InsertPt are rotated by minus
        ' that angle about the line's start point, and both arrays are rebuilt from the rotated
        ' union. Arcs never take part in the angle checks.
        Dim diffAngles() As Double = Nothing
        Dim PolyLineObj() As PolyLineBlock = Nothing
        Dim ArcObj() As ArcBlock = Nothing
        If LineShapes IsNot Nothing Then
            ReDim PolyLineObj(LineShapes.Length - 1)
            For i As Integer = 0 To LineShapes.Length - 1
                PolyLineObj(i) = LayerObjectClass.ConstructGraphy(LineShapes(i).Pt1, LineShapes(i).Pt2)
            Next
        End If
        ArcObj = Nothing
        If ArcShapes IsNot Nothing Then
            ReDim ArcObj(ArcShapes.Length - 1)
            For i As Integer = 0 To ArcShapes.Length - 1
                ArcObj(i) = LayerObjectClass.ConstructGraphy(ArcShapes(i).OriginPt, ArcShapes(i).Radius, ArcShapes(i).StartAngle, ArcShapes(i).EndAngle)
            Next
        End If
        ' Both arrays may be Nothing; the later loops index data only when the result is a
        ' UnionBlock.
        Dim ug As GraphicsBlock = LayerObjectClass.ConstructGraphy(PolyLineObj, ArcObj)
        If TypeOf (ug) Is UnionBlock Then
            ' This first pass compares each element with the next one, so it stops one short of
            ' the end; a horizontal line followed by a line at 90 degrees is taken as already
            ' aligned, and the method returns.
            For i As Integer = 1 To CType(ug, UnionBlock).data.Count - 1
                If TypeOf (CType(ug, UnionBlock).data(i)) Is PolyLineBlock Then
                    Dim p1 = CType(CType(ug, UnionBlock).data(i), PolyLineBlock).ps(0)
                    Dim p2 = CType(CType(ug, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Dim angle As Double = ComponentMath.GetLineAngle(p1, p2) '获取两点间角度
                    If ComponentMath.IsSameAngle(angle, 0) Then
                        Dim ugQF_k As GraphicsBlock = CType(ug, UnionBlock).data(i + 1) '获取下一个对象
                        If TypeOf (ugQF_k) Is PolyLineBlock Then
                            Dim k1 = CType(ugQF_k, PolyLineBlock).ps(0)
                            Dim k2 = CType(ugQF_k, PolyLineBlock).ps(1)
                            Dim an As Double = ComponentMath.GetLineAngle(k1, k2) '获取两点间角度
                            If ComponentMath.IsSameAngle(an, angle + 90) Then '下一个对象与当前对象成90度,表示没有逆时针
                                Return
                            End If
                        End If
                    End If
                ElseIf TypeOf (CType(ug, UnionBlock).data(i)) Is ArcBlock Then

                End If
            Next
        End If
        If TypeOf (ug) Is UnionBlock Then

            ' The second pass records each polyline's angle in diffAngles and compares it against
            ' every angle recorded before it.
            For i As Integer = 1 To CType(ug, UnionBlock).data.Count
                If TypeOf (CType(ug, UnionBlock).data(i)) Is PolyLineBlock Then
                    Dim p1 = CType(CType(ug, UnionBlock).data(i), PolyLineBlock).ps(0)
                    Dim p2 = CType(CType(ug, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Dim angle As Double = ComponentMath.GetLineAngle(p1, p2) '获取两点间角度
                    If diffAngles Is Nothing Then
                        ReDim diffAngles(0)
                        diffAngles(0) = angle
                    Else
                        For j As Integer = 0 To diffAngles.Length - 1
                            ' For example, an earlier edge at 120 degrees and the current edge at
                            ' 30 degrees match, since 30 + 90 = 120. Rotating by -30 turns the
                            ' current edge horizontal and the earlier edge vertical.
                            If ComponentMath.IsSameAngle(diffAngles(j), angle + 90) Then
                                '将所有线和圆弧偏置到角度angle位置
                                ug = LayerObjectClass.GetRotateObj(ug, -angle, p1)
                                ' The insertion point is rotated about the same pivot, so the
                                ' offsets computed later keep their geometry.
                                ComponentMath.RotatePoint(InsertPt, -angle, p1)
                                ' Both arrays are rebuilt from the rotated union, using the same
                                ' arc angle mirroring as GetLinesArcs, so the caller's references
                                ' now point at the rotated shapes.
                                LineShapes = Nothing
                                ArcShapes = Nothing
                                For Each obj As GraphicsBlock In CType(ug, UnionBlock).data
                                    If TypeOf (obj) Is PolyLineBlock Then
                                        Dim pt1 As New PointDouble
                                        Dim pt2 As New PointDouble
                                        obj.GetBegEndPoint(pt1, pt2)
                                        If LineShapes Is Nothing Then
                                            ReDim LineShapes(0)
                                        Else
                                            ReDim Preserve LineShapes(LineShapes.Length)
                                        End If
                                        LineShapes(LineShapes.Length - 1).Pt1 = pt1
                                        LineShapes(LineShapes.Length - 1).Pt2 = pt2
                                    Else
                                        Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                                        Dim RaduisBig As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                                        Dim StartAngle As Double = 360 - CType(obj, ArcBlock).EndAng
                                        Dim EndAngle As Double = 360 - CType(obj, ArcBlock).StartAng
                                        If ArcShapes Is Nothing Then
                                            ReDim ArcShapes(0)
                                        Else
                                            ReDim Preserve ArcShapes(ArcShapes.Length)
                                        End If
                                        ArcShapes(ArcShapes.Length - 1).OriginPt = OriginPt
                                        ArcShapes(ArcShapes.Length - 1).Radius = RaduisBig
                                        ArcShapes(ArcShapes.Length - 1).StartAngle = StartAngle
                                        ArcShapes(ArcShapes.Length - 1).EndAngle = EndAngle
                                    End If
                                Next
                                Return
                            End If
                        Next
                        ' Only angles with no perpendicular partner found so far are appended, so
                        ' the first perpendicular pair found in element order decides the
                        ' rotation.
                        ReDim Preserve diffAngles(diffAngles.Length)
                        diffAngles(diffAngles.Length - 1) = angle
                    End If

                ElseIf TypeOf (CType(ug, UnionBlock).data(i)) Is ArcBlock Then

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the captured area. It aligns the shapes, fits their bounding box into the bitmap
    ''' frame, creates the graphic row, and writes one ZDY row for each line and arc. LineObjs and
    ''' ArcObjs are reassigned by SetDefindAreaObj, but the Lines and Arcs fields passed in are not.
    ''' </summary>
    Private Sub Drawbmp(ByVal LineObjs() As LineShape, ByVal ArcObjs() As ArcShape)
        '如果有一个线和另一个线成90度时，则按下的逆时针点到90度另一条线的右边距离。
        SetDefindAreaObj(LineObjs, ArcObjs, InsertPt)

        Dim id As Integer
        Dim mbr As New MBRVar
        GetRectArea(LineObjs, ArcObjs, InsertPt, mbr)
        ' Extents are converted to Integer, so fractional drawing units are rounded away before
        ' the scale is computed.
        Dim offsetx As Integer = mbr.XMax - mbr.XMin
        Dim offsety As Integer = mbr.YMax - mbr.YMin
        Dim pt As New PointDouble
        Dim Rate As Double
        Dim rate1 As Single
        ' The scale is units per pixel, with a 60 by 40 pixel margin, and the larger axis ratio
        ' wins. For example, extents of 4800 by 2400 give 4800/240 = 20 and 2400/160 = 15, so Rate
        ' is 20.
        Rate = CSng(offsetx / (bmp.Width - 60))
        rate1 = offsety / (bmp.Height - 40)
        If rate1 > Rate Then Rate = rate1
        pt.X = (mbr.XMax + mbr.XMin) / 2
        pt.Y = (mbr.YMax + mbr.YMin) / 2
        ' The next custom-graphic id is fetched before any insert, because every parameter row
        ' below uses it as the pid.
        MapId = ZDYAreaClass.GetZDYGraphyNextId

        '将信息插入图形参数表和图形表
        id = DBOperationClass.GetCptClassID(g_ProperParam.PubID)
        ' The graphic row links the component class of the current PubID with MapId and the
        ' entered name.
        DBOperationClass.Insertpub_cpt_graphy(id, MapId, name)
        '循环将线插入到参数表中
        If LineObjs IsNot Nothing Then
            For i As Integer = 0 To LineObjs.Length - 1
                SaveLine(pt, Rate, LineObjs(i))
            Next
        End If
        '循环将圆弧插入到参数表中
        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1
                SaveArc(pt, Rate, ArcObjs(i))
            Next
        End If
        '如果是独立基础(桩承台)，插入一个默认的承台高度值
        Dim isDvJC As Boolean = IsDLJC(g_ProperParam.PubID)
        If isDvJC Then
            Dim fxpbfront As New Font("arial", 10)
            fxpbfront.Dispose()
            ' The id for the default 200 is taken after all line and arc parameters are inserted,
            ' so it follows them; the ZDY row of type 2 points both of its first two slots at that
            ' one parameter.
            Dim InsertId As Integer = GetNextIdbyPid(MapId)
            DBOperationClass.Insertpub_cpt_graphy_param(MapId, InsertId, 200)
            DBOperationClass.Insertpub_cpt_ZDYgraphy_param(MapId, 2, InsertId, InsertId, 0, 0, 0, 0)
        End If
        If Param Is Nothing Then Return
    End Sub

    ''' <summary>
    ''' Maps a drawing point to bitmap pixels, centred on OrigPt, with Y flipped because pixel rows
    ''' grow downward. For example, with Rate 20 and centre (2400,1200), the point (4800,2400) maps
    ''' to (270,40).
    ''' </summary>
    Private Function TransPoint(ByVal RealPt As PointDouble, ByVal OrigPt As PointDouble, ByVal Rate As Double) As PointDouble
        Dim pt As PointDouble = New PointDouble
        pt.X = (RealPt.X - OrigPt.X) / Rate + bmp.Width / 2
        pt.Y = (RealPt.Y - OrigPt.Y) * (-1) / Rate + bmp.Height / 2
        Return pt
    End Function

    ''' <summary>
    ''' Writes one arc as six signed parameter ids relative to InsertPt: Y and X of the start point,
    ''' of the point at the middle angle, and of the end point. Each coordinate follows the same
    ''' rule as in SaveLine.
    ''' </summary>
    Private Sub SaveArc(ByVal origPt As PointDouble, ByVal Rate As Double, ByVal arcObj As ArcShape)
        Dim r1 As Single = arcObj.Radius / Rate
        Dim pt1 As New PointDouble
        pt1 = TransPoint(arcObj.OriginPt, origPt, Rate)

        Dim Yrate As PointDouble = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.StartAngle, arcObj.Radius)
        Dim yi As PointDouble = TransPoint(Yrate, origPt, Rate)
        Dim DValue As Single
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        DValue = Yrate.Y - InsertPt.Y
        Dim p1, p2, p3, p4 As Integer
        p1 = Nothing
        ' An offset of 0.1 or less is stored as id 0, meaning the point lies on the insertion
        ' point's line for that axis.
        If Math.Abs(DValue - 0) > 0.1 Then
            ' An equal offset already in Param reuses its id; a negative offset negates the id, so
            ' the id's sign carries the direction.
            If IsSameValue(Param, DValue, 0, p1, i1, i2) Then
                If DValue < 0 Then p1 = 0 - p1
            Else
                ' New ids come from the database's max id plus one, so the insert two lines below
                ' must happen before the next GetNextIdbyPid call, or two parameters would get the
                ' same id.
                p1 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p1, .IsX = 0, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p1, DValue)
                If DValue < 0 Then p1 = 0 - p1
            End If
        Else
            p1 = 0
        End If

        p2 = Nothing
        DValue = Yrate.X - InsertPt.X

        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 1, p2, i1, i2) Then
                If DValue < 0 Then p2 = 0 - p2
            Else
                p2 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p2, .IsX = 1, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p2, DValue)
                If DValue < 0 Then p2 = 0 - p2
            End If
        Else
            p2 = 0
        End If

        ' When the arc wraps past zero, 360 is added before halving. For example, start 300 and
        ' end 60 give (300 + 60 + 360) / 2 = 360, which lies inside the arc, whereas the plain
        ' average 180 would not.
        Yrate = ComponentMath.GetExtendPt(arcObj.OriginPt, (arcObj.StartAngle + arcObj.EndAngle + If(arcObj.StartAngle > arcObj.EndAngle, 360, 0)) / 2, arcObj.Radius)
        yi = TransPoint(Yrate, origPt, Rate)

        p3 = Nothing
        DValue = Yrate.Y - InsertPt.Y

        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 0, p3, i1, i2) Then
                If DValue < 0 Then p3 = 0 - p3
            Else
                p3 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p3, .IsX = 0, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p3, DValue)
                If DValue < 0 Then p3 = 0 - p3
            End If
        Else
            p3 = 0
        End If

        p4 = Nothing
        DValue = Yrate.X - InsertPt.X

        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 1, p4, i1, i2) Then
                If DValue < 0 Then p4 = 0 - p4
            Else
                p4 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p4, .IsX = 1, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p4, DValue)
                If DValue < 0 Then p4 = 0 - p4
            End If
        Else
            p4 = 0
        End If

        Yrate = ComponentMath.GetExtendPt(arcObj.OriginPt, arcObj.EndAngle, arcObj.Radius)
        yi = TransPoint(Yrate, origPt, Rate)

        Dim p5, p6 As Integer
        p5 = Nothing
        DValue = Yrate.Y - InsertPt.Y

        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 0, p5, i1, i2) Then
                If DValue < 0 Then p5 = 0 - p5
            Else
                p5 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p5, .IsX = 0, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p5, DValue)
                If DValue < 0 Then p5 = 0 - p5
            End If
        Else
            p5 = 0
        End If

        p6 = Nothing
        DValue = Yrate.X - InsertPt.X

        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 1, p6, i1, i2) Then
                If DValue < 0 Then p6 = 0 - p6
            Else
                p6 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p6, .IsX = 1, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p6, DValue)
                If DValue < 0 Then p6 = 0 - p6
            End If
        Else
            p6 = 0
        End If

        ' Arc rows use type 0, with the ids in X,Y order for the start, middle and end points.
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(MapId, 0, p2, p1, p4, p3, p6, p5)
    End Sub

    ''' <summary>
    ''' Writes one line as four signed parameter ids: Y and X of Pt1, then Y and X of Pt2, each
    ''' measured from InsertPt. Equal offsets on the same axis share an id through the Param cache.
    ''' </summary>
    Private Sub SaveLine(ByVal origPt As PointDouble, ByVal Rate As Double, ByVal LineObj As LineShape)
        Dim Pt1 As New PointDouble
        Dim Pt2 As New PointDouble
        Pt1 = TransPoint(LineObj.Pt1, origPt, Rate)
        Pt2 = TransPoint(LineObj.Pt2, origPt, Rate)
        Dim DValue As Single
        Dim x1 As Integer = 0
        Dim x2 As Integer = 0
        ' For example, with InsertPt (1000,1000) and Pt1 (1000,1500), the Y offset 500 gets a new
        ' id, say 3, while the X offset 0 gives id 0.
        DValue = LineObj.Pt1.Y - InsertPt.Y
        Dim p1 As Integer = Nothing
        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 0, p1, x1, x2) = False Then
                '找到一个新的Id，构造一个参数，加入到参数集(ZDYPapram)
                p1 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p1, .IsX = 0, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p1, DValue)
                ' The stored value keeps its sign, and the id returned for the row is also negated
                ' for negative offsets, so -500 gives id -3.
                If DValue < 0 Then p1 = 0 - p1
            Else
                If DValue < 0 Then p1 = 0 - p1
            End If
        Else
            p1 = 0
        End If
        Dim p2 As Integer = Nothing
        DValue = LineObj.Pt1.X - InsertPt.X
        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 1, p2, x1, x2) = False Then
                '找到一个新的Id，构造一个参数，加入到参数集(ZDYPapram)
                p2 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p2, .IsX = 1, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p2, DValue)
                If DValue < 0 Then p2 = 0 - p2
            Else
                If DValue < 0 Then p2 = 0 - p2
            End If
        Else
            p2 = 0
        End If

        Dim p3 As Integer = Nothing
        DValue = LineObj.Pt2.Y - InsertPt.Y
        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 0, p3, x1, x2) = False Then
                '找到一个新的Id，构造一个参数，加入到参数集(ZDYPapram)
                p3 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p3, .IsX = 0, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p3, DValue)
                If DValue < 0 Then p3 = 0 - p3
            Else
                If DValue < 0 Then p3 = 0 - p3
            End If
        Else
            p3 = 0
        End If

        Dim p4 As Integer = Nothing
        DValue = LineObj.Pt2.X - InsertPt.X
        If Math.Abs(DValue - 0) > 0.1 Then
            If IsSameValue(Param, DValue, 1, p4, x1, x2) = False Then
                '找到一个新的Id，构造一个参数，加入到参数集(ZDYPapram)
                p4 = GetNextIdbyPid(MapId)
                If Param Is Nothing Then
                    ReDim Param(0)
                Else
                    ReDim Preserve Param(Param.Length)
                End If
                Param(Param.Length - 1) = New ZDYPapram With {.Id = p4, .IsX = 1, .Value = DValue}
                DBOperationClass.Insertpub_cpt_graphy_param(MapId, p4, DValue)
                If DValue < 0 Then p4 = 0 - p4
            Else
                If DValue < 0 Then p4 = 0 - p4
            End If
        Else
            p4 = 0
        End If
        ' Line rows use type 1, with X,Y of Pt1 then X,Y of Pt2; the last two slots are 0 because
        ' a line has no third point.
        DBOperationClass.Insertpub_cpt_ZDYgraphy_param(MapId, 1, p2, p1, p4, p3, 0, 0)
    End Sub

    ''' <summary>
    ''' Returns max(id) + 1 among parameter rows with this pid, 1 when the pid has no rows yet (max
    ''' is NULL), and 0 when the query fails.
    ''' </summary>
    Private Function GetNextIdbyPid(ByVal pid As Integer) As Integer
        Dim sql As String = " select max(id) from pub_cpt_graphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Return 0
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CType(ds.Tables(0).Rows(0)(0), Integer) + 1
    End Function

    ''' <summary>
    ''' Linear search for a cached parameter on the same axis whose value lies within 0.1 of value.
    ''' The first match sets id and returns True; a Nothing or empty cache returns False.
    ''' </summary>
    Private Function IsSameValue(ByVal Param() As ZDYPapram, ByVal value As Single, ByVal IsX As Integer, ByRef id As Integer, ByRef x As Integer, ByVal y As Integer) As Boolean
        If Param Is Nothing Then Return False
        If Param.Length = 0 Then Return False
        For i As Integer = 0 To Param.Length - 1
            If IsX = Param(i).IsX Then
                If Math.Abs(value - Param(i).Value) < 0.1 Then
                    id = Param(i).Id
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Puts the command back in the naming phase: clears the captured outline, selects the point
    ''' tool with a rectangle cursor, clears traced points, and prompts for a name.
    ''' </summary>
    Private Sub SetInitState()
        Lines = Nothing
        Arcs = Nothing
        IsEnterName = True
        IsEnterPt = False
        CadObj.SetTool(ToolInfo_Point, Nothing, True)
        CadObj.SetTipInfo(TipType_Enter, "请输入名称", "")
        CadObj.SetCursor(CursorType_Rect)
        CadObj.ResetTracePS()
        CadObj.SetStatusTip("请输入名称")
    End Sub

End Class
