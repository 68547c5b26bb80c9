' Rotates the selected components of the current paper about a picked base point, using three
' steps counted in stepCount. In step 0, left clicks build fidfnos and keys from the selection,
' and a right click moves to step 1 and turns on the mouse-move preview. In step 1, a left click
' stores the base point in bPt. In step 2, the angle comes either from a typed value (TextEnter)
' or from the line from the base point to a second click (LeftClick). Each component is then
' recreated rotated under a new fid by RotateObj and its original parts are removed by DeleteObj.
' SetInitState must run after each finish or cancel, because it clears all of this shared state.
Imports CADIntoLib
Imports SolvoTixLib.DBOperationClass
Imports Func
Imports CadLib
Imports CadLib.ComponentMath
Imports SolvoTixLib
Imports SolvoTixLib.ComponentMath
Imports Func.LayerObjectClass
Imports SolvoTixLib.LayParamClass

Public Class CPTRotateClass
    Inherits BaseComponet
    ''' <summary>
    ''' Rotation base point, taken from the first traced point when the user clicks in step 1;
    ''' RotateObj uses it as the pivot.
    ''' </summary>
    Private bPt As New CadLib.PointDouble
    ''' <summary>
    ''' 0 = choosing components, 1 = waiting for the base point, 2 = waiting for the angle; each
    ''' handler branches on this value.
    ''' </summary>
    Private stepCount As Integer = 0
    ''' <summary>
    ''' Maps each selected fid, keyed by its text, to an Integer() of the layer numbers holding that
    ''' component's parts; Nothing means no selection.
    ''' </summary>
    Private fidfnos As Collection = Nothing
    ''' <summary>
    ''' The fids of the selection, in the order the rotate loops visit them; each one is also a key
    ''' into fidfnos.
    ''' </summary>
    Private keys() As Integer = Nothing
    ''' <summary>
    ''' When True, MouseMove draws a rotated preview; it is set by RightClick and cleared by
    ''' SetInitState.
    ''' </summary>
    Private MoveFlag As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The temporary layer is prepared before SetInitState sets up the selection tool.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

    ''' <summary>
    ''' Any key cancels the whole rotation: selection state and the temporary drawing are cleared,
    ''' then the view is repainted.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call ResetState()
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A right click only moves on when in step 0 with something selected; in step 1 or 2 it
        ' falls to the Else branch and cancels, like a key press.
        If stepCount = 0 AndAlso CadObj.SelectFno IsNot Nothing Then
            stepCount = 1
            MoveFlag = True
            CadObj.SetTipInfo(TipType.Alert, "请选择旋转的基点", "")
            CadObj.SetStatusTip("请选择旋转的基点")
            CadObj.SetTool(CType(2, ToolInfo), Nothing, True)
        Else
            Call Me.KeyPress(0)
        End If
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        ' Typed input counts only while waiting for the angle; a non-numeric value such as "abc"
        ' is ignored and the command stays in step 2.
        If stepCount <> 2 Then Exit Sub
        If Not IsNumeric(Value1) Then
            Exit Sub
        End If
        CadObj.NewStep()
        If fidfnos Is Nothing Then
            Exit Sub
        End If
        Dim fnos() As Integer = Nothing
        Dim Graphy As CadLib.GraphicsBlock = Nothing
        ' The typed angle is converted straight to a Double, so fractional angles are kept.
        Dim rotate As Double = CDbl(Value1)
        CadObj.NewStep()
        ' Each fid is handled on its own: the rotated copy is added before the originals are
        ' deleted, because RotateObj reads the original parts by fno and fid. Deleting first would
        ' leave it nothing to copy.
        For j As Integer = 0 To keys.Length - 1
            fnos = DirectCast(fidfnos(CStr(keys(j))), Integer())
            If fnos Is Nothing Then
                Continue For
            End If
            RotateObj(fnos, keys(j), Me.bPt, rotate)
            DeleteObj(CadObj, fnos, keys(j))
        Next
        CadObj.Repaint(1)
        ' Returns to step 0 so that another set of components can be rotated.
        SetInitState()
    End Sub

    Private Function MCDMove(ByVal Graphy As CadLib.GraphicsBlock, ByVal fno As Integer) As Boolean
        Dim mbr As New CadLib.MBRVar
        If TypeOf Graphy Is CadLib.PolyLineBlock Then
            Func.LayerObjectClass.GetMbrValue(DirectCast(Graphy, CadLib.PolyLineBlock).ps, mbr)
        Else
            Func.LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), Func.ComponentMath.GetRadiusByMbr(Graphy.DblMbr), 360 - DirectCast(Graphy, ArcBlock).EndAng, 360 - DirectCast(Graphy, ArcBlock).StartAng, mbr)
        End If

        Dim fnos() As Integer = Nothing
        Dim calc_fno As Integer = Func.LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        CadObj.GetLayerObj(calc_fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnos, True)
        If fnos Is Nothing Then Return False
        Dim calc_obj As CadLib.GraphicsBlock
        For ii As Integer = 0 To fnos.Length - 1
            calc_obj = CadObj.GetObjValue(calc_fno, fnos(ii))
            If Func.LayerObjectClass.WallContainDoor(calc_obj, Graphy) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Drives steps 0 to 2 from left clicks; step 2 does the same rotation as TextEnter but
    ''' measures the angle from the traced points.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If stepCount = 0 Then
            CadObj.GetSelectedObj()
            If CadObj.SelectFno Is Nothing Then
                SetInitState()
                Exit Sub
            End If

            ' On the first pick, SetToolClass.SelectFnos is still Nothing, so the picked objects
            ' fix the first layer numbers. Later picks first limit the auto-select tool to those
            ' layers and then add to fidfnos and keys.
            If SetToolClass.SelectFnos Is Nothing Then
                AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)
                Me.SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)

            Else
                CadObj.SetTool(ToolInfo.auto_select, SetToolClass.SelectFnos, True)
                CadObj.SetCursor(CursorType.Pick)
                Me.SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
                AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)
            End If
            CadObj.Repaint(1)
            ' AddSelectfnofids may add nothing, for example when nothing in the pick qualifies;
            ' without entries there is nothing to rotate, so the command resets.
            If fidfnos Is Nothing Then
                SetInitState()
                Exit Sub
            End If
        ElseIf stepCount = 1 Then
            ' TraceReal(0) is the point just clicked; it becomes both the pivot and the origin
            ' used for the angle in step 2.
            Me.bPt = CadObj.TraceReal(0)
            CadObj.SetTipInfo(TipType.Edit, "输入角度", "0")
            stepCount = 2
        ElseIf stepCount = 2 Then
            ' Step 2 needs exactly the base point and one more traced point; any other count is
            ' treated as a broken trace and resets the command.
            If CadObj.TraceReal Is Nothing OrElse CadObj.TraceReal.Length <> 2 Then
                SetInitState()
                Exit Sub
            End If
            If fidfnos Is Nothing Then
                Exit Sub
            End If
            Dim fnos() As Integer = Nothing
            Dim Graphy As CadLib.GraphicsBlock = Nothing
            ' The angle of the line from TraceReal(0) to TraceReal(1), the same value MouseMove
            ' uses, so the committed result matches the last preview.
            Dim rotate As Double = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
            CadObj.NewStep()
            For j As Integer = 0 To keys.Length - 1
                fnos = DirectCast(fidfnos(CStr(keys(j))), Integer())
                If fnos Is Nothing Then
                    Continue For
                End If
                RotateObj(fnos, keys(j), Me.bPt, rotate)
                DeleteObj(CadObj, fnos, keys(j))
            Next
            CadObj.Repaint(1)
            SetInitState()
        Else
            SetInitState()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Finds the first layer in fnos that holds an object for fid, and lets that lookup fill rec
    ''' with the component's record. It then writes one rotated copy per layer, all sharing one new
    ''' fid, so the parts stay grouped as one component.
    ''' </summary>
    Private Sub RotateObj(ByVal fnos() As Integer, ByVal fid As Integer, ByVal Pt As PointDouble, ByVal Rotate As Double)
        Dim fno As Integer = fnos(0)
        Dim i As Integer = 0
        Dim graphy As CadLib.GraphicsBlock, srcgraphy As CadLib.GraphicsBlock
        Dim rec As New CadLib.GraphyRec
        i = 0
        While i < fnos.Length
            fno = fnos(i)
            graphy = CadObj.GetObjValue(fno, fid, rec)
            If Not graphy Is Nothing Then
                Exit While
            End If
            i += 1
        End While
        ' None of the listed layers holds an object for this fid, so nothing is added.
        If i >= fnos.Length Then
            Exit Sub
        End If
        Dim newfid As Integer = ProjFid.NextVal()
        ' EditLayParam receives the pivot and the angle, and its return value becomes the status
        ' of every new part through the shared rec.
        Dim newstatus As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid, Pt, Rotate)
        rec.status = newstatus
        rec.fid = newfid
        Dim newgraphy As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            graphy = CadObj.GetObjValue(fno, fid)
            If Not graphy Is Nothing Then
                newgraphy = Func.LayerObjectClass.GetRotateObj(graphy, Rotate, Pt)
                ' A part that GetRotateObj cannot rotate is skipped; the other parts are still
                ' added.
                If newgraphy Is Nothing Then Continue For
                ' On the GirderClass.MSCNO and DrawJCLClass.JCLMSCNO layers, the record's caption
                ' is set from the description of rec.type before the part is added. Because rec is
                ' shared, later parts in the loop keep that caption.
                If Func.LayerObjectClass.GetFNO(fno) = GirderClass.MSCNO Or Func.LayerObjectClass.GetFNO(fno) = DrawJCLClass.JCLMSCNO Then
                    Dim code As String
                    code = Func.DBOperationClass.GetdescriptByType(rec.type)
                    rec.caption = code
                    AddGraphy(CadObj, newgraphy, fno, rec)  '增加绘图对象
                Else
                    AddGraphy(CadObj, newgraphy, fno, rec)  '增加绘图对象
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws a preview only, changing no stored object: each shape is rotated in real coordinates,
    ''' then changed to screen coordinates with RealToSrc before drawing.
    ''' </summary>
    Private Sub DrawMoveObj(ByVal obj As CadLib.GraphicsBlock, ByVal rotate As Double, ByVal Pt As PointDouble)
        If obj Is Nothing Then Exit Sub

        If TypeOf obj Is CadLib.PolyLineBlock Then
            ' The points are copied into a new array, so rotating them leaves the stored polyline
            ' unchanged.
            Dim tmppoint(DirectCast(obj, CadLib.PolyLineBlock).ps.Length - 1) As PointDouble

            For i As Integer = 0 To tmppoint.Length - 1
                tmppoint(i) = DirectCast(obj, CadLib.PolyLineBlock).ps(i)
                Call Func.ComponentMath.RotatePoint(tmppoint(i), rotate, Pt)
            Next

            For i As Integer = 0 To tmppoint.Length - 1
                tmppoint(i) = CadObj.RealToSrc(tmppoint(i))
            Next
            Call Func.ComponentMath.DrawLines(tmppoint, CadObj, False) '这个是实体
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim begPt, endPt As PointDouble
            Dim orignPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Call Func.ComponentMath.RotatePoint(orignPt, rotate, Pt)
            Call Func.ComponentMath.GetBegEndPt(obj, begPt, endPt)
            Call Func.ComponentMath.RotatePoint(begPt, rotate, Pt)
            Call Func.ComponentMath.RotatePoint(endPt, rotate, Pt)

            ' The start and end angles are measured again from the rotated centre to the rotated
            ' arc ends, so the arc turns with the rotation.
            Dim beganng As Double = Func.ComponentMath.GetLineAngle(begPt, orignPt)
            Dim endAng As Double = Func.ComponentMath.GetLineAngle(endPt, orignPt)
            Dim ptEx As PointDouble = Func.ComponentMath.GetExtendPt(orignPt, beganng, radius)
            Dim srcOriginPt As PointDouble = CadObj.RealToSrc(orignPt)
            Dim srcPtEx As PointDouble = CadObj.RealToSrc(ptEx)
            ' The radius is changed to screen units by converting the centre and one point on the
            ' arc and measuring between them. For example, a real radius of 100 where one real
            ' unit spans half a screen unit gives 50.
            Dim srcradius As Double = Func.ComponentMath.CalcDistance(srcOriginPt, srcPtEx)

            Call Func.ComponentMath.DrawArc(srcOriginPt, srcradius, beganng, endAng, CadObj, False)  '这个是实体
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then

            ' An ellipse is previewed as a full circle, from 0 to 360 degrees, with the radius
            ' taken from its bounding rectangle; only its centre is rotated.
            Dim OriginPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)

            Call Func.ComponentMath.RotatePoint(OriginPt, rotate, Pt)

            Dim ptEx As PointDouble = Func.ComponentMath.GetExtendPt(OriginPt, 0, radius)
            Dim srcOriginPt As PointDouble = CadObj.RealToSrc(OriginPt)
            Dim srcPtEx As PointDouble = CadObj.RealToSrc(ptEx)
            Dim srcradius As Double = Func.ComponentMath.CalcDistance(srcOriginPt, srcPtEx)
            Call Func.ComponentMath.DrawArc(srcOriginPt, srcradius, 0, 360, CadObj, False)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Dim g As CadLib.GraphicsBlock = Nothing
            Dim ANOTHER As New CadLib.UnionBlock
            ' The union's parts are read with indexes from 1 to Count; only polylines and arcs
            ' inside it are drawn, using the same steps as the matching branches above.
            For j As Integer = 1 To CType(obj, CadLib.UnionBlock).data.Count
                g = CType(CType(obj, CadLib.UnionBlock).data.Item(j), CadLib.GraphicsBlock)
                If TypeOf g Is CadLib.PolyLineBlock Then

                    Dim tmppoint(DirectCast(g, CadLib.PolyLineBlock).ps.Length - 1) As PointDouble

                    For i As Integer = 0 To DirectCast(g, CadLib.PolyLineBlock).ps.Length - 1
                        tmppoint(i) = DirectCast(g, CadLib.PolyLineBlock).ps(i)
                        Call Func.ComponentMath.RotatePoint(tmppoint(i), rotate, Pt)
                    Next

                    For i As Integer = 0 To tmppoint.Length - 1
                        tmppoint(i) = CadObj.RealToSrc(tmppoint(i))
                    Next
                    Call Func.ComponentMath.DrawLines(tmppoint, CadObj, False)

                ElseIf TypeOf g Is CadLib.ArcBlock Then

                    Dim orignPt As PointDouble = Func.ComponentMath.GetOriginPtByMbr(g.DblMbr)
                    Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(g.DblMbr)
                    Dim begPt, endPt As PointDouble
                    Call Func.ComponentMath.RotatePoint(orignPt, rotate, Pt)
                    Call Func.ComponentMath.GetBegEndPt(g, begPt, endPt)
                    Call Func.ComponentMath.RotatePoint(begPt, rotate, Pt)
                    Call Func.ComponentMath.RotatePoint(endPt, rotate, Pt)

                    Dim beganng As Double = Func.ComponentMath.GetLineAngle(begPt, orignPt)
                    Dim endAng As Double = Func.ComponentMath.GetLineAngle(endPt, orignPt)

                    Dim ptEx As PointDouble = Func.ComponentMath.GetExtendPt(orignPt, beganng, radius)
                    Dim srcOriginPt As PointDouble = CadObj.RealToSrc(orignPt)
                    Dim srcPtEx As PointDouble = CadObj.RealToSrc(ptEx)
                    Dim srcradius As Double = Func.ComponentMath.CalcDistance(srcOriginPt, srcPtEx)
                    Call Func.ComponentMath.DrawArc(srcOriginPt, srcradius, beganng, endAng, CadObj, False)
                End If
            Next
        ElseIf TypeOf obj Is CadLib.TextObjectBlock Then
            Exit Sub
        End If

    End Sub
    '函数功能 区域复制
    Public Shared Sub AreaCopy(ByVal CadObj As CadLib.CadCore, ByVal fnos() As Integer, ByVal fid As Integer, ByVal Movedist As Double, ByVal angle As Double)
        Dim fno As Integer = fnos(0)
        Dim i As Integer = 0
        Dim graphy As CadLib.GraphicsBlock, srcgraphy As CadLib.GraphicsBlock
        Dim rec As New CadLib.GraphyRec
        i = 0
        While i < fnos.Length
            fno = fnos(i)
            graphy = CadObj.GetObjValue(fno, fid, rec)
            If Not graphy Is Nothing Then
                Exit While
            End If
            i += 1
        End While
        If i >= fnos.Length Then
            Exit Sub
        End If
        Dim newfid As Integer = ProjFid.NextVal()
        Dim newstatus As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid, Movedist, angle)
        rec.status = newstatus
        rec.fid = newfid
        Dim newgraphy As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            graphy = CadObj.GetObjValue(fno, fid)
            If Not graphy Is Nothing Then
                ' The moved copy used by AddGraphy below is the newgraphy that was passed to
                ' GetMoveObj here.
                Call Func.LayerObjectClass.GetMoveObj(graphy, Movedist, angle, newgraphy)
                If Func.LayerObjectClass.GetFNO(fno) = GirderClass.MSCNO Or Func.LayerObjectClass.GetFNO(fno) = DrawJCLClass.JCLMSCNO Then
                    Dim code As String
                    code = Func.DBOperationClass.GetdescriptByType(rec.type)
                    rec.caption = code
                    AddGraphy(CadObj, newgraphy, fno, rec)  '增加绘图对象
                Else
                    AddGraphy(CadObj, newgraphy, fno, rec)  '增加绘图对象
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' The preview rotates about TraceReal(0), by the angle from that point to TraceReal(1). Until
    ''' a second point exists (fewer than two traced points), nothing is drawn.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MoveFlag Then Exit Sub

        If fidfnos Is Nothing Then
            Exit Sub
        End If
        Dim fnos() As Integer = Nothing
        Dim Graphy As CadLib.GraphicsBlock = Nothing

        If CadObj.TraceReal.Length < 2 Then Exit Sub
        Dim rotate As Double = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))

        For j As Integer = 0 To keys.Length - 1
            fnos = DirectCast(fidfnos(CStr(keys(j))), Integer())
            If fnos Is Nothing Then
                Continue For
            End If
            For i As Integer = 0 To fnos.Length - 1
                Graphy = CadObj.GetObjValue(fnos(i), keys(j))
                If Graphy Is Nothing Then Continue For
                DrawMoveObj(Graphy, rotate, CadObj.TraceReal(0))
            Next
        Next

    End Sub
    ''' <summary>
    ''' Removes every part of one component: the same fid is deleted from each listed layer. A
    ''' Nothing array does nothing.
    ''' </summary>
    Public Shared Sub DeleteObj(ByVal cadObj As CadLib.CadCore, ByVal fnos() As Integer, ByVal fid As Integer)
        Dim i As Integer
        If fnos Is Nothing Then
            Exit Sub
        End If
        For i = 0 To fnos.Length - 1
            cadObj.DeleteObject(fnos(i), fid)
        Next
    End Sub
    ''' <summary>
    ''' The selectable layers are the paper's own layers plus the CAD and helper-component layers,
    ''' all collected into CNOArry for the auto-select tool. The step counter, selection collections
    ''' and preview flag are reset as well, so a new rotation starts clean.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(TipType.Alert, "请选择要要旋转的构件", "")
        CadObj.SetStatusTip("请选择要要旋转的构件")
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), CNOArry)
        GetCADFno(CNOArry)
        GetAssistanCPTClassFno(CadObj.CurPaper, CNOArry)
        CadObj.SetTool(ToolInfo.auto_select, CNOArry, True)
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        SetToolClass.InitParam()
        Me.stepCount = 0
        Me.fidfnos = Nothing
        keys = Nothing
        MoveFlag = False
    End Sub
End Class
