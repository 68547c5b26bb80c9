' Builds CadLib drawing blocks (text labels, arcs, polylines, circles and unions) and either
' appends them to a CadCore under an fno number with a GraphyRec, or replaces the object with that
' record's fid through EditObject. Each Add and Edit method creates a fresh block, fills in its
' geometry and, for most Add methods, pen and pattern codes, then hands it over with the record.
' Label methods set TextStr and TextSize first, because CalcLabPos and CalcArcLabPos measure the
' text to set the block's X, Y and Angle. Every label this class creates uses the shared FontSize.
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Plain holder for a piece of text with its Revit insertion point, rotation, top-left corner and
''' size, plus the matching CADImport text object; nothing in this class reads or writes it.
''' </summary>
Public Class CADTextData
    Public Point As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
    Public Angle As Double = 0.0
    Public Text As String = ""
    Public TopLeftPt As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.Zero
    Public Width As Double = 0.0
    Public Height As Double = 0.0
    Public CADText As CADImport.CADText
End Class

''' <summary>
''' Plain holder for hatch details: layer name, pattern name, a style value and the CadLib block
''' drawn for it.
''' </summary>
Public Class CADHatchData
    Public Layer As String
    Public PatternName As String
    Public HatchStyle As Double = 0.0
    Public CADGra As CadLib.GraphicsBlock
End Class

