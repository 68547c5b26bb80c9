' Base class for drawable DXF entities. It holds an entity's style (layer, line type, colour,
' width, RGB and insertion scale) and supplies the geometry and pen helpers that derived entities
' use when they draw into a CadCore. Derived classes override the draw and GetdrawObj hooks and
' transform points with RoatScalPt. They get a pen code per layer and colour from SetSrcGraphPen
' and add labels through AddEntityFont, which places text with CalcTextPos. Pen codes are kept in
' the shared srcpencodes and srcpens collections keyed by layer number, so each combination of
' layer, width and colour is registered with the CadCore only once. The bulge helpers turn a
' polyline segment's bulge value into an arc centre and radius.
Imports System.Drawing
Imports CadLib
Imports Func

Public Class DXFEntity
    Public layerName As String = ""
    Public ltypeName As String = ""
    Public colorDXF As String = ""
    Public width As String = ""
    Public qjWidth As String = ""
    Public colorName As String = ""
    ''' <summary>
    ''' Colour components default to white. Derived entities pass R, G, B and objWidth to
    ''' SetSrcGraphPen to get a pen code.
    ''' </summary>
    Public R As Integer = 255
    Public G As Integer = 255
    Public B As Integer = 255
    Public objWidth As Integer = 1
    Public isBlock As Boolean = False
    '临时变量用于记录图元或块图元的插入比例
    Public xls As Double = 0
    Public yls As Double = 0
    Public zls As Double = 1

    ''' <summary>
    ''' Empty hooks that derived entities override for the overload they support; the base versions
    ''' draw nothing.
    ''' </summary>
    Public Overridable Sub draw(cad As CadLib.CadCore, dx As Double, dy As Double, Scaling As Double)

    End Sub
    Public Overridable Sub draw(cad As CadLib.CadCore, insert As DXFInsert, dx As Double, dy As Double, scaling As Double)

    End Sub

    ''' <summary>
    ''' The base version returns Nothing, so callers get no graphics block unless a derived class
    ''' overrides this.
    ''' </summary>
    Public Overridable Function GetdrawObj(cad As CadLib.CadCore, insert As DXFInsert, dx As Double, dy As Double, scaling As Double) As GraphicsBlock
        Dim graphBlcok As GraphicsBlock = Nothing
        Return graphBlcok
    End Function
    ''' <summary>
    ''' Returns through pencode the pen for this layer, width and colour, and registers new pens
    ''' with the CadCore only the first time a combination is seen. Each combination takes two
    ''' consecutive codes: the odd code draws in the entity colour and the next even code in grey,
    ''' each with a matching solid brush. srcpencodes maps a layer number to its keys and codes, and
    ''' srcpens maps a layer number to CadPen records keyed by code. Every path shown returns True.
    ''' </summary>
    Public Function SetSrcGraphPen(ByVal cad As CadLib.CadCore, ByVal fno As Integer, ByVal R As Integer, ByVal G As Integer, ByVal B As Integer, ByVal penwidth As Integer, ByRef pencode As Integer) As Boolean
        Dim srcpencol, srcpencolrec As Collection
        Dim srcpen As CadPen
        Dim keys() As String
        ' Grey used for the companion pen and brush at pencode + 1.
        Dim selR = 192, selG = 192, selB = 192

        ' The first combination seen on a layer always gets codes 1 and 2.
        If srcpencodes.Contains(CStr(fno)) = False Then
            srcpencol = New Collection
            pencode = 1
            cad.AddLayerColor(fno, pencode, R, G, B, penwidth) '设置画笔参数.
            cad.AddLayerColor(fno, pencode + 1, selR, selG, selB, penwidth) '设置画笔参数.
            cad.AddLayerBrush(fno, pencode, 2, R, G, B, R, G, B) '设置填充画刷参数.
            cad.AddLayerBrush(fno, pencode + 1, 2, selR, selG, selB, selR, selG, selB) '设置填充画刷参数.

            ' The key joins layer, width and RGB with "+" in the same order the Else branch uses
            ' for lookup, so a later call with identical arguments finds it.
            srcpencol.Add(pencode, CStr(fno) & "+" & CStr(penwidth) & "+" & CStr(R) & "+" & CStr(G) & "+" & CStr(B))
            srcpencodes.Add(srcpencol, CStr(fno))

            srcpencolrec = New Collection
            srcpen = New CadPen
            srcpen.pencode = pencode
            srcpen.fno = fno
            srcpen.r = R
            srcpen.g = G
            srcpen.b = B
            srcpen.penwidth = penwidth
            srcpencolrec.Add(srcpen, CStr(pencode))
            srcpens.Add(srcpencolrec, CStr(fno))
        Else
            srcpencol = srcpencodes.Item(CStr(fno))
            srcpencolrec = srcpens.Item(CStr(fno))
            keys = New String() {CStr(fno), CStr(penwidth), CStr(R), CStr(G), CStr(B)}
            ' An identical layer, width and colour reuses the stored code without calling the
            ' CadCore again.
            If srcpencol.Contains(Join(keys, "+")) = True Then
                pencode = srcpencol.Item(Join(keys, "+"))
            Else
                ' Codes advance by two per combination: a layer holding one key gets 3 (grey 4),
                ' and one with two keys gets 5 (grey 6). Count must be read before the Add below
                ' for this to hold.
                pencode = srcpencol.Count * 2 + 1
                srcpencol.Add(pencode, Join(keys, "+"))
                cad.AddLayerColor(fno, pencode, R, G, B, penwidth) '设置画笔参数.
                cad.AddLayerColor(fno, pencode + 1, selR, selG, selB, penwidth) '设置画笔参数.
                cad.AddLayerBrush(fno, pencode, 2, R, G, B, R, G, B) '设置填充画刷参数.
                cad.AddLayerBrush(fno, pencode + 1, 2, selR, selG, selB, selR, selG, selB) '设置填充画刷参数.

                srcpen = New CadPen
                srcpen.pencode = pencode
                srcpen.fno = fno
                srcpen.r = R
                srcpen.g = G
                srcpen.b = B
                srcpen.penwidth = penwidth
                srcpencolrec.Add(srcpen, CStr(pencode))
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Scales pt1 about pt by separate x and y factors, then rotates it by angle around the same pt
    ''' with HightRotatePoint, updating pt1 in place. Example: pt1 (4,2), pt (1,1) and factors 2 and
    ''' 3 give (7,4) before rotation.
    ''' </summary>
    Public Sub RoatScalPt(ByRef pt1 As PointDouble, ByVal angle As Double, ByVal xScaline As Double, ByVal yScaline As Double, ByVal pt As PointDouble)
        pt1.X = (pt1.X - pt.X) * xScaline + pt.X
        pt1.Y = (pt1.Y - pt.Y) * yScaline + pt.Y
        HightRotatePoint(pt1, angle, pt)
    End Sub
    ''' <summary>
    ''' Shifts pt1 by insetPt minus blockpt, then scales about the origin because x and y stay zero;
    ''' there is no rotation. Example: pt1 (5,5), blockpt (1,1), insetPt (10,0) and factors 2 and 2
    ''' give (28,8).
    ''' </summary>
    Public Sub RoatScalPt(ByRef pt1 As PointDouble, ByVal xScaline As Double, ByVal yScaline As Double, ByVal blockpt As PointDouble, ByVal insetPt As PointDouble)
        Dim x As Double = 0
        Dim y As Double = 0
        pt1.X = (pt1.X - blockpt.X + insetPt.X) * xScaline + x
        pt1.Y = (pt1.Y - blockpt.Y + insetPt.Y) * yScaline + y
    End Sub
    ''' <summary>
    ''' Adds the record's caption as a text object on layer fno, placed along the segment pt1 to pt2
    ''' by CalcTextPos. A font size of 0 adds nothing. This overload does not set PenCode.
    ''' </summary>
    Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fsize As Integer, ByVal hight As Integer)
        Dim obj As New TextObjectBlock
        If fsize = 0 Then
            Exit Sub
        End If
        obj.TextSize = fsize
        obj.TextStr = rec.caption
        CalcTextPos(obj, pt1, pt2)
        Cadobj.AppendObject(fno, CType(obj, GraphicsBlock), rec)
    End Sub
    ''' <summary>
    ''' Works like the previous overload but also gives the text the passed pen code.
    ''' </summary>
    Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fsize As Integer, ByVal hight As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        If fsize = 0 Then
            Exit Sub
        End If
        obj.PenCode = pencode
        obj.TextSize = fsize
        obj.TextStr = rec.caption
        CalcTextPos(obj, pt1, pt2)
        Cadobj.AppendObject(fno, CType(obj, GraphicsBlock), rec)
    End Sub
    ''' <summary>
    ''' Places the text at pt1 with a given rotation instead of along a segment. A negative size is
    ''' used as its absolute value, and 0 still adds nothing.
    ''' </summary>
    Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal angle As Double, ByVal fsize As Integer, ByVal hight As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        If fsize = 0 Then
            Exit Sub
        End If
        obj.PenCode = pencode
        obj.TextSize = Math.Abs(fsize)
        obj.TextStr = rec.caption
        CalcTextPos(obj, pt1, angle)
        cadobj.AppendObject(fno, CType(obj, GraphicsBlock), rec)
    End Sub
    ''' <summary>
    ''' Uses hight as the text size and puts the text exactly at pt1 without measuring it; a hight
    ''' of 0 adds nothing.
    ''' </summary>
    Sub AddEntityFont1(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal angle As Double, ByVal hight As Integer, ByVal pencode As Integer)
        Dim obj As New TextObjectBlock
        If hight = 0 Then
            Exit Sub
        End If
        obj.PenCode = pencode
        obj.TextSize = hight
        obj.TextStr = rec.caption

        obj.X = pt1.X
        obj.Y = pt1.Y
        ' The stored angle is 360 minus the given angle, the same convention CalcTextPos uses with
        ' an angle.
        obj.Angle = 360 - angle
        cadobj.AppendObject(fno, CType(obj, GraphicsBlock), rec)
    End Sub
    ''' <summary>
    ''' Measures the text's bounding box as Arial italic at TextSize. It then sets the text position
    ''' to pt1 raised by the text height and rotated by angle about pt1.
    ''' </summary>
    Public Sub CalcTextPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal angle As Double)

        Dim rect As RectangleF
        Dim size As New SizeF
        Dim pt As PointDouble
        Dim path As New Drawing2D.GraphicsPath '设置文本的坐标类
        path.AddString(obj.TextStr, New FontFamily("arial"), FontStyle.Italic, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        rect = path.GetBounds
        size.Width = rect.Width
        size.Height = rect.Height
        ' The angle is rounded to a whole number before being reversed, so 30 degrees is stored as
        ' 330.
        obj.Angle = 360 - CInt(angle)
        pt = New PointDouble
        pt = pt1
        pt.Y = pt.Y + size.Height
        RotatePoint(pt, angle, pt1)

        obj.X = pt.X
        obj.Y = pt.Y

    End Sub
    ''' <summary>
    ''' Centres the text on the segment pt1 to pt2, offset from it by the text height, with a
    ''' rotation that comes out the same for both directions of the segment.
    ''' </summary>
    Public Sub CalcTextPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim w As Double, h As Double, d As Double
        Dim pt As PointDouble, pt0 As PointDouble
        Dim rect As RectangleF
        Dim size As New SizeF
        Dim path As New Drawing2D.GraphicsPath '设置文本的坐标类
        path.AddString(obj.TextStr, New FontFamily("arial"), FontStyle.Italic, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        rect = path.GetBounds
        size.Width = rect.Width
        size.Height = rect.Height
        w = size.Width
        h = size.Height
        d = 0
        obj.Angle = CInt(GetLineAngle(pt1, pt2))
        If obj.Angle = 360 Then
            obj.Angle = 0
        End If
        d = obj.Angle
        ' Angles between 180 and 360 fold onto 0 to 180, so a segment and its reverse get the same
        ' text angle.
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then
            obj.Angle = obj.Angle - 180
        End If

        ' Below 90 the angle is negated, and from 90 upward it becomes 180 minus itself: 30 gives
        ' -30 and 120 gives 60.
        If obj.Angle < 90 Then '文本的起点位于线的右端
            obj.Angle = -obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        ' d is the segment's normal: the unfolded angle plus 90, brought into the range 0 to 180.
        ' A 30 degree segment gives 120, and its reverse, 210, gives 300 minus 180, which is also
        ' 120.
        d = d + 90
        If d >= 360 Then
            d = d - 360
        ElseIf d >= 180 Then
            d = d - 180
        End If
        Dim retd As Double
        retd = d * Math.PI / 180

        pt0.X = (pt1.X + pt2.X) / 2
        pt0.Y = (pt1.Y + pt2.Y) / 2

        ' The midpoint is pushed one text height along the normal. Because d stays below 180, the
        ' Y offset is never negative.
        pt0.X = pt0.X + h * Math.Cos(retd)
        pt0.Y = pt0.Y + Math.Abs(h * Math.Sin(retd))

        ' The start X lies half the text width left of the shifted midpoint, which centres the
        ' text before rotation.
        obj.X = pt0.X - w / 2
        obj.Y = pt0.Y

        pt = New PointDouble(obj.X, obj.Y)
        ' Rotates the start about pt0 by d - 90, the folded segment angle. If GetLineAngle gives 0
        ' for pt1 (0,0) and pt2 (10,0), then d is 90, and h 4 with w 6 gives a start of (2,4) with
        ' no rotation.
        RotatePoint(pt, d - 90, pt0)

        obj.X = pt.X
        obj.Y = pt.Y

    End Sub

    ''' <summary>
    ''' Tells which side of the line through pt1 and pt2 the point pt lies on. It returns 0 within
    ''' tolerance of the line, otherwise 1 or -1.
    ''' </summary>
    Public Function GetDirection(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt As PointDouble) As Integer
        Dim direct As Integer

        ' A line whose ends differ in X by under 0.1 counts as vertical and is tested on X alone:
        ' right gives 1, left gives -1, and within 0.1 gives 0. This branch also keeps the slope
        ' division below away from a near-zero denominator.
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            If Math.Abs(pt.X - pt1.X) < 0.1 Then
                direct = 0
            ElseIf pt.X > pt1.X Then
                direct = 1
            Else
                direct = -1
            End If
        ElseIf Math.Abs(pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X)) > 3 Then
            If (pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X)) > 0 Then
                direct = -1
            Else
                direct = 1
            End If
        Else
            direct = 0
        End If
        Return direct

    End Function

    ''' <summary>
    ''' Moves pt1 from an alignment point to the text origin for alignment code id. The text is
    ''' measured as Arial italic at the rounded height, shifted left by none, half or all of its
    ''' width and up by none, half or all of height, then rotated by angle about the original pt1.
    ''' Codes outside 1 to 13 leave pt1 unchanged.
    ''' </summary>
    Public Sub GetTextPt(ByRef pt1 As PointDouble, ByVal angle As Double, ByVal id As Integer, ByVal str As String, ByVal height As Double)
        Dim graph As New Drawing2D.GraphicsPath
        ' A zero height becomes 1, both for measuring and for the vertical shifts.
        If height = 0 Then height = 1
        graph.AddString(str, New FontFamily("arial"), FontStyle.Italic, CInt(height), New Point(0, 0), StringFormat.GenericDefault) '加入文字.
        Dim rect As RectangleF
        rect = graph.GetBounds '得到文字的实际坐标
        Dim pt As PointDouble
        Select Case id
            ' Codes 1 and 10 add no offset, so pt1 is only rotated about itself.
            Case 1, 10
                pt.X = pt1.X
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 2
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 3, 12
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            ' Codes 4 to 6 are raised by half the height and 7 to 9 by the full height. Example
            ' for code 6 at (100,50) with width 20 and height 4: (80,52) before rotation.
            Case 4
                pt.X = pt1.X
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 5, 11, 13
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 6
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 7
                pt.X = pt1.X
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 8
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 9
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
        End Select
    End Sub

    ''' <summary>
    ''' Converts a polyline bulge u between two points into an arc centre and radius. The included
    ''' angle p is 4 times atan of |u| in degrees, and the radius is half the chord divided by
    ''' sin(p/2). The centre lies centerDist from the chord midpoint on one of the chord's two
    ''' normals, and the sign of u picks which one.
    ''' </summary>
    Public Sub lwpolylineToArc(ByVal BeginPoint As PointDouble, ByVal EndPoint As PointDouble, ByVal u As Double, ByRef CenterPoint As PointDouble, ByRef radius As Double)
        Dim p As Double, LineAngle As Double
        Dim t As Double, centerDist As Double
        Dim l As Double, pLineMid, pArcCenter1, pArcCenter2 As PointDouble

        ' Example: u = 1 gives p = 180, a half circle, so a chord of 10 gives radius 5 and
        ' centerDist 0. A u of about 0.4142 gives p = 90, a radius of about 7.071 and centerDist
        ' 5.
        p = 4 * Math.Atan(Math.Abs(u)) * 180 / Math.PI
        l = CalcDistance(BeginPoint, EndPoint)
        t = 0.5 * l / Math.Sin(0.5 * p * Math.PI / 180)
        centerDist = Math.Sqrt(t * t - 0.25 * l * l)
        LineAngle = GetLineAngle(BeginPoint, EndPoint)
        pLineMid = New PointDouble(0.5 * (BeginPoint.X + EndPoint.X), 0.5 * (BeginPoint.Y + EndPoint.Y))

        pArcCenter1 = GetExtendPt(pLineMid, LineAngle + 90, centerDist)
        pArcCenter2 = GetExtendPt(pLineMid, LineAngle - 90, centerDist)
        ' With a positive bulge, the first candidate is kept when its counterclockwise sweep from
        ' the begin angle to the end angle, taken in 0 to 360, matches p within 0.01 degree.
        ' Otherwise the second candidate is used without being checked.
        If u > 0 Then
            Dim StartAngle, EndAngle, ArcAngle As Double
            StartAngle = GetLineAngle(pArcCenter1, BeginPoint)
            EndAngle = GetLineAngle(pArcCenter1, EndPoint)
            ArcAngle = EndAngle - StartAngle
            If (ArcAngle < 0) Then
                ArcAngle = ArcAngle + 360
            End If

            If (Math.Abs((ArcAngle - p)) < 0.01) Then
                CenterPoint = pArcCenter1
            Else
                CenterPoint = pArcCenter2
            End If
        Else
            ' A bulge that is not positive measures the sweep the other way, from the end angle
            ' back to the begin angle.
            Dim StartAngle, EndAngle, ArcAngle As Double
            EndAngle = GetLineAngle(pArcCenter1, EndPoint)
            StartAngle = GetLineAngle(pArcCenter1, BeginPoint)
            ArcAngle = StartAngle - EndAngle
            If (ArcAngle < 0) Then
                ArcAngle = ArcAngle + 360
            End If

            If (Math.Abs((ArcAngle - p)) < 0.01) Then
                CenterPoint = pArcCenter1
            Else
                CenterPoint = pArcCenter2
            End If
        End If
        radius = t
    End Sub

    ''' <summary>
    ''' Runs the same computation as lwpolylineToArc, but takes every line angle from
    ''' HightGetLineAngle instead of GetLineAngle.
    ''' </summary>
    Public Sub HightlwpolylineToArc(ByVal BeginPoint As PointDouble, ByVal EndPoint As PointDouble, ByVal u As Double, ByRef CenterPoint As PointDouble, ByRef radius As Double)
        Dim p As Double, LineAngle As Double
        Dim t As Double, centerDist As Double
        Dim l As Double, pLineMid, pArcCenter1, pArcCenter2 As PointDouble
        p = 4 * Math.Atan(Math.Abs(u)) * 180 / Math.PI
        l = CalcDistance(BeginPoint, EndPoint)

        t = 0.5 * l / Math.Sin(0.5 * p * Math.PI / 180)

        centerDist = Math.Sqrt(t * t - 0.25 * l * l)
        LineAngle = HightGetLineAngle(BeginPoint, EndPoint)
        pLineMid = New PointDouble(0.5 * (BeginPoint.X + EndPoint.X), 0.5 * (BeginPoint.Y + EndPoint.Y))

        pArcCenter1 = GetExtendPt(pLineMid, LineAngle + 90, centerDist)
        pArcCenter2 = GetExtendPt(pLineMid, LineAngle - 90, centerDist)

        If u > 0 Then
            Dim StartAngle, EndAngle, ArcAngle As Double
            StartAngle = HightGetLineAngle(pArcCenter1, BeginPoint)
            EndAngle = HightGetLineAngle(pArcCenter1, EndPoint)
            ArcAngle = EndAngle - StartAngle
            If (ArcAngle < 0) Then
                ArcAngle = ArcAngle + 360
            End If
            If (Math.Abs((ArcAngle - p)) < 0.01) Then
                CenterPoint = pArcCenter1
            Else
                CenterPoint = pArcCenter2
            End If
        Else
            Dim StartAngle, EndAngle, ArcAngle As Double
            EndAngle = HightGetLineAngle(pArcCenter1, EndPoint)
            StartAngle = HightGetLineAngle(pArcCenter1, BeginPoint)
            ArcAngle = StartAngle - EndAngle
            If (ArcAngle < 0) Then
                ArcAngle = ArcAngle + 360
            End If

            If (Math.Abs((ArcAngle - p)) < 0.01) Then
                CenterPoint = pArcCenter1
            Else
                CenterPoint = pArcCenter2
            End If
        End If
        radius = t
    End Sub
End Class
