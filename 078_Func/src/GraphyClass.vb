''' <summary>
''' Builds CadLib drawing objects (text labels, two-point and multi-point polylines, arcs, circles
''' stored as ellipses, and unions of lines and arcs) from points and radii. Add methods pass them
''' to CadCore.AppendObject, and Edit methods replace record rec.fid under fno through EditObject.
''' Label placement runs through CalcLabPos for straight segments. Arc labels go through
''' CalcArcLabPos, which turns the arc's midpoint tangent into a segment for CalcLabPos1. Arcs store
''' mirrored angles, 360 minus end and 360 minus start, and are bounded by the square around their
''' circle. The shared FontSize sets the text size of every label built here.
''' </summary>
Public Class GraphyClass
    ''' <summary>
    ''' Text height in drawing units given to each TextObjectBlock created in this class; it is also
    ''' the size measured when placing labels.
    ''' </summary>
    Private Shared FontSize As Integer = 160
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pencode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = pencode
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' A clearance of 200 is added to half the text height, so the label sits that far from the
        ' segment's midpoint.
        GraphyClass.CalcLabPos(obj, pt1, pt2, 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    ''' <summary>
    ''' Unlike the other overload, the text is not measured: it is anchored exactly at pt and uses
    ''' the caller's angle unchanged.
    ''' </summary>
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal Angle As Integer, ByVal penCode As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = penCode
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.Angle = Angle
        obj.X = pt.X
        obj.Y = pt.Y
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Shared Sub AddLineFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal width As Integer, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim obj As New CadLib.TextObjectBlock
        obj.PenCode = pencode
        obj.PatternCode = PatternCode
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        ' The clearance grows with the line width, so a wide line pushes its label further off,
        ' e.g. width 50 gives half the text height plus 250.
        CalcLabPos(obj, pt1, pt2, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Shared Sub AddArcFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, _
                           ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal Pencode As Integer)

        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        obj.PenCode = Pencode
        ' The arc is split at its mid-angle and the label is placed outside it, with clearance
        ' width + 200.
        CalcArcLabPos(Cadobj, obj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Shared Sub AddArc(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pencode As Integer)
        ' Radii below 1 are dropped without appending anything.
        If r < 1 Then Exit Sub
        Dim MyArc As New CadLib.ArcBlock
        MyArc.PenCode = pencode
        ' Mirroring swaps start and end, which keeps start below end: a caller's 30..90 is stored
        ' as 270..330.
        MyArc.StartAng = 360 - EndAngle
        MyArc.EndAng = 360 - StartAngle
        ' The arc is defined by the bounding square of its full circle, side 2r, centred on pt.
        MyArc.DblMbr.XMin = pt.X - r
        MyArc.DblMbr.YMin = pt.Y - r
        MyArc.DblMbr.XMax = pt.X + r
        MyArc.DblMbr.YMax = pt.Y + r
        Cadobj.AppendObject(fno, MyArc, rec)
    End Sub

    Public Shared Sub AddLine(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' Zero-length segments are skipped, so no degenerate polyline reaches the drawing.
        If ComponentMath.IsSamePoint(pt1, pt2) Then Exit Sub
        Dim MyPl As New CadLib.PolyLineBlock
        Dim p(1) As CadLib.PointDouble
        MyPl.PatternCode = PatternCode
        MyPl.PenCode = pencode
        MyPl.ps = p
        p(0) = pt1
        p(1) = pt2
        cadobj.AppendObject(fno, MyPl, rec)
    End Sub
    Public Shared Sub AddLines(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ps() As CadLib.PointDouble, _
                               ByVal penCode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' Only a Nothing array is rejected; an empty or one-point array is still appended.
        If Ps Is Nothing Then Exit Sub
        Dim MyPl As New CadLib.PolyLineBlock
        MyPl.PenCode = penCode
        MyPl.PatternCode = PatternCode
        MyPl.ps = Ps
        Cadobj.AppendObject(fno, MyPl, rec)
    End Sub

    Public Shared Sub AddElliPs(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal pencode As Integer)
        ' A circle is stored as an ellipse whose bounding box is a square of side 2r.
        If r < 1 Then Exit Sub
        Dim obj As New CadLib.EllipseBlock
        obj.PenCode = pencode
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Shared Sub AddUnion(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal LineObj() As CadLib.PolyLineBlock, ByVal ArcObj() As CadLib.ArcBlock, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim obj As New CadLib.UnionBlock
        obj.PenCode = pencode
        obj.PatternCode = PatternCode
        ' Nothing is appended when both inputs are Nothing.
        If LineObj Is Nothing AndAlso ArcObj Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        If Not LineObj Is Nothing Then
            For i = 0 To LineObj.Length - 1
                ' A line piece is dropped when its first two points coincide; only ps(0) and ps(1)
                ' are compared.
                If ComponentMath.IsSamePoint(LineObj(i).ps(0), LineObj(i).ps(1)) Then Continue For
                obj.data.Add(LineObj(i))
            Next
        End If
        If Not ArcObj Is Nothing Then
            For i = 0 To ArcObj.Length - 1
                obj.data.Add(ArcObj(i))
            Next
        End If
        ' If every line was degenerate and there were no arcs, the empty union is not appended.
        If obj.data.Count = 0 Then Exit Sub
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    ''' <summary>
    ''' Builds an arc with the same mirrored angles and bounding square as AddArc, but with no pen
    ''' code and no radius check, for callers that collect pieces for AddUnion.
    ''' </summary>
    Public Shared Function ArcObj(ByVal Origin As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As CadLib.ArcBlock
        Dim MyArc As New CadLib.ArcBlock
        MyArc.StartAng = 360 - EndAngle
        MyArc.EndAng = 360 - StartAngle
        MyArc.DblMbr.XMin = Origin.X - Radius
        MyArc.DblMbr.YMin = Origin.Y - Radius
        MyArc.DblMbr.XMax = Origin.X + Radius
        MyArc.DblMbr.YMax = Origin.Y + Radius
        Return MyArc
    End Function

    ''' <summary>
    ''' Builds a bare two-point polyline with no pen or pattern, as a piece for AddUnion.
    ''' </summary>
    Public Shared Function LineObj(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As CadLib.PolyLineBlock
        Dim ps(1) As CadLib.PointDouble
        ps(0) = pt1
        ps(1) = pt2
        Dim l As New CadLib.PolyLineBlock
        l.ps = ps
        Return l
    End Function

    Public Shared Function LineObj(ByVal ps() As CadLib.PointDouble) As CadLib.PolyLineBlock
        Dim ps1(ps.Length - 1) As CadLib.PointDouble
        ps1 = ps
        Dim l As New CadLib.PolyLineBlock
        l.ps = ps1
        Return l
    End Function

    ''' <summary>
    ''' Builds a fresh record from type, fid and caption, so the replaced object gets only these
    ''' record fields.
    ''' </summary>
    Public Sub EditFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal caption As String)
        Dim rec As New CadLib.GraphyRec
        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        rec.type = Type
        rec.fid = fid
        rec.caption = caption
        obj.TextStr = caption
        GraphyClass.CalcLabPos(obj, pt1, pt2, 200)
        CadObj.EditObject(fno, fid, obj, rec)
    End Sub

    Public Sub EditFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal labObj As CadLib.GraphicsBlock)
        ' Replaces the stored object with a block the caller has already built and positioned.
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    Public Sub EditFontpc(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        ' Clearance 0 keeps the label only half the text height from the line, closer than
        ' EditFont's 200.
        GraphyClass.CalcLabPos(obj, pt1, pt2, 0)
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    ''' <summary>
    ''' 编辑圆弧文字
    ''' </summary>
    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, _
                           ByVal StartAngle As Double, ByVal EndAngle As Double)

        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        ' Re-places the arc label with clearance 200. EditArcFontPC below uses 0.
        CalcArcLabPos(Cadobj, obj, Ori, Radius, StartAngle, EndAngle, 120, 200)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub

    ''' <summary>
    ''' 修改圆弧标注点
    ''' </summary>
    Public Sub EditArcFontPC(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, _
                         ByVal StartAngle As Double, ByVal EndAngle As Double)

        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = rec.caption
        CalcArcLabPos(Cadobj, obj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub

    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim obj As New CadLib.TextObjectBlock
        obj.TextSize = FontSize
        obj.TextStr = Rec.caption
        GraphyClass.CalcLabPos(obj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    Public Sub EditLineFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal width As Integer)
        Dim obj As New CadLib.TextObjectBlock
        obj.TextStr = rec.caption
        obj.TextSize = FontSize
        ' Same placement as AddLineFont, so an edited label lands where a new one would.
        CalcLabPos(obj, pt1, pt2, width + 200)
        Cadobj.EditObject(fno, rec.fid, obj, rec)
    End Sub

    ''' <summary>
    ''' Only the geometry is set on the replacement polyline; no pen or pattern code is assigned
    ''' here.
    ''' </summary>
    Public Sub EditLines(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ps() As CadLib.PointDouble)
        Dim MyPl As New CadLib.PolyLineBlock
        MyPl.ps = Ps
        Cadobj.EditObject(fno, Rec.fid, MyPl, Rec)
    End Sub

    Public Sub EditArc(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        Dim MyArc As New CadLib.ArcBlock
        ' Same angle mirroring as AddArc, so edited arcs keep the stored convention.
        MyArc.StartAng = 360 - EndAng
        MyArc.EndAng = 360 - StartAng
        MyArc.DblMbr.XMin = pt.X - r
        MyArc.DblMbr.YMin = pt.Y - r
        MyArc.DblMbr.XMax = pt.X + r
        MyArc.DblMbr.YMax = pt.Y + r
        CadObj.EditObject(fno, Rec.fid, MyArc, Rec)
    End Sub

    Public Sub EditLine(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim MyPl As New CadLib.PolyLineBlock
        Dim p(1) As CadLib.PointDouble
        MyPl.ps = p
        p(0) = pt1
        p(1) = pt2
        CadObj.EditObject(fno, Rec.fid, MyPl, Rec)
    End Sub

    Public Sub EditEllips(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double)
        Dim obj As New CadLib.EllipseBlock
        ' Same square-bounded ellipse as AddElliPs, without the radius check.
        obj.DblMbr.XMin = pt.X - r
        obj.DblMbr.YMin = pt.Y - r
        obj.DblMbr.XMax = pt.X + r
        obj.DblMbr.YMax = pt.Y + r
        Cadobj.EditObject(fno, Rec.fid, obj, Rec)
    End Sub

    ''' <summary>
    ''' 计算标注文字位置
    ''' </summary>
    Public Shared Sub CalcLabPos(ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Hight As Integer)
        ' Text is measured from the bounds of an Arial outline in style 2 (italic) at TextSize, so
        ' the result does not depend on a screen.
        Dim sz As New SizeF
        sz.Width = 0
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim ff As New FontFamily("arial")
        gp.AddString(obj.TextStr, ff, 2, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rect As RectangleF = gp.GetBounds()
        gp.Dispose()
        ff.Dispose()
        sz.Width = rect.Width
        sz.Height = rect.Height
        ' h is the text width; d is the distance from the midpoint: half the text height plus the
        ' clearance.
        Dim h As Double = sz.Width
        Dim d As Double = sz.Height / 2 + Hight
        Dim angel As Double = 0
        ' angel keeps the line direction, with 360 normalised to 0, for finding the normal below.
        obj.Angle = ComponentMath.GetLineAngle(pt1, pt2)
        If obj.Angle = 360 Then obj.Angle = 0
        angel = obj.Angle
        ' The text angle becomes the negated line direction, folded so text never reads upside
        ' down: 30 gives -30, 120 gives 60, 210 gives -30, 300 gives 60.
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then obj.Angle -= 180
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        angel += 90
        If angel >= 360 Then
            angel -= 360
        ElseIf angel >= 180 Then
            angel -= 180
        End If
        Dim ag As Double = angel * Math.PI / 180
        Dim pt As CadLib.PointDouble
        pt.X = (pt1.X + pt2.X) / 2
        pt.Y = (pt1.Y + pt2.Y) / 2
        pt.X += d * Math.Cos(ag)
        ' Abs keeps the offset on the +Y side of the midpoint. For a horizontal line the normal is
        ' 90, so the point moves up by d.
        pt.Y += Math.Abs(d * Math.Sin(ag))


        ' The anchor starts half the text width left of the offset point and is rotated about that
        ' point by angel - 90. For a horizontal line this gives (midX - h/2, midY + d), which
        ' centres the text over the line.
        obj.X = pt.X - h / 2
        obj.Y = pt.Y
        Dim pt3 As New CadLib.PointDouble(obj.X, obj.Y)
        ComponentMath.RotatePoint(pt3, angel - 90, pt)
        obj.X = pt3.X
        obj.Y = pt3.Y
    End Sub

    Public Shared Sub CalcLabPos1(ByVal cadobj As CadLib.CadCore, ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        ' Same upside-down folding as CalcLabPos, but without first mapping 360 to 0, so an angle
        ' of exactly 360 becomes -180 here.
        obj.Angle = ComponentMath.GetLineAngle(pt1, pt2)
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then
            obj.Angle -= 180
        End If
        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        Dim sz As New SizeF
        sz.Width = 0
        Dim F As New Font("arial", obj.TextSize)
        ' Size comes from MeasureString on cadobj.g.g with an Arial font, not from an outline path
        ' as in CalcLabPos.
        sz = cadobj.g.g.MeasureString(obj.TextStr, F)
        F.Dispose()

        Dim h As Double = sz.Width
        Dim d As Double = sz.Height / 2 + Hight

        Dim pt As CadLib.PointDouble
        ' The midpoint is rounded to whole units with CInt, which rounds halves to even.
        pt.X = CInt((pt1.X + pt2.X) / 2)
        pt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ' The label is pushed d along the caller's Angle, not along a computed normal. Angle is
        ' then turned 90 degrees (e.g. 45 becomes 135, 270 becomes 180) and the point moves a
        ' further half text width.
        pt = ComponentMath.GetExtendPt(pt, Angle, d)
        ' Only one 360 is removed, and only after the first push, so the normalised value affects
        ' only the second step.
        If Angle > 360 Then
            Angle -= 360
        End If
        If Angle > 180 Then
            Angle -= 90
        Else
            Angle += 90
        End If
        pt = ComponentMath.GetExtendPt(pt, Angle, CInt(h / 2))
        obj.X = pt.X
        obj.Y = pt.Y
    End Sub

    Public Shared Sub CalcArcLabPos(ByVal cadobj As CadLib.CadCore, ByRef obj As CadLib.TextObjectBlock, ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, _
                               ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)

        ' The mid-angle of the arc, e.g. 30..90 gives 60, fixes the point ap on the arc where the
        ' label goes.
        Dim ag As Double = (StartAngle + EndAngle) / 2
        Dim ap As CadLib.PointDouble = ComponentMath.GetExtendPt(OriginPt, ag, Radius)
        Dim s As Double = ComponentMath.GetTangentSlope(ap, OriginPt, Radius, StartAngle, EndAngle)
        ' Points 1000 units back and forward along the tangent make a 2000-unit segment centred on
        ' ap. Its midpoint in CalcLabPos1 is therefore ap, rounded, and the label is pushed
        ' outward along the mid-angle.
        Dim p1 As CadLib.PointDouble = ComponentMath.GetExtendPt(ap, s + 180, 1000)
        Dim p2 As CadLib.PointDouble = ComponentMath.GetExtendPt(ap, s, 1000)
        CalcLabPos1(cadobj, obj, p1, p2, CInt(ag), Hight)
    End Sub

End Class
