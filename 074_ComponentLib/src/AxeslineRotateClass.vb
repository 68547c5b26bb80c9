' Rotates one axis line or arc about a chosen base point. The first left click picks the object
' and the second sets the base point. A third click or a typed angle then fixes the rotation.
' While it waits, MouseMove draws a blue preview on the screen graphics. The rotation angle is the
' direction from BasePt to EndPt. SetLinePs and SetArcPs apply it to the stored geometry, and
' RotateAxesLine writes the result back through EditLine or EditArc. SelectFid of 0 marks that no
' object is picked yet.
Option Strict Off
Option Explicit On
Public Class AxeslineRotateClass
    Inherits AxesClass
    ''' <summary>
    ''' True after the base point is set; enables the preview, the typed angle and the finishing
    ''' click.
    ''' </summary>
    Dim MouseMoveFlag As Boolean = False
    Dim BasePt As New CadLib.PointDouble ''基点
    Dim EndPt As New CadLib.PointDouble  ''第二点
    ''' <summary>
    ''' Cached from the first pick; SetInitState zeroes both so the next left click picks an object
    ''' again.
    ''' </summary>
    Dim SelectFno As Integer = 0
    Dim SelectFid As Integer = 0

    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        SetInitState()

    End Sub

    Private Sub SetInitState()
        Me.SelectFid = 0
        Me.SelectFno = 0
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "请选择对象", "")
        CNOArry = Nothing
        ReDim CNOArry(0)
        CNOArry(0) = GetRealCNO(CadObj.CurPaper, FNO)
        CadObj.SetTool(CadLib.ToolInfo.entrytool, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)
    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)
        If MouseMoveFlag = False Then Exit Sub
        Dim typedAngle As Single
        ' Text that isn't a number is ignored and the tool keeps waiting.
        If Not Single.TryParse(Value1, typedAngle) Then Exit Sub
        CadObj.NewStep()

        ' The typed angle becomes a point 1000 units from BasePt in that direction, so
        ' RotateAxesLine reads the angle from BasePt to EndPt just as it does for a clicked point.
        EndPt = Func.ComponentMath.GetExtendPt(BasePt, typedAngle, 1000)
        RotateAxesLine()

        MouseMoveFlag = False
        SetInitState()
        CadObj.Repaint(CadLib.RepaintType.MemBmp)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        MouseMoveFlag = False
        ' Dropping the flag first stops the preview and the typed-angle path before the base
        ' reset.
        ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If MouseMoveFlag = False Then
            If SelectFid = 0 Then
                CadObj.GetSelectedObj()
                ' An empty pick clears the selection and stays in the object-picking state.
                If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length = 0 Then CadObj.ClearSelected(True) : Exit Sub
                SelectFno = CadObj.SelectFno(0)
                SelectFid = CadObj.SelectFid(0)
                CadObj.SetTipInfo(CadLib.TipType.Tip1, "请选择基点", "")
                ' Switches to point input so the next click is read through TraceReal as the base
                ' point.
                CadObj.SetTool(CadLib.ToolInfo.TPoint, Nothing, True)
            Else
                BasePt = CadObj.TraceReal(0)
                CadObj.SetTipInfo(CadLib.TipType.Tip2, "输入角度", "")
                MouseMoveFlag = True
            End If
        Else
            CadObj.NewStep()
            EndPt = CadObj.TraceReal(0)
            RotateAxesLine()
            MouseMoveFlag = False
            SetInitState()
            CadObj.Repaint(CadLib.RepaintType.MemBmp)

        End If
    End Sub
    ''' <summary>
    ''' Reads the object fresh each time; anything that is not a polyline is treated as an arc.
    ''' </summary>
    Private Sub RotateAxesLine()
        Dim cadblock As CadLib.GraphicsBlock = Nothing
        cadblock = CadObj.GetObjValue(SelectFno, SelectFid)
        If TypeOf cadblock Is CadLib.PolyLineBlock Then
            Dim Pt1, Pt2 As CadLib.PointDouble
            Dim angle As Double

            angle = Func.ComponentMath.GetLineAngle(BasePt, EndPt)
            SetLinePs(Pt1, Pt2, angle)

            Dim rec = New CadLib.GraphyRec
            CadObj.GetRecByfid(SelectFno, SelectFid, rec)
            EditLine(SelectFno, rec, CadObj, Pt1, Pt2)
        Else
            Dim angle As Double
            Dim arc As ArcShape
            arc = New ArcShape
            angle = Func.ComponentMath.GetLineAngle(BasePt, EndPt)
            SetArcPs(arc, angle)

            Dim rec = New CadLib.GraphyRec
            CadObj.GetRecByfid(SelectFno, SelectFid, rec)
            EditArc(SelectFno, rec, CadObj, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)
        End If
    End Sub
    Private Sub SetLinePs(ByRef Pt1 As CadLib.PointDouble, ByRef Pt2 As CadLib.PointDouble, ByVal angle As Double)
        Dim pl As CadLib.PolyLineBlock
        Dim oldangle As Double = 0
        pl = New CadLib.PolyLineBlock

        CadObj.GetObjValue(pl, SelectFno, SelectFid)
        Pt1 = pl.ps(0)
        Pt2 = pl.ps(1)

        ' Each endpoint keeps its distance from BasePt, and its angle around BasePt grows by the
        ' rotation: an endpoint 5 units out at 10 degrees, rotated by 30, lands 5 units out at 40
        ' degrees.
        oldangle = Func.ComponentMath.GetLineAngle(BasePt, Pt1)
        Pt1 = Func.ComponentMath.GetExtendPt(BasePt, oldangle + angle, Func.ComponentMath.CalcDistance(Pt1, BasePt))

        oldangle = Func.ComponentMath.GetLineAngle(BasePt, Pt2)
        Pt2 = Func.ComponentMath.GetExtendPt(BasePt, oldangle + angle, Func.ComponentMath.CalcDistance(Pt2, BasePt))

    End Sub
    ''' <summary>
    ''' Origin and radius come from the arc's bounding rectangle and stay fixed. The angles are
    ''' swapped, taken from 360 and shifted: block angles 30 to 90 with a rotation of 15 give 285 to
    ''' 345.
    ''' </summary>
    Private Sub SetArcPs(ByRef arc As ArcShape, ByVal angle As Double)
        Dim a2 As CadLib.ArcBlock
        a2 = New CadLib.ArcBlock

        CadObj.GetObjValue(a2, SelectFno, SelectFid)
        arc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(a2.DblMbr)
        arc.Radius = Func.ComponentMath.GetRadiusByMbr(a2.DblMbr)
        arc.StartAngle = 360 - a2.EndAng + angle
        arc.EndAngle = 360 - a2.StartAng + angle
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(CadLib.RepaintType.MemBmp)
    End Sub

    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        ' Nothing is drawn until the base point exists.
        If MouseMoveFlag = False Then Exit Sub
        Dim cadblock As CadLib.GraphicsBlock = Nothing
        cadblock = CadObj.GetObjValue(SelectFno, SelectFid)
        If TypeOf cadblock Is CadLib.PolyLineBlock Then
            Dim newpt1, newpt2 As CadLib.PointDouble
            Dim angle As Double
            Dim Ptemp1, Ptemp2 As CadLib.PointDouble

            ' The angle follows the current trace point, so the preview tracks the cursor; it is
            ' drawn directly on CadObj.g after RealToSrc converts to screen coordinates.
            angle = Func.ComponentMath.GetLineAngle(BasePt, CadObj.TraceReal(0))
            SetLinePs(newpt1, newpt2, angle)
            Ptemp1 = CadObj.RealToSrc(newpt1)
            Ptemp2 = CadObj.RealToSrc(newpt2)
            CadObj.g.DrawLine(System.Drawing.Pens.Blue, Func.ComponentMath.PointDblToPoint(Ptemp1), Func.ComponentMath.PointDblToPoint(Ptemp2))
        Else
            Dim angle As Double
            Dim arc As ArcShape
            arc = New ArcShape

            Dim p1 As CadLib.PointDouble '经挪动后的原点
            Dim ptemp1 As CadLib.PointDouble '原点在屏幕上的对应点
            Dim r As Double ''弧的半径
            angle = Func.ComponentMath.GetLineAngle(BasePt, CadObj.TraceReal(0))
            SetArcPs(arc, angle)

            Dim Ps(1) As CadLib.PointDouble

            Func.ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Ps)
            p1 = CadObj.RealToSrc(arc.OriginPt)
            ptemp1 = CadObj.RealToSrc(Ps(0))
            ' The screen radius is measured between the converted origin and the converted first
            ' arc end, so it follows the current view scale.
            r = Func.ComponentMath.CalcDistance(p1, ptemp1)

            ' DrawArc takes a square around the screen origin, a start angle and a sweep of
            ' EndAngle minus StartAngle: 285 to 345 sweeps 60 degrees.
            CadObj.g.DrawArc(System.Drawing.Pens.Blue, CInt(p1.X - r), CInt(p1.Y - r), CSng(r * 2), CSng(r * 2), CSng(arc.StartAngle), CSng(arc.EndAngle - arc.StartAngle))

        End If
    End Sub

End Class
