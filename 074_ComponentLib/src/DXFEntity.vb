' Base for drawable DXF entities: it holds layer, line-type, color and width attributes and
' provides geometry helpers for derived classes to use when drawing. The AddEntityFont variants
' build a TextObjectBlock from a record's caption. A CalcTextPos overload then measures the text
' as an Arial GDI+ path and places it, and the block is appended to the CAD core. Placement either
' centres the text beside the midpoint of a segment, or offsets it from a point and rotates it by
' a given angle. GetDirection and GetTextPt are standalone helpers for side-of-line tests and
' anchor-based text positioning.
Imports CadLib
Imports CPTCalc
Imports Cad3DLib
Imports CPT3D
Imports Func
Imports ComponentLib.DxfTextConvertLibrary
Public Class DXFEntity
    Inherits BaseComponet

    Public layerName As String = ""     '图层名
    Public ltypeName As String = ""     '线形
    Public colorDXF As String = ""      'Dxf颜色
    Public width As String = ""         '线宽
    Public colorName As String = ""     '颜色
    ''' <summary>
    ''' R, G and B each start at 255, so an entity whose color is never set is white.
    ''' </summary>
    Public R As Integer = 255           '红色
    Public G As Integer = 255           '绿色
    Public B As Integer = 255          '蓝色
    Public objWidth As Integer = 1      '宽度

    ''' <summary>
    ''' Does nothing in the base class; derived entities override it to render into cad, offset by
    ''' dx and dy and scaled by Scaling.
    ''' </summary>
    Public Overridable Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
    End Sub

    ''' <summary>
    ''' Scales pt1 about pt and only then rotates it about pt; rotating first would stretch along
    ''' the rotated axes instead. Example: pt1 (3,1), pt (1,1) and xScaline 2 give X = (3-1)*2+1 = 5
    ''' before rotation.
    ''' </summary>
    Public Sub RoatScalPt(ByRef pt1 As PointDouble, ByVal angle As Double, ByVal xScaline As Double, ByVal yScaline As Double, ByVal pt As PointDouble)
        pt1.X = (pt1.X - pt.X) * xScaline + pt.X
        pt1.Y = (pt1.Y - pt.Y) * yScaline + pt.Y
        RotatePoint(pt1, angle, pt)
    End Sub

    Public Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fsize As Integer, ByVal hight As Integer)
        ' A zero size means no text is added at all.
        If fsize = 0 Then Exit Sub
        Dim obj As New TextObjectBlock
        obj.TextSize = fsize
        obj.TextStr = rec.caption
        ' Orientation and position come from the segment pt1 to pt2, so the label follows that
        ' line.
        CalcTextPos(obj, pt1, pt2)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal fsize As Integer, ByVal hight As Integer, ByVal pencode As Integer)
        If fsize = 0 Then Exit Sub
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        obj.TextSize = fsize
        obj.TextStr = rec.caption
        CalcTextPos(obj, pt1, pt2)
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Sub AddEntityFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal angle As Double, ByVal fsize As Integer, ByVal hight As Integer, ByVal pencode As Integer)
        If fsize = 0 Then Exit Sub
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        ' Unlike the segment-based overloads, a negative fsize is accepted here and its magnitude
        ' is used.
        obj.TextSize = Math.Abs(fsize)
        obj.TextStr = rec.caption
        CalcTextPos(obj, pt1, angle)
        cadobj.AppendObject(fno, obj, rec)
    End Sub

    ''' <summary>
    ''' Places the caption exactly at pt1 without measuring it, sized by hight; a zero hight adds
    ''' nothing.
    ''' </summary>
    Public Sub AddEntityFont1(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt1 As PointDouble, ByVal angle As Double, ByVal hight As Integer, ByVal pencode As Integer)
        If hight = 0 Then Exit Sub
        Dim obj As New TextObjectBlock
        obj.PenCode = pencode
        obj.TextSize = hight
        obj.TextStr = rec.caption
        obj.X = pt1.X
        obj.Y = pt1.Y
        ' The stored angle is 360 minus the input, the same convention as the angle-based
        ' CalcTextPos, so 30 becomes 330.
        obj.Angle = 360 - angle
        cadobj.AppendObject(fno, obj, rec)
    End Sub

    Public Sub CalcTextPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal angle As Double)
        Dim Size As New SizeF
        Dim path As New Drawing2D.GraphicsPath
        ' Only the measured height is used below, and it depends on obj.TextSize and the Arial
        ' outline, not on the CAD font.
        path.AddString(obj.TextStr, New FontFamily("arial"), Drawing.FontStyle.Regular, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rect As RectangleF = path.GetBounds
        Size.Width = rect.Width
        Size.Height = rect.Height
        obj.Angle = 360 - angle

        Dim pt As New PointDouble
        pt = pt1
        ' Shifts the anchor one text height along +Y from pt1, then rotates that offset about pt1
        ' by angle.
        pt.Y += Size.Height
        RotatePoint(pt, angle, pt1)
        obj.X = pt.X : obj.Y = pt.Y
    End Sub

    Public Sub CalcTextPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim W As Double
        Dim H As Double
        Dim B As Double
        Dim Size As New SizeF
        Dim path As New Drawing2D.GraphicsPath
        path.AddString(obj.TextStr, New FontFamily("arial"), Drawing.FontStyle.Regular, obj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
        Dim rect As RectangleF = path.GetBounds

        Size.Width = rect.Width
        Size.Height = rect.Height
        W = Size.Width
        H = Size.Height
        B = 0
        obj.Angle = GetLineAngle(pt1, pt2)
        ' A line angle of 360 is folded to 0 before both the text angle and B are derived from it.
        If obj.Angle = 360 Then obj.Angle = 0

        B = obj.Angle
        ' Folds the line angle into 0 to 180, then maps it to a text angle. 30 gives -30 and 120
        ' gives 60; 210 folds to 30 and also gives -30, so both directions of a segment yield the
        ' same text angle.
        If obj.Angle > 180 And obj.Angle < 360 Then obj.Angle -= 180
        If obj.Angle < 90 Then obj.Angle = -obj.Angle Else obj.Angle = 180 - obj.Angle


        ' B becomes the line angle plus 90, wrapped into 0 to under 180; a line at 30 and a line
        ' at 210 both give 120.
        B = B + 90
        If B >= 360 Then
            B = B - 360
        ElseIf B >= 180 Then
            B = B - 180
        End If


        Dim arc As Double
        arc = B * Math.PI / 180

        Dim pt As New PointDouble
        pt.X = (pt1.X + pt2.X) / 2
        pt.Y = (pt1.Y + pt2.Y) / 2

        ' Moves the midpoint one text height in direction B, with the Y part forced non-negative
        ' so the offset never lowers Y. For B = 120, X changes by -0.5H and Y by +0.866H.
        pt.X += H * Math.Cos(arc)
        pt.Y += Math.Abs(H * Math.Sin(arc))
        ' Centres the text horizontally on the offset point, then rotates that start point about
        ' it by B - 90, which is 30 for a 30-degree line.
        obj.X = pt.X - W / 2
        obj.Y = pt.Y
        Dim pt3 As New PointDouble(obj.X, obj.Y)
        RotatePoint(pt3, B - 90, pt)
        obj.X = pt3.X : obj.Y = pt3.Y
    End Sub

    ''' <summary>
    ''' Returns which side of the line through pt1 and pt2 the point pt lies on: 0 near the line,
    ''' otherwise 1 or -1.
    ''' </summary>
    Function GetDirection(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt As PointDouble) As Integer
        Dim det As Double
        ' Lines within 0.1 of vertical are handled separately to avoid dividing by a near-zero X
        ' difference. A pt within 0.1 in X counts as on the line, a pt to the right gives 1 and a
        ' pt to the left gives -1.
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            If Math.Abs(pt.X - pt1.X) < 0.1 Then
                Return 0
            ElseIf pt.X > pt1.X Then
                Return 1
            Else
                Return -1
            End If
        End If

        ' det is pt.Y minus the line's Y at pt.X. Example: pt1 (0,0), pt2 (10,10) and pt (5,9)
        ' give 9 - 5 = 4, beyond the tolerance of 3, so the result is -1.
        det = pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X)

        If Math.Abs(det) > 3 Then
            If det > 0 Then
                Return -1
            Else
                Return 1
            End If
        End If

        Return 0
    End Function

    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        ' Hands fno and fid straight to CadObj.DeleteObject.
        CadObj.DeleteObject(fno, fid)
    End Function

    Public Sub GetTextPt(ByRef pt1 As PointDouble, ByVal angle As Double, ByVal id As Integer, ByVal str As String, ByVal height As Double)
        '判断最后的参数是否为0
        Dim path As New Drawing2D.GraphicsPath
        ' A zero height becomes 1, so the path is measured at a usable size and the vertical
        ' offsets below use 1.
        If height = 0 Then height = 1
        path.AddString(str, New FontFamily("arial"), Drawing.FontStyle.Regular, CSng(height), New Point(0, 0), StringFormat.GenericDefault)
        Dim rect As RectangleF = path.GetBounds

        Dim pt As New PointDouble
        ' id picks which point of the text box pt1 marks. X shifts by 0, half or the full measured
        ' width, and Y by 0, half or the full height; the shifted point is rotated about the
        ' original pt1 by angle and written back. Example: id 5, width 40, height 10 and pt1
        ' (100,100) give (80,105) before rotation. Ids 10 to 13 reuse cases 1, 5, 3 and 5, and any
        ' other id leaves pt1 unchanged.
        Select Case id
            Case 1, 10   '左上
                pt.X = pt1.X
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 2   '中上
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 3, 12  '右上
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 4  '左中
                pt.X = pt1.X
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 5, 11, 13  '中中
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 6   '右中
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y + height / 2
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 7   '左下
                pt.X = pt1.X
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 8   '中下
                pt.X = pt1.X - rect.Width / 2
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
            Case 9   '右下
                pt.X = pt1.X - rect.Width
                pt.Y = pt1.Y + height
                RotatePoint(pt, angle, pt1)
                pt1 = pt
        End Select
    End Sub
End Class
