' Builds a closed outline from points the user picks in a CadCore view: straight segments between
' consecutive trace points, plus three-point arcs entered after pressing A. Each left click or
' text entry adds to lineObjs or ArcObjs and records its kind in stepcol, so Escape can undo it.
' Each mouse move redraws everything as a preview. A right click closes the outline back to the
' first point and draws it into a temporary layer. CreateArea then asks CloseClass for the closed
' regions on that layer. subInit must run first, since it sets CadObj and the layer number.
Imports CadLib
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Func

Public Class DrawAreaModleClass
    Private lineObjs As LineShape() = Nothing
    Private ArcObjs As ArcShape() = Nothing
    ''' <summary>
    ''' Input mode: 0 adds straight segments. 1 means A was pressed and the next click gives the
    ''' arc's middle point. 2 means the next click gives the arc's end point.
    ''' </summary>
    Private state As Integer = 0
    Private ps() As PointDouble = Nothing
    ''' <summary>
    ''' Stays False until the first left click, so subMouseMove draws nothing before a point exists.
    ''' </summary>
    Private MouseMoveFlag As Boolean = False
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    Private steps() As Integer = Nothing '建立 0 画线 1 画弧 2 完成弧 3完成整圆
    ''' <summary>
    ''' Layer number set in subInit; the outline is drawn on, searched in and deleted from this
    ''' layer.
    ''' </summary>
    Private fno As Integer = 0
    Private gb As New GirderBreakClass()
    Private CadObj As CadCore
    ''' <summary>
    ''' Keys are "1".."n" in the order items are added, and each item is a kind code: 0 for a
    ''' segment, 1 for an arc middle point, 2 for a finished arc. ReBackPt reads and removes the
    ''' newest one.
    ''' </summary>
    Private stepcol As New Collection 'step,classtype
    Private IsRedPen As Boolean = False

    ''' <summary>
    ''' Clears all collected shapes and undo records and resets the CadCore tool, cursor and trace,
    ''' so a new outline starts from an empty trace; CadObj must already be set.
    ''' </summary>
    Public Sub InitParam()

        lineObjs = Nothing
        ArcObjs = Nothing

        ps = Nothing
        state = 0
        MouseMoveFlag = False
        MouseMoveArc = False
        Msg = ""
        stepcol.Clear()
        CadObj.SetTool(ToolInfo.线程选择, Nothing, True)
        CadObj.SetTipInfo(TipType.红标, "", "")
        CadObj.SetCursor(CursorType.十字标线)
        CadObj.ResetTracePS()

        CadObj.SetStatusTip("请拾取第一点")
    End Sub

    Public Sub subInit(ByVal reCadObj As CadCore, Optional redPen As Boolean = False)
        IsRedPen = redPen
        CadObj = reCadObj
        ' The layer number comes from CadObj and is used by every later draw, delete and lookup on
        ' the outline.
        fno = CadObj.GetRealFno(1, 99)
        InitParam()
    End Sub

    '初值输入
    Public Sub subTextEnter(ByVal Value1 As String, ByVal Value2 As String)

        ' With a single trace point there is no segment yet; otherwise the segment runs from the
        ' second-to-last to the last trace point.
        If CadObj.TraceReal.Length = 1 Then Return

        ' Grows the array by one: Nothing becomes a one-element array, and a length of 3 is
        ' ReDim'd to upper bound 3, giving length 4 with the new slot at index 3.
        If lineObjs Is Nothing Then
            ReDim Preserve lineObjs(0)
        Else
            ReDim Preserve lineObjs(lineObjs.Length)
        End If
        lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
        lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
        stepcol.Add(0, CStr(stepcol.Count + 1))
        CadObj.SetTipInfo(TipType.黄标, "", "")

        CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
    End Sub


    '右键单击，返回是否处理成功 ,ret为是否终止后续流程
    Public Function subRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean) As Boolean
        ' A closed outline needs at least three trace points; with fewer, nothing changes and
        ' False is returned.
        If CadObj.TraceReal.Length <= 2 Then Return False

        ' A closing segment from the last point back to the first is added only when they differ,
        ' so an outline already ending on its start gets no zero-length segment.
        If ComponentMath.IsSamePoint(CadObj.TraceReal(0), CadObj.TraceReal(CadObj.TraceReal.Length - 1)) = False Then
            If lineObjs Is Nothing Then
                ReDim Preserve lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(0)
        End If

        CadObj.NewStep()

        ' Draws every segment and arc collected so far, including the closing segment just added.
        subDrawColseLineArc(lineObjs, ArcObjs)

        Return True
    End Function

    '左键单击  
    Public Sub subLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        MouseMoveFlag = True
        If state = 0 Then '画线 
            CadObj.SetTipInfo(TipType.黄标, "", "")
            CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")

            If CadObj.TraceReal.Length = 1 Then Return

            If lineObjs Is Nothing Then
                ReDim Preserve lineObjs(0)
            Else
                ReDim Preserve lineObjs(lineObjs.Length)
            End If
            lineObjs(lineObjs.Length - 1).Pt1 = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
            lineObjs(lineObjs.Length - 1).pt2 = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
            stepcol.Add(0, CStr(stepcol.Count + 1))
        Else '画弧
            ' When A was pressed, the trace point before this click is the arc start; a click in
            ' mode 1 only supplies the middle point and advances the mode.
            If CadObj.TraceReal.Length = 1 Then Return
            CadObj.SetTipInfo(TipType.黄标, "", "")

            If state = 1 Then
                state = 2
                MouseMoveArc = True
                stepcol.Add(1, CStr(stepcol.Count + 1))
                Return
            ElseIf state = 2 Then
                ' The arc is fitted through the last three trace points: start, middle, and this
                ' click's end point.
                If CadObj.TraceReal.Length < 3 Then Return
                ReDim ps(2)
                ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 3)
                ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                ' The mode returns to line drawing before the fit is tried, so if
                ' ThreeEnsureCircle fails no arc is stored and the next click adds a plain
                ' segment.
                state = 0
                MouseMoveArc = False
                Dim Radius As Double, c As PointDouble = New PointDouble
                Dim Angle1 As Double = 0.0#, Angle2 As Double = 0.0#
                If ComponentMath.ThreeEnsureCircle(ps(0), ps(1), ps(2), c, Radius, Angle1, Angle2) = False Then Return

                If ArcObjs Is Nothing Then
                    ReDim Preserve ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If

                ArcObjs(ArcObjs.Length - 1).OriginPt = c
                ArcObjs(ArcObjs.Length - 1).Radius = Radius
                ArcObjs(ArcObjs.Length - 1).StartAngle = Angle1
                ArcObjs(ArcObjs.Length - 1).EndAngle = Angle2

                ps = Nothing
                ' Kind 2 lets Escape drop this arc again.
                stepcol.Add(2, CStr(stepcol.Count + 1))
            End If
        End If

    End Sub

    Public Sub subMouseMove(ByVal p As Point)
        If MouseMoveFlag = False Then Return
        ' Every move redraws all committed segments and arcs in screen coordinates, then the
        ' rubber-band piece for the current input.
        If lineObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To lineObjs.Length - 1

                Dim pt1 As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim pt2 As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)

                ComponentMath.DrawLine(pt1, pt2, CadObj, IsRedPen)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To ArcObjs.Length - 1
                Dim c As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius comes from converting a point on the arc, at the start angle
                ' from the center, to screen space and measuring its distance to the converted
                ' center, so the view scale is applied.
                Dim ptTarget As PointDouble = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ptTarget = CadObj.RealToSrc(ptTarget)
                Dim R As Double = ComponentMath.CalcDistance(ptTarget, c)
                Dim Angle3 As Double = 0.0#
                Dim ang1 As Double = 0.0#
                ComponentMath.DrawArc(c, R, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, IsRedPen)
            Next
        End If
        ' In mode 2 the preview arc passes through the last two trace points and the cursor,
        ' converted to real coordinates for the fit.
        If state = 2 Then

            Dim CenterPt As PointDouble = New PointDouble
            Dim Radius As Double = 0
            Dim Angle1, Angle2 As Double
            Angle1 = 0 : Angle2 = 0
            If CadObj.TraceReal.Length < 3 Then Return
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), CenterPt, Radius, Angle1, Angle2) = False Then
                Return
            Else
                Dim ptTarget As PointDouble = New PointDouble
                ' A point one radius left of the center is converted the same way to get the
                ' radius in screen units.
                ptTarget.X = CenterPt.X - Radius
                ptTarget.Y = CenterPt.Y
                CenterPt = CadObj.RealToSrc(CenterPt)
                ptTarget = CadObj.RealToSrc(ptTarget)
                Radius = ComponentMath.CalcDistance(ptTarget, CenterPt)
                ComponentMath.DrawArc(CenterPt, Radius, Angle1, Angle2, CadObj, IsRedPen)
            End If
        Else

            ' Otherwise a line runs from the last trace point to the cursor, which is already in
            ' screen coordinates.
            Dim pt1 As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim pt2 As PointDouble = New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(pt1, pt2, CadObj, IsRedPen)
        End If
    End Sub

    Public Function subKeyPress(ByVal key As Integer) As Boolean
        If key = Keys.Escape Then
            ' Escape needs at least two trace points and then undoes the newest recorded step
            ' through ReBackPt.
            If CadObj.TraceReal Is Nothing Then Return False
            If CadObj.TraceReal.Length < 2 Then Return False
            ReBackPt()
            Return True
        ElseIf key = Asc("a") Or key = Asc("A") Then '画弧
            state = 1

            Return True

        ElseIf key = Asc("u") Or key = Asc("U") Then '悔一步
            If CadObj.TraceReal Is Nothing Then Return True
            ' U shortens the trace by two points: with 5 points, TraceReal is resized to upper
            ' bound 2 and keeps indices 0 to 2. The collected shapes and stepcol are not changed
            ' here.
            If CadObj.TraceReal.Length > 2 Then
                Dim oldTracerealPS() As PointDouble = CadObj.TraceReal
                ReDim CadObj.TraceReal(oldTracerealPS.Length - 3)
                For i As Integer = 0 To oldTracerealPS.Length - 3
                    CadObj.TraceReal(i) = oldTracerealPS(i)
                Next
            End If

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the temporary layer from scratch: its old content is deleted, the layer is set up
    ''' again, and every arc and then every segment is drawn into it through gb.
    ''' </summary>
    Private Sub subDrawColseLineArc(ByVal lineShapes() As LineShape, ByVal ArcShapes() As ArcShape)
        gb.CadObj = Me.CadObj
        gb.fno = fno
        CadObj.DelLayer(fno, False)
        Dim PrjPath As String = PubModule.g_db.m_cn.ConnectionString
        ' This keeps the text between the first "=" and the last \ or /, plus a backslash.
        ' For example, "Source=X\Y\db" gives "X\Y\". The string must contain an "=" before its
        ' last separator, or Substring throws.
        PrjPath = PrjPath.Substring(PrjPath.IndexOf("="c) + 1, PrjPath.LastIndexOfAny("\/".ToCharArray()) - PrjPath.IndexOf("="c) - 1) + "\"
        gb.UpdataPrj_Layer_set()
        Call gb.InitLayer(CadObj, "临时图层", PrjPath)

        If ArcShapes IsNot Nothing Then
            For i As Integer = 0 To ArcShapes.Length - 1
                gb.DrawArc(ArcShapes(i).OriginPt, ArcShapes(i).Radius,
                           ArcShapes(i).StartAngle, ArcShapes(i).EndAngle, 0)
            Next
        End If
        If lineShapes IsNot Nothing Then
            For i As Integer = 0 To lineShapes.Length - 1
                gb.DrawLine(lineShapes(i).Pt1, lineShapes(i).pt2, 0)
            Next
        End If

    End Sub

    Public Sub GetLineArcObjs(ByRef relineObjs As LineShape(), ByRef reArcObjs As ArcShape())
        ' Hands out the arrays themselves, not copies, so later changes by either side are shared.
        relineObjs = lineObjs : reArcObjs = ArcObjs
    End Sub

    ''' <summary>
    ''' Finds closed regions among all objects on the temporary layer. When none are found,
    ''' reClosePs stays Nothing and the selection is cleared.
    ''' </summary>
    Public Sub CreateArea(ByRef reClosePs As Collection())
        reClosePs = Nothing
        Dim closeOBJ As New CloseClass

        Dim reclosePolys() As Collection = Nothing
        Dim tempfids() As Integer = Nothing

        CadObj.GetAllObjs(fno, tempfids)
        closeOBJ.CalParamByfids(CadObj, fno, tempfids)
        closeOBJ.GetAllClose(CadObj, fno, reclosePolys)

        If reclosePolys Is Nothing OrElse reclosePolys.Length = 0 Then
            CadObj.ClearSelected(True)
            Return
        End If

        reClosePs = reclosePolys
        closeOBJ = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the temporary layer's objects, removing the drawn outline.
    ''' </summary>
    Public Sub ClearParam()

        gb.UpdataPrj_Layer_set()
        CadObj.DelLayer(fno, False)
    End Sub

    Private Sub ReBackPt()
        ' Keys are assigned as Count+1 and only the last item is ever removed, so the key
        ' CStr(Count) always names the newest step.
        If stepcol.Count > 0 Then
            Dim userType As Integer = CInt(stepcol.Item(CStr(stepcol.Count)))
            If userType = 0 Then
                If lineObjs IsNot Nothing AndAlso lineObjs.Length > 0 Then
                    ' Drops the last element: a length of 1 gives num -1 and the array becomes
                    ' Nothing, while a length of 3 is ReDim Preserve'd to upper bound 1, keeping
                    ' two.
                    Dim num As Integer = lineObjs.Length - 2
                    If num = -1 Then
                        lineObjs = Nothing
                    Else
                        ReDim Preserve lineObjs(num)
                    End If
                End If
                state = 0
            ElseIf userType = 1 Then
                ' Undoing an arc's middle point returns to waiting for that point.
                state = 1
            ElseIf userType = 2 Then
                If ArcObjs IsNot Nothing AndAlso ArcObjs.Length > 0 Then
                    Dim num As Integer = ArcObjs.Length - 2
                    If num = -1 Then
                        ArcObjs = Nothing
                    Else
                        ReDim Preserve ArcObjs(num)
                    End If
                End If
                ' After a finished arc is removed, the mode goes back to waiting for the arc's end
                ' point.
                state = 2
            End If
            ' Remove with an Integer argument removes by position, here the newest item.
            stepcol.Remove(stepcol.Count)
            If stepcol.Count > 0 Then
            End If
        End If
    End Sub
End Class