Public Class GraphyClass
    ''' <summary>
    ''' Text height given to every label block built here, and so the size CalcLabPos measures the
    ''' string at.
    ''' </summary>
    Private Shared FontSize As Integer = 160   ''字体大小
    Public Sub New()
    End Sub

    '增加文字自动计算位置
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pencode As Integer)
        ' Places the label beside the segment pt1-pt2 and offsets it 200 units plus half the
        ' measured text height from the segment's midpoint.
        Dim labObj As New CadLib.TextObjectBlock
        labObj.PenCode = pencode
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        'LabPox自动计算拿到文字的坐标和旋转角度的X,Y,Angle
        CalcLabPos(labObj, pt1, pt2, 200)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub

    ''' <summary>
    ''' Places the label at a caller-given point and angle with no measuring, so the text's left
    ''' edge and rotation are exactly what the caller passes.
    ''' </summary>
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal Angle As Integer, ByVal penCode As Integer)
        Dim labObj As New CadLib.TextObjectBlock

        labObj.PenCode = penCode
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        labObj.Angle = Angle
        labObj.X = pt.X : labObj.Y = pt.Y
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub

    ''加线上注释文字
    Public Shared Sub AddLineFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal width As Integer, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' Same placement as the line-based AddFont, but the offset grows by width so the text
        ' clears a line drawn that wide.
        Dim labObj As New CadLib.TextObjectBlock
        labObj.PenCode = pencode
        labObj.PatternCode = PatternCode
        labObj.TextStr = rec.caption
        labObj.TextSize = FontSize
        CalcLabPos(labObj, pt1, pt2, width + 200)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub
    '增加弧上注释文字
    Public Shared Sub AddArcFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal width As Integer, ByVal Pencode As Integer)
        ' Places the caption outside the middle of the arc, offset by width plus 200, by way of
        ' CalcArcLabPos.
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        labObj.PenCode = Pencode
        CalcArcLabPos(Cadobj, labObj, Ori, Radius, StartAngle, EndAngle, FontSize, width + 200)
        Cadobj.AppendObject(fno, labObj, rec)
    End Sub
    '增加弧
    Public Shared Sub AddArc(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pencode As Integer)
        ' Arcs with radius below 1 are silently dropped, so nothing is appended.
        If r < 1 Then Exit Sub
        Dim arcobj As New CadLib.ArcBlock
        arcobj.PenCode = pencode
        ' Angles are reflected across the x axis and their ends swapped, which keeps the sweep the
        ' same length: a 30 to 90 arc is stored as 270 to 330.
        arcobj.StartAng = 360 - EndAngle
        arcobj.EndAng = 360 - StartAngle
        ' The arc is described by the square that bounds its full circle, centre pt and side 2r.
        arcobj.DblMbr.XMin = pt.X - r
        arcobj.DblMbr.YMin = pt.Y - r
        arcobj.DblMbr.XMax = pt.X + r
        arcobj.DblMbr.YMax = pt.Y + r
        Cadobj.AppendObject(fno, arcobj, rec)
    End Sub

    ''增加线
    Public Shared Sub AddLine(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' A zero-length segment is skipped rather than appended.
        If GraphicsMathLib.ComponentMath.IsSamePoint(pt1, pt2) Then Exit Sub
        Dim ps(1) As CadLib.PointDouble
        Dim lineobj As New CadLib.PolyLineBlock
        lineobj.PatternCode = PatternCode
        lineobj.PenCode = pencode
        lineobj.ps = ps
        ' The two points are written into the array after it has been handed to the block.
        ps(0) = pt1
        ps(1) = pt2
        cadobj.AppendObject(fno, lineobj, rec)
    End Sub

    '增加线
    Public Shared Sub AddLines(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ps() As CadLib.PointDouble, ByVal penCode As Integer, Optional ByVal PatternCode As Integer = 0)
        ' Only a Nothing array is rejected; an empty or one-point array is still appended.
        If Ps Is Nothing Then Exit Sub
        Dim lineobj As New CadLib.PolyLineBlock
        lineobj.PenCode = penCode
        lineobj.PatternCode = PatternCode
        lineobj.ps = Ps
        Cadobj.AppendObject(fno, lineobj, rec)
    End Sub
    '增加圆
    Public Shared Sub AddElliPs(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal pencode As Integer)
        ' Draws a circle as an ellipse whose bounding box is a square of side 2r around pt; radii
        ' below 1 are skipped.
        If r < 1 Then Exit Sub
        Dim elliobj As New CadLib.EllipseBlock
        elliobj.PenCode = pencode
        elliobj.DblMbr.XMin = pt.X - r
        elliobj.DblMbr.YMin = pt.Y - r
        elliobj.DblMbr.XMax = pt.X + r
        elliobj.DblMbr.YMax = pt.Y + r
        cadobj.AppendObject(fno, elliobj, rec)
    End Sub

    '加组合图
    Public Shared Sub AddUnion(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal LineObj() As CadLib.PolyLineBlock, ByVal ArcObj() As CadLib.ArcBlock, ByVal pencode As Integer, Optional ByVal PatternCode As Integer = 0)
        Dim obj As New CadLib.UnionBlock
        obj.PenCode = pencode
        obj.PatternCode = PatternCode
        ' Leaving when both arrays are Nothing means no union is appended; the pen and pattern set
        ' above are then unused.
        If LineObj Is Nothing AndAlso ArcObj Is Nothing Then Exit Sub
        If LineObj IsNot Nothing Then
            For i As Integer = 0 To LineObj.Length - 1
                ' Only the first two points are compared, so a multi-point polyline is dropped
                ' when its first segment has zero length, whatever its other points are.
                If GraphicsMathLib.ComponentMath.IsSamePoint(LineObj(i).ps(0), LineObj(i).ps(1)) Then Continue For
                obj.data.Add(LineObj(i))
            Next
        End If

        If ArcObj IsNot Nothing Then
            For i As Integer = 0 To ArcObj.Length - 1
                ' Arcs are added unchecked, including any Nothing entries in the array.
                obj.data.Add(ArcObj(i))
            Next
        End If
        ' Nothing is appended when every line was filtered out and no arcs were given.
        If obj.data.Count = 0 Then Exit Sub
        Cadobj.AppendObject(fno, obj, rec)
    End Sub

    ''' <summary>
    ''' Builds a free-standing arc block with the same reflected angles and bounding square as
    ''' AddArc but no pen code, for collecting into AddUnion.
    ''' </summary>
    Public Shared Function ArcObj(ByVal Origin As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As CadLib.ArcBlock
        Dim arcBlk As New CadLib.ArcBlock
        arcBlk.StartAng = 360 - EndAngle
        arcBlk.EndAng = 360 - StartAngle
        arcBlk.DblMbr.XMin = Origin.X - Radius
        arcBlk.DblMbr.YMin = Origin.Y - Radius
        arcBlk.DblMbr.XMax = Origin.X + Radius
        arcBlk.DblMbr.YMax = Origin.Y + Radius
        Return arcBlk
    End Function
    ''' <summary>
    ''' Builds a free-standing two-point polyline block with no pen code, for use in AddUnion.
    ''' </summary>
    Public Shared Function LineObj(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As CadLib.PolyLineBlock
        Dim lineBlk As New CadLib.PolyLineBlock
        ReDim lineBlk.ps(1)
        lineBlk.ps(0) = pt1
        lineBlk.ps(1) = pt2
        Return lineBlk
    End Function

    Public Shared Function LineObj(ByVal ps() As CadLib.PointDouble) As CadLib.PolyLineBlock
        Dim lineBlk As New CadLib.PolyLineBlock
        ' The resized array is replaced on the next line, so the block ends up holding the
        ' caller's array; a Nothing argument fails here on Length.
        ReDim lineBlk.ps(ps.Length - 1)
        lineBlk.ps = ps
        Return lineBlk
    End Function


    ''调整标注位置

    Public Sub EditFont(ByVal fno As Integer, ByVal fid As Integer, ByVal Type As Integer, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal caption As String)
        ' Builds a new record from the given type, fid and caption, then places the caption with
        ' the same 200-unit offset as AddFont; no pen code is set on the replacement.
        Dim rec As New CadLib.GraphyRec
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        rec.type = Type : rec.fid = fid : rec.caption = caption
        labObj.TextStr = caption
        CalcLabPos(labObj, pt1, pt2, 200)
        CadObj.EditObject(fno, fid, labObj, rec)
    End Sub


    ''' <summary>
    ''' Passes a ready-made block straight through, using the record's fid to pick the object to
    ''' replace.
    ''' </summary>
    Public Sub EditFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal labObj As CadLib.GraphicsBlock)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    Public Sub EditFontpc(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = Rec.caption
        ' Offset 0 leaves only half the text height between the segment and the label.
        CalcLabPos(labObj, pt1, pt2, 0)
        CadObj.EditObject(fno, Rec.fid, labObj, Rec)
    End Sub

    Public Sub EditArcFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        ' The 120 passed as the size argument does not change placement; the 200 offset matches
        ' EditFont.
        CalcArcLabPos(Cadobj, labObj, Ori, Radius, StartAngle, EndAngle, 120, 200)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    Public Sub EditArcFontPC(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = rec.caption
        ' Same as EditArcFont but with no extra offset beyond half the text height.
        CalcArcLabPos(Cadobj, labObj, Ori, Radius, StartAngle, EndAngle, 120, 0)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    Public Sub EditFont(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextSize = FontSize
        labObj.TextStr = Rec.caption
        ' Repositions an existing label with the 200-unit offset used by the line-based AddFont.
        CalcLabPos(labObj, pt1, pt2, 200)
        CadObj.EditObject(fno, Rec.fid, labObj, Rec)
    End Sub


    Public Sub EditLineFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal width As Integer)
        Dim labObj As New CadLib.TextObjectBlock
        labObj.TextStr = rec.caption
        labObj.TextSize = FontSize
        ' Offset matches AddLineFont, so an edited label keeps the same clearance from a line of
        ' the same width.
        CalcLabPos(labObj, pt1, pt2, width + 200)
        Cadobj.EditObject(fno, rec.fid, labObj, rec)
    End Sub

    Public Sub EditLines(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal Ps() As CadLib.PointDouble)
        Dim lineobj As New CadLib.PolyLineBlock
        ' The replacement edit methods below set geometry only; pen and pattern codes stay at the
        ' new block's defaults.
        lineobj.ps = Ps
        Cadobj.EditObject(fno, Rec.fid, lineobj, Rec)
    End Sub

    Public Sub EditArc(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal StartAng As Double, ByVal EndAng As Double)
        Dim arcobj As New CadLib.ArcBlock
        ' Uses the same angle reflection and swap as AddArc.
        arcobj.StartAng = 360 - EndAng : arcobj.EndAng = 360 - StartAng
        arcobj.DblMbr.XMin = pt.X - r
        arcobj.DblMbr.YMin = pt.Y - r
        arcobj.DblMbr.XMax = pt.X + r
        arcobj.DblMbr.YMax = pt.Y + r
        CadObj.EditObject(fno, Rec.fid, arcobj, Rec)
    End Sub
    Public Sub EditLine(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal CadObj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble)
        Dim ps(1) As CadLib.PointDouble, lineobj As New CadLib.PolyLineBlock
        lineobj.ps = ps
        ps(0) = pt1 : ps(1) = pt2
        CadObj.EditObject(fno, Rec.fid, lineobj, Rec)
    End Sub
    Public Sub EditEllips(ByVal fno As Integer, ByVal Rec As CadLib.GraphyRec, ByVal Cadobj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal r As Double)
        Dim elliobj As New CadLib.EllipseBlock
        elliobj.DblMbr.XMin = pt.X - r : elliobj.DblMbr.YMin = pt.Y - r : elliobj.DblMbr.XMax = pt.X + r : elliobj.DblMbr.YMax = pt.Y + r
        Cadobj.EditObject(fno, Rec.fid, elliobj, Rec)
    End Sub

    '计算文字(已改为CAD)的位置
    Public Shared Sub CalcLabPos(ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Hight As Integer)
        ' Measures the text as an outline path in Arial at TextSize with style value 2
        ' (FontStyle.Italic), taking the path's bounds as the text size.
        Dim m As SizeF = Nothing
        '用路径测量文字尺寸
        Dim GP As New GraphicsPath
        Dim ff As New FontFamily("arial")
        GP.AddString(obj.TextStr, ff, 2, obj.TextSize, New System.Drawing.Point(0, 0), StringFormat.GenericDefault)
        Dim r As RectangleF = GP.GetBounds()
        GP.Dispose() : ff.Dispose()
        m.Width = r.Width : m.Height = r.Height

        Dim sltextW As Double = m.Width
        ' The distance from the segment to the text baseline is half the measured height plus the
        ' requested gap.
        Dim sltextH As Double = m.Height / 2 + Hight
        Dim Angle As Double = 0.0
        obj.Angle = CInt(GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2, 0.01))
        ' The line angle is rounded to a whole degree; 360 is folded to 0 so it is treated as
        ' horizontal.
        If obj.Angle = 360 Then obj.Angle = 0
        Angle = obj.Angle
        ' Folding into 0 to 180 and then negating gives a text rotation between -89 and 90, so
        ' labels never read upside down: line angles of 30 and 210 both give -30, and 120 gives
        ' 60.
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then obj.Angle = obj.Angle - 180
        If obj.Angle < 90 Then obj.Angle = -obj.Angle Else obj.Angle = 180 - obj.Angle
        ' Angle becomes the segment's normal, reduced into 0 up to 180: a line at 30 gives 120, at
        ' 210 gives 120, at 300 gives 30.
        Angle += 90
        If Angle >= 360 Then
            Angle -= 360
        ElseIf Angle >= 180 Then
            Angle -= 180
        End If
        Dim pt As CadLib.PointDouble
        Dim dbr As Double = Angle * Math.PI / 180
        pt.X = (pt1.X + pt2.X) / 2 : pt.Y = (pt1.Y + pt2.Y) / 2
        ' Moves from the midpoint along the normal. Because the normal lies in 0 to 180, the Y
        ' shift is never negative.
        pt.X += sltextH * Math.Cos(dbr) : pt.Y += Math.Abs(sltextH * Math.Sin(dbr))
        ' Sets the left end of text centred on the offset point, then rotates it about that point
        ' by the line's folded direction, Angle - 90. If the line angle comes back as 0 for a
        ' segment from (0,0) to (1000,0), Angle is 90: the point becomes (500, h/2+Hight), X moves
        ' back by half the width, and the rotation by 0 changes nothing.
        obj.X = pt.X - sltextW / 2 : obj.Y = pt.Y
        Dim outp As New CadLib.PointDouble(obj.X, obj.Y)
        GraphicsMathLib.ComponentMath.RotatePoint(outp, Angle - 90, pt)
        obj.X = outp.X : obj.Y = outp.Y
    End Sub

    '计算文字(未改为CAD)的位置
    Public Shared Sub CalcLabPos1(ByVal cadobj As CadLib.CadCore, ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Angle As Double, ByVal Hight As Integer)
        ' Folds the line angle into a readable text rotation the same way CalcLabPos does, but
        ' skips its 360-to-0 step.
        obj.Angle = CInt(GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2, 0.01))
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then obj.Angle = obj.Angle - 180
        If obj.Angle < 90 Then obj.Angle = -obj.Angle Else obj.Angle = 180 - obj.Angle
        Dim font As New Font("arial", obj.TextSize)
        Dim m As SizeF = Nothing
        ' Size comes from Graphics.MeasureString in regular Arial rather than from a path outline.
        m = cadobj.g.g.MeasureString(obj.TextStr, font)
        font.Dispose()
        Dim sltextW As Double = m.Width
        Dim sltextH As Double = m.Height / 2 + Hight
        Dim pt As CadLib.PointDouble
        ' The midpoint is rounded to whole units before the offsets are applied.
        pt.X = CInt((pt1.X + pt2.X) / 2) : pt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ' First step: move the half height plus gap along the caller's Angle, away from the line.
        pt = GraphicsMathLib.ComponentMath.GetExtendPt(pt, Angle, sltextH)
        If Angle > 360 Then Angle -= 360
        ' The second direction is turned 90 degrees from the first: subtract 90 above 180, else
        ' add 90. The point then moves half the rounded text width along it.
        If Angle > 180 Then Angle -= 90 Else Angle += 90
        pt = GraphicsMathLib.ComponentMath.GetExtendPt(pt, Angle, CInt(sltextW / 2))
        obj.X = pt.X : obj.Y = pt.Y
    End Sub

    Public Shared Sub CalcArcLabPos(ByVal cadobj As CadLib.CadCore, ByRef obj As CadLib.TextObjectBlock, ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal FontSize As Integer, ByVal Hight As Integer)
        ' sng is the mean of the two angles; from 0 to 90 it is 45. ps is then found by extending
        ' Radius from the origin along sng.
        Dim sng As Double = (StartAngle + EndAngle) / 2, ps As CadLib.PointDouble
        ps = GraphicsMathLib.ComponentMath.GetExtendPt(OriginPt, sng, Radius)
        Dim TangentSng As Double = GraphicsMathLib.ComponentMath.GetTangentSlope(ps, OriginPt, Radius, StartAngle, EndAngle)
        Dim tmppt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ps, TangentSng + 180, 1000)
        Dim tmppt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ps, TangentSng, 1000)
        ' Passing the mid angle, rounded, as the offset direction pushes the label along the
        ' radius through the arc's middle.
        CalcLabPos1(cadobj, obj, tmppt, tmppt1, CInt(sng), Hight)
    End Sub
End Class
