' Collects straight segments and three-point arcs from points picked in a CadCore view. It uses
' the same click, preview and undo flow as the area tool, but does not close the outline or draw a
' layer, and it adds a full-circle mode. Pressing C sets mode 3. The next click moves to mode 4,
' where the preview circle uses the first two trace points as a diameter, and a further click sets
' IsCircle, which IsDrawCirl reports. subLineArcObjs converts the collected shapes into block
' arrays for the caller. subInit must run before any other member.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports Func
Imports CadLib

Public Class DrawLineModleClass
    Private lineObjs As LineShape() = Nothing
    Private ArcObjs As ArcShape() = Nothing
    ''' <summary>
    ''' Modes: 0 lines; 1 and 2 the arc middle and end points as in the area tool; 3 circle
    ''' requested with C; 4 circle previewed and waiting for confirmation.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' Set by a click in mode 4 and cleared only by InitParam.
    ''' </summary>
    Private IsCircle As Boolean = False
    Private ps() As PointDouble = Nothing
    Private MouseMoveFlag As Boolean = False
    Private MouseMoveArc As Boolean = False
    Private Msg As String = ""
    Private steps() As Integer = Nothing '建立 0 画线 1 画弧 2 完成弧 3完成整圆
    Private fno As Integer = 0
    Private gb As New GirderBreakClass()
    Private CadObj As CadCore
    ''' <summary>
    ''' Undo record with keys "1".."n" in adding order. Items are 0 for a segment, 1 for an arc
    ''' middle point and 2 for a finished arc; circle steps add nothing.
    ''' </summary>
    Private stepcol As New Collection 'step,classtype

    Public Function IsDrawCirl() As Boolean
        Return IsCircle
    End Function

    ''' <summary>
    ''' Resets shapes, mode, circle flag and undo records, and restarts the CadCore trace and tool.
    ''' </summary>
    Public Sub InitParam()

        lineObjs = Nothing
        ArcObjs = Nothing


        ps = Nothing
        MouseMoveFlag = False
        MouseMoveArc = False
        Msg = ""
        state = 0
        IsCircle = False
        stepcol.Clear()

        CadObj.SetTool(ToolInfo.线程选择, Nothing, True)
        CadObj.SetTipInfo(TipType.红标, "", "")
        CadObj.SetCursor(CursorType.十字标线)
        CadObj.ResetTracePS()

        CadObj.SetStatusTip("请拾取第一点")
    End Sub

    Public Sub subInit(ByVal reCadObj As CadCore)
        CadObj = reCadObj
        fno = CadObj.GetRealFno(1, 99)
        InitParam()
    End Sub

    '初值输入
    Public Sub subTextEnter(ByVal Value1 As String, ByVal Value2 As String)

        ' With a single trace point there is no segment yet; otherwise the segment joins the last
        ' two trace points.
        If CadObj.TraceReal.Length = 1 Then Return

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
        ' Only reports whether at least two trace points exist; nothing is closed or drawn.
        If CadObj.TraceReal.Length <= 1 Then Return False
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
        ElseIf state = 3 Then
            state = 4
            MouseMoveArc = True
            Return
        ElseIf state = 4 Then
            ' A click in mode 4 marks the circle as chosen and leaves the mode at 4, so the
            ' preview keeps showing it.
            IsCircle = True
        Else '画弧
            If CadObj.TraceReal.Length = 1 Then Return
            CadObj.SetTipInfo(TipType.黄标, "", "")

            ' As in the area tool, this click is the arc's middle point; the next click, in mode
            ' 2, is its end.
            If state = 1 Then
                state = 2
                MouseMoveArc = True
                stepcol.Add(1, CStr(stepcol.Count + 1))
                Return
            ElseIf state = 2 Then
                If CadObj.TraceReal.Length < 3 Then Return
                ReDim ps(2)
                ps(0) = CadObj.TraceReal(CadObj.TraceReal.Length - 3)
                ps(1) = CadObj.TraceReal(CadObj.TraceReal.Length - 2)
                ps(2) = CadObj.TraceReal(CadObj.TraceReal.Length - 1)
                ' The mode returns to 0 before the fit, so if ThreeEnsureCircle fails no arc is
                ' stored.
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
                stepcol.Add(2, CStr(stepcol.Count + 1))
            End If
        End If

    End Sub

    Public Sub subMouseMove(ByVal p As Point)
        If MouseMoveFlag = False Then Return


        ' Mode 4 draws only the circle and returns, so committed segments and arcs are not redrawn
        ' while it is shown.
        If state = 4 Then
            If CadObj.TraceReal.Length < 2 Then Return


            Dim pt1 As PointDouble = CadObj.TraceReal(0)
            Dim pt2 As PointDouble = CadObj.TraceReal(1)

            ' The first two trace points form a diameter: (0,0) and (4,0) give center (2,0) and
            ' radius 2, drawn from 0 to 360.
            Dim ptCenter As New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
            Dim Radius As Double = ComponentMath.CalcDistance(pt1, pt2) / 2
            Dim ang1 As Double = 0
            Dim ang2 As Double = 360

            ' A point one radius left of the center is converted to screen space to get the screen
            ' radius.
            Dim ptTarget As PointDouble = New PointDouble
            ptTarget.X = ptCenter.X - Radius
            ptTarget.Y = ptCenter.Y
            ptCenter = CadObj.RealToSrc(ptCenter)
            ptTarget = CadObj.RealToSrc(ptTarget)
            Radius = ComponentMath.CalcDistance(ptTarget, ptCenter)
            ComponentMath.DrawArc(ptCenter, Radius, ang1, ang2, CadObj, False)
            Return
        End If

        If lineObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To lineObjs.Length - 1

                Dim pt1 As PointDouble = CadObj.RealToSrc(lineObjs(i).Pt1)
                Dim pt2 As PointDouble = CadObj.RealToSrc(lineObjs(i).pt2)

                ComponentMath.DrawLine(pt1, pt2, CadObj, False)
            Next
        End If
        If ArcObjs IsNot Nothing Then
            Dim i As Integer
            For i = 0 To ArcObjs.Length - 1
                Dim c As PointDouble = CadObj.RealToSrc(ArcObjs(i).OriginPt)
                ' The screen radius comes from a converted point on the arc at its start angle, so
                ' the view scale is applied.
                Dim ptTarget As PointDouble = ComponentMath.GetExtendPt(ArcObjs(i).OriginPt, ArcObjs(i).StartAngle, ArcObjs(i).Radius)
                ptTarget = CadObj.RealToSrc(ptTarget)
                Dim R As Double = ComponentMath.CalcDistance(ptTarget, c)
                Dim Angle3 As Double = 0.0#
                Dim ang1 As Double = 0.0#
                ComponentMath.DrawArc(c, R, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle, CadObj, False)
            Next
        End If
        If state = 2 Then

            Dim CenterPt As PointDouble = New PointDouble
            Dim Radius As Double = 0
            Dim Angle1, Angle2 As Double
            Angle1 = 0 : Angle2 = 0
            If CadObj.TraceReal.Length < 3 Then Return
            ' Mode 2 preview arc through the last two trace points and the cursor in real
            ' coordinates.
            If ComponentMath.ThreeEnsureCircle(CadObj.TraceReal(CadObj.TraceReal.Length - 3), CadObj.TraceReal(CadObj.TraceReal.Length - 2), CadObj.SrcToReal(p), CenterPt, Radius, Angle1, Angle2) = False Then
                Return
            Else
                Dim ptTarget As PointDouble = New PointDouble
                ptTarget.X = CenterPt.X - Radius
                ptTarget.Y = CenterPt.Y
                CenterPt = CadObj.RealToSrc(CenterPt)
                ptTarget = CadObj.RealToSrc(ptTarget)
                Radius = ComponentMath.CalcDistance(ptTarget, CenterPt)
                ComponentMath.DrawArc(CenterPt, Radius, Angle1, Angle2, CadObj, False)
            End If
        Else

            ' Rubber-band line from the last trace point to the cursor, which is already in screen
            ' coordinates.
            Dim pt1 As PointDouble = CadObj.RealToSrc(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
            Dim pt2 As PointDouble = New PointDouble(p.X, p.Y)
            ComponentMath.DrawLine(pt1, pt2, CadObj, False)
        End If
    End Sub

    Public Function subKeyPress(ByVal key As Integer) As Boolean
        If key = Keys.Escape Then
            If CadObj.TraceReal Is Nothing Then Return False
            ' Escape undoes the newest recorded segment or arc step and needs at least two trace
            ' points.
            If CadObj.TraceReal.Length < 2 Then Return False
            ReBackPt()
            Return True
        ElseIf key = Asc("a") Or key = Asc("A") Then '画弧
            state = 1

            Return True
        ElseIf key = Asc("C") Or key = Asc("c") Then '画整圆
            ' C starts circle mode; the next left click moves to mode 4.
            state = 3

            Return True
        ElseIf key = Asc("u") Or key = Asc("U") Then '悔一步
            If CadObj.TraceReal Is Nothing Then Return True
            ' U keeps only TraceReal's first Length-2 points, so 6 points become 4. Shapes and
            ' undo records stay as they are.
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
    ''' Appends rather than replaces: each segment and arc becomes a block through
    ''' LayerObjectClass.ConstructGraphy and is added after whatever the caller's arrays already
    ''' hold, growing them by one per shape.
    ''' </summary>
    Public Sub subLineArcObjs(ByRef reLineObjs As PolyLineBlock(), ByRef reArcObjs As ArcBlock())
        If lineObjs IsNot Nothing Then
            For i As Integer = 0 To lineObjs.Length - 1
                If reLineObjs Is Nothing Then
                    ReDim Preserve reLineObjs(0)
                Else
                    ReDim Preserve reLineObjs(reLineObjs.Length)
                End If
                reLineObjs(reLineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(lineObjs(i).Pt1, lineObjs(i).pt2)
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i As Integer = 0 To ArcObjs.Length - 1

                If reArcObjs Is Nothing Then
                    ReDim Preserve reArcObjs(0)
                Else
                    ReDim Preserve reArcObjs(reArcObjs.Length)
                End If
                reArcObjs(reArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(ArcObjs(i).OriginPt, ArcObjs(i).Radius, ArcObjs(i).StartAngle, ArcObjs(i).EndAngle)
            Next
        End If

    End Sub
    Private Sub ReBackPt()
        If stepcol.Count > 0 Then
            ' Keys are assigned as Count+1 and only the last item is removed, so CStr(Count)
            ' always names the newest step.
            Dim userType As Integer = CInt(stepcol.Item(CStr(stepcol.Count)))
            If userType = 0 Then
                If lineObjs IsNot Nothing AndAlso lineObjs.Length > 0 Then
                    ' A length of 1 gives num -1 and the array becomes Nothing, while a length of
                    ' 3 is cut to upper bound 1, keeping two.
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
                ' Removing a finished arc returns to waiting for its end point.
                state = 2
            End If
            ' Removes by position, so the newest step goes.
            stepcol.Remove(stepcol.Count)
            If stepcol.Count > 0 Then
            End If
        End If
    End Sub
End Class
