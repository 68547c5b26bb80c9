' Runs an interactive command that copies selected components by a displacement, moving through
' steps counted in stepCount. At step 0, left clicks build the selection. A right click with a
' selection enters step 1 and turns on MouseMove previews. The next left click sets the base point
' and groups the selection by fid into fidfnos and keys. At step 2, each left click on a target,
' or each typed distance, calls AreaCopy once per fid. AreaCopy appends shifted copies under a new
' fid into every layer that holds the original.
Imports CadLib
Imports Func
Imports CADImport
Imports CPTCalc

Public Class AreaCopyClass
    Inherits BaseComponet

    ''' <summary>
    ''' bPt is the base point picked at step 1 and gPt the target picked at step 2; stepCount is 0
    ''' for selecting, 1 for base point, 2 for target.
    ''' </summary>
    Private bPt As New PointDouble
    Private gPt As New PointDouble
    Private stepCount As Integer = 0

    ''' <summary>
    ''' fidfnos maps CStr(fid) to the Integer array of layer numbers holding that fid, and keys
    ''' lists the fids to walk; both are filled by AddSelectfnofids and cleared in SetInitState.
    ''' </summary>
    Private fidfnos As Collection = Nothing
    Private keys() As Integer = Nothing
    ''' <summary>
    ''' Gates the MouseMove preview; set only when a right click enters step 1.
    ''' </summary>
    Private MoveFlag As Boolean = False

    Public Overrides Sub Init()
        SetInitState()
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Sets SetToolClass.IsSameCPT, which the status tip set in SetInitState describes as box
        ' selection picking only same-name components.
        If Chr(key) = "s"c Or Chr(key) = "S"c Then
            SetToolClass.IsSameCPT = True
            Return
        End If
        ' Key 0 is also what RightClick sends to reach this reset.
        If key = 27 Or key = 0 Then                  '按下ESC键的响应
            ResetState()
        End If
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' A typed distance is used only while waiting for a target, only if it is numeric, and
        ' only with at least two traced points to give a direction.
        If Not stepCount = 2 Then Return
        If Not IsNumeric(Value1) Then Return
        If CadObj.TraceReal.Length < 2 Then Return
        CadObj.NewStep()

        If fidfnos Is Nothing Then Return
        Dim fnos() As Integer = Nothing
        Dim Obj As CadLib.GraphicsBlock = Nothing
        Dim Movedist As Double = CDbl(Value1)
        ' The direction comes from the first two traced points, passed later point first, the same
        ' order the click path uses with (gPt, bPt).
        Dim angle As Double = ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))

        CadObj.NewStep()
        For i = 0 To keys.Length - 1
            fnos = fidfnos.Item(CStr(keys(i)))
            If fnos Is Nothing Then Continue For

            AreaCopy(CadObj, fnos, keys(i), Movedist, angle)
        Next

        ' stepCount stays 2, so the user can keep entering distances or clicking targets to make
        ' more copies from the same base point.
        CadObj.SetTipInfo(TipType.TT_COMMAND, "请选择目标点", "")
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub RightClick(ByVal x As Integer, ByVal y As Integer, ByRef ret As Boolean)
        ' A right click advances only when something is selected at step 0; any other right click
        ' falls through to KeyPress(0) and resets.
        If stepCount = 0 AndAlso SetToolClass.SelectFnos IsNot Nothing Then
            stepCount = 1
            MoveFlag = True

            CadObj.SetTipInfo(TipType.TT_INFO, "请选择基点", "")
            ' The trace tool is what fills CadObj.TraceReal, which steps 1 and 2 read.
            CadObj.SetTool(ToolInfo.TI_TRACE, Nothing, True)
            Return
        End If

        KeyPress(0)
    End Sub
    Public Overrides Sub LeftClick(ByVal x As Integer, ByVal y As Integer, ByRef ret As Boolean)
        If stepCount = 0 Then
            ' A selection is held but the core reports no picked object, so the command starts
            ' over before this click is processed.
            If SetToolClass.SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
                SetInitState()
            End If


            CadObj.GetSelectedObj()

            If CadObj.SelectFno Is Nothing Then Exit Sub
            If CadObj.SelectFid Is Nothing Then Exit Sub

            ' The first pick seeds SelectFnos from the picked object; later picks switch the
            ' select tool to the layers already in SelectFnos and extend the selection from there.
            If SetToolClass.SelectFnos Is Nothing Then
                AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
                SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
            Else
                CadObj.SetTool(ToolInfo.TI_SELECT, SetToolClass.SelectFnos, True)
                CadObj.SetCursor(CursorType.CT_SELECT)
                SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)

                CadObj.Repaint(1)
            End If
        ElseIf stepCount = 1 Then                   '选择点
            ' The base point is the first traced point.
            bPt = CadObj.TraceReal(0)

            ' Groups the current selection by fid, returning the groups ByRef in fidfnos and keys.
            AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)

            CadObj.SetTipInfo(CadLib.TipType.TT_COMMAND, "请选择目标点", "")
            stepCount = 2
        ElseIf stepCount = 2 Then                   '选择点
            ' The target is the latest traced point, so repeated clicks each copy relative to the
            ' same bPt.
            gPt = CadObj.TraceReal(CadObj.TraceReal.Length - 1)

            If fidfnos Is Nothing Then Exit Sub
            Dim fnos() As Integer = Nothing
            Dim Obj As CadLib.GraphicsBlock = Nothing

            ' Example: bPt (0,0) and gPt (3,4) give Movedist 5, and each copy is shifted 5 units
            ' along the bPt-to-gPt direction.
            Dim Movedist As Double = ComponentMath.CalcDistance(bPt, gPt)
            Dim angle As Double = ComponentMath.GetLineAngle(gPt, bPt)

            CadObj.NewStep()
            For i = 0 To keys.Length - 1
                fnos = fidfnos.Item(CStr(keys(i)))
                If fnos Is Nothing Then Continue For

                AreaCopy(CadObj, fnos, keys(i), Movedist, angle)
            Next

            CadObj.SetTipInfo(TipType.TT_COMMAND, "请选择目标点", "")
            CadObj.Repaint(1)
        End If
    End Sub
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' The preview offsets every selected object from bPt to the cursor and draws it in screen
        ' coordinates without changing the model.
        If Not MoveFlag Then Return
        If fidfnos Is Nothing Then Return
        Dim fnos() As Integer = Nothing
        Dim Obj As CadLib.GraphicsBlock = Nothing

        Dim pt As PointDouble = CadObj.SrcToReal(p)
        Dim Movedist As Double = ComponentMath.CalcDistance(bPt, pt)
        Dim angle As Double = ComponentMath.GetLineAngle(pt, bPt)
        For i = 0 To keys.Length - 1
            fnos = fidfnos.Item(CStr(keys(i)))
            If fnos Is Nothing Then Continue For
            DrawArea(CadObj, bPt, gPt, fnos, keys(i), Movedist, angle)
        Next
    End Sub
    Private Sub SetInitState()
        Dim fnos() As Integer = Nothing
        ' Gathers the selectable layer numbers for the current paper into fnos: its layers, then
        ' the CAD layers, then the assistant component layers.
        PaperClass.GetFnosBylayerfrom(PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        GetCADFno(fnos)
        GetAssistanCPTClassFno(CadObj.CurPaper, fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(ToolInfo.TI_SELECT, Nothing, True)
        Else
            CadObj.SetTool(ToolInfo.TI_SELECT, fnos, True)
        End If

        CadObj.SetTool(ToolInfo.TI_SELECT, fnos, True)
        CadObj.SetCursor(CursorType.CT_SELECT)
        CadObj.SetTipInfo(TipType.TT_COMMAND, "请选择构件", "")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.Repaint(1)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)

        ' The field resets below put the command back at step 0 with no grouped selection and no
        ' preview.
        SetToolClass.InitParam()
        stepCount = 0
        fidfnos = Nothing
        keys = Nothing
        MoveFlag = False
    End Sub


    ''' <summary>
    ''' Draws a preview for one fid by fetching its object from each listed layer and passing it to
    ''' DrawMoveObj with the shared offset.
    ''' </summary>
    Public Shared Sub DrawArea(ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal fnos() As Integer, ByVal fid As Integer, ByVal Movedist As Double, ByVal angle As Double)
        Dim fno As Integer
        Dim Obj As CadLib.GraphicsBlock = Nothing


        fno = Nothing
        Dim tobj As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            tobj = CadObj.GetObjValue(fno, fid)
            If tobj IsNot Nothing Then
                DrawMoveObj(CadObj, tobj, Movedist, angle)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Breaks a polyline into its segments, or a UnionBlock into its members, and appends each
    ''' piece to layer fno under a fresh fid. Alongside each piece it appends an empty size-120 text
    ''' on layer fno + 2 with the same fid and colours both with 15. Example: a four-point polyline
    ''' yields three segments and three new fids.
    ''' </summary>
    Public Shared Sub CreateWMQJ(ByVal CadObj As CadLib.CadCore, ByVal obj As GraphicsBlock, ByVal fno As Integer, ByVal status As Integer, ByVal type As Integer)
        If obj Is Nothing Then Return
        Dim gRec As GraphyRec = New GraphyRec With {.status = status, .type = type}
        Dim txtObj As New TextObjectBlock

        If TypeOf obj Is PolyLineBlock Then
            Dim i As Integer
            For i = 0 To DirectCast(obj, PolyLineBlock).ps.Length - 2

                gRec.fid = ProjFid.NextVal()
                Dim ps(1) As PointDouble
                Dim line As New PolyLineBlock
                line.ps = ps
                ps(0) = DirectCast(obj, PolyLineBlock).ps(i)
                ps(1) = DirectCast(obj, PolyLineBlock).ps(i + 1)
                CadObj.AppendObject(fno, line, gRec)
                txtObj.TextStr = ""
                txtObj.TextSize = 120
                CadObj.AppendObject(fno + 2, txtObj, gRec)
                CadObj.SetGraphyColor(fno, gRec.fid, 15)
                CadObj.SetGraphyColor(fno + 2, gRec.fid, 15)
            Next
        Else
            For i = 1 To DirectCast(obj, UnionBlock).data.Count
                gRec.fid = ProjFid.NextVal()
                CadObj.AppendObject(fno, DirectCast(obj, UnionBlock).data.Item(i), gRec)
                txtObj.TextStr = ""
                txtObj.TextSize = 120
                CadObj.AppendObject(fno + 2, txtObj, gRec)
                CadObj.SetGraphyColor(fno, gRec.fid, 15)
                CadObj.SetGraphyColor(fno + 2, gRec.fid, 15)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shifts each point in world units by Movedist along MoveAngle, converts it to screen, and
    ''' draws an outline; only polylines, arcs, ellipses and UnionBlocks holding polylines or arcs
    ''' are drawn.
    ''' </summary>
    Public Shared Sub DrawMoveObj(ByVal CadObj As CadLib.CadCore, ByVal obj As CadLib.GraphicsBlock, ByVal Movedist As Double, ByVal MoveAngle As Double)
        If obj Is Nothing Then Exit Sub
        Dim i As Integer = 0
        If TypeOf obj Is PolyLineBlock Then
            Dim Pts((DirectCast(obj, PolyLineBlock).ps.Length - 1)) As PointDouble
            For i = 0 To DirectCast(obj, PolyLineBlock).ps.Length - 1
                Pts(i) = ComponentMath.GetExtendPt(DirectCast(obj, PolyLineBlock).ps(i), MoveAngle, Movedist)
            Next
            For i = 0 To Pts.Length - 1
                Pts(i) = CadObj.RealToSrc(Pts(i))
            Next
            ComponentMath.DrawLines(Pts, CadObj, False)
        ElseIf TypeOf obj Is ArcBlock Then
            ' Centre and radius are taken from the bounding box; the screen radius is the distance
            ' between the converted centre and a converted point R away, so it follows the current
            ' world-to-screen mapping.
            Dim Opt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim R As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Both angles are mirrored as 360 minus the stored value, so an EndAng of 90 becomes
            ' 270.
            Dim endang As Double = 360.0 - DirectCast(obj, ArcBlock).EndAng
            Dim StartAng As Double = 360.0 - DirectCast(obj, ArcBlock).StartAng
            Opt = ComponentMath.GetExtendPt(Opt, MoveAngle, Movedist)
            Dim Rpt As PointDouble = ComponentMath.GetExtendPt(Opt, endang, R)
            Dim pt1 As PointDouble = CadObj.RealToSrc(Opt)
            Dim pt2 As PointDouble = CadObj.RealToSrc(Rpt)
            Dim r1 As Double = ComponentMath.CalcDistance(pt1, pt2)

            ComponentMath.DrawArc(pt1, r1, endang, StartAng, CadObj, False)
        ElseIf TypeOf obj Is EllipseBlock Then                  '椭圆，画一个圆
            ' An ellipse is previewed as a full circle whose radius comes from its bounding box.
            Dim Opt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim R As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Opt = ComponentMath.GetExtendPt(Opt, MoveAngle, Movedist)
            Dim Rpt As PointDouble = ComponentMath.GetExtendPt(Opt, 0, R)
            Dim pt1 As PointDouble = CadObj.RealToSrc(Opt)
            Dim pt2 As PointDouble = CadObj.RealToSrc(Rpt)
            Dim r1 As Double = ComponentMath.CalcDistance(pt1, pt2)

            ComponentMath.DrawArc(pt1, r1, 0, 360, CadObj, False)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim tobj As CadLib.GraphicsBlock = Nothing
            For i = 1 To DirectCast(obj, UnionBlock).data.Count
                tobj = DirectCast(obj, UnionBlock).data.Item(i)
                If TypeOf tobj Is PolyLineBlock Then
                    Dim Pts((DirectCast(tobj, PolyLineBlock).ps.Length - 1)) As PointDouble
                    For j = 0 To DirectCast(tobj, PolyLineBlock).ps.Length - 1
                        Pts(j) = ComponentMath.GetExtendPt(DirectCast(tobj, PolyLineBlock).ps(j), MoveAngle, Movedist)
                    Next
                    For j = 0 To Pts.Length - 1
                        Pts(j) = CadObj.RealToSrc(Pts(j))
                    Next
                    ComponentMath.DrawLines(Pts, CadObj, False)
                ElseIf TypeOf tobj Is ArcBlock Then
                    Dim Opt As PointDouble = ComponentMath.GetOriginPtByMbr(tobj.DblMbr)
                    Dim R As Double = ComponentMath.GetRadiusByMbr(tobj.DblMbr)
                    Dim endang As Double = 360.0 - DirectCast(tobj, ArcBlock).EndAng
                    Dim StartAng As Double = 360.0 - DirectCast(tobj, ArcBlock).StartAng
                    Opt = ComponentMath.GetExtendPt(Opt, MoveAngle, Movedist)
                    Dim Rpt As PointDouble = ComponentMath.GetExtendPt(Opt, 0, R)
                    Dim pt1 As PointDouble = CadObj.RealToSrc(Opt)
                    Dim pt2 As PointDouble = CadObj.RealToSrc(Rpt)
                    Dim r1 As Double = ComponentMath.CalcDistance(pt1, pt2)

                    ComponentMath.DrawArc(pt1, r1, endang, StartAng, CadObj, False)
                End If
            Next
        ElseIf TypeOf obj Is TextObjectBlock Then
            ' Text is not previewed.
            Return
        End If
    End Sub
    '区域复制
    Public Shared Sub AreaCopy(ByVal CadObj As CadLib.CadCore, ByVal fnos() As Integer, ByVal fid As Integer, ByVal Movedist As Double, ByVal angle As Double)
        ' Copies every layer's object for one fid by Movedist along angle under a single new fid.
        Dim fno As Integer
        Dim Obj As CadLib.GraphicsBlock = Nothing

        '先找出第一个有选中区域的fno
        fno = fnos(0)

        Dim gRec As New GraphyRec
        Dim i As Integer = 0

        ' The first layer that holds the fid supplies the GraphyRec used for all copies; if no
        ' layer holds it, the loop ends with i equal to fnos.Length and nothing is copied.
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            Obj = CadObj.GetObjValue(fno, fid, gRec)
            If Obj IsNot Nothing Then Exit For
        Next
        If i >= fnos.Length Then Return
        Dim newfid As Integer = ProjFid.NextVal()       '获取一个FID
        ' The status from EditLayParam and the new fid are written once into gRec, so every copied
        ' layer shares them.
        Dim status As Integer = EditLayParam(CadObj, fno, fid, Movedist, angle) '层参数编辑
        gRec.status = status
        gRec.fid = newfid                   '添加新的fid和status
        '将所有层的选中区域移动到新的层中
        Dim Wmqjobj As CadLib.GraphicsBlock = Nothing '腹模区域对象

        Dim mObj As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            Obj = CadObj.GetObjValue(fno, fid)
            If Obj IsNot Nothing Then
                LayerObjectClass.GetMoveObj(Obj, Movedist, angle, mObj)
                ' On these two layer kinds the caption is set from the record's type before
                ' adding; gRec is reused, so the caption stays set for any later layers in this
                ' loop.
                If GetFNO(fno) = GirderClass.MSCNO Or GetFNO(fno) = DrawJCLClass.JCLMSCNO Then
                    gRec.caption = GetdescriptByType(gRec.type)
                    BaseComponet.AddGraphy(CadObj, mObj, fno, gRec)
                Else
                    BaseComponet.AddGraphy(CadObj, mObj, fno, gRec)
                End If

                '添加腹模区域数据
                If GetFNO(fno) = DecorateClass.ZSCNO Then
                    Dim clsname As String = GetClassName(gRec.type)
                    If clsname = "屋面" Then
                        Wmqjobj = mObj
                    End If
                End If

            End If
        Next

        If Wmqjobj IsNot Nothing Then
            CreateWMQJ(CadObj, Wmqjobj, fnos(0), gRec.fid, gRec.type)
        End If

    End Sub


End Class
