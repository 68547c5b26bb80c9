''' <summary>
''' These classes turn map-file records into drawable shapes: a line, two polylines, a TrueType
''' point, text, a rectangle, an ellipse and two arc kinds, each setting its own ObjCode in its
''' constructor. Most reading happens in two steps: the record-based Read passes that ObjCode to
''' CoreObj.GetObj, returns False if no object comes back, and otherwise hands the Double array to
''' the array-based Read. That Read unpacks values by fixed position and converts file coordinates
''' through FileToReal. GetValues packs geometry back out in its own shorter layout, and the length,
''' area, endpoint and side helpers use the fields Read filled, so Read must run first.
''' </summary>
Public NotInheritable Class LineBlock
    Inherits GraphicsBlock
    Public Sub New()
        ' GetObj receives this code, so it selects which kind of object is fetched for the record.
        Me.ObjCode = 5
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        Dim obj As Object = Nothing

        ' GetObj fills obj by reference; if obj stays Nothing, Read returns False and none of this
        ' block's fields change.
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then
            Return False
        End If
        ' CType throws an InvalidCastException if GetObj returns anything other than a Double
        ' array.
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Expects at least five values: param(0..1) is the point stored in XMin/YMin, param(2..3) is
    ''' the point stored in XMax/YMax, both in file units, and param(4) is the pen code.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean

        ' The two endpoints are stored in read order and are never sorted, so XMin can end up
        ' larger than XMax when the line runs right to left.
        CoreObj.FileToReal(CInt(param(0)), CInt(param(1)), Me.DblMbr.XMin, Me.DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(2)), CInt(param(3)), Me.DblMbr.XMax, Me.DblMbr.YMax)
        Me.PenCode = CInt(param(4))
        Return True
    End Function
    ''' <summary>
    ''' Returns the four stored coordinates only; the pen code is not part of this array, so it is
    ''' not the layout Read accepts.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim param(3) As Double
        param(0) = Me.DblMbr.XMin
        param(1) = Me.DblMbr.YMin
        param(2) = Me.DblMbr.XMax
        param(3) = Me.DblMbr.YMax
        Return param
    End Function
End Class
Public NotInheritable Class PolyLineBlock
    Inherits GraphicsBlock
    ''' <summary>
    ''' Vertices in real coordinates, filled by Read; the endpoint and side helpers index it
    ''' directly, so it needs at least one point, and IsOnLeftSide needs at least two.
    ''' </summary>
    Public ps() As PointDouble
    Public Sub New()
        Me.ObjCode = 60
    End Sub
    ''' <summary>
    ''' Each coordinate is narrowed to Single for System.Drawing, so precision beyond Single range
    ''' is lost.
    ''' </summary>
    Public Function ToSingle() As System.Drawing.PointF()
        Dim pts(ps.Length - 1) As System.Drawing.PointF, i As Integer
        For i = 0 To ps.Length - 1
            pts(i).X = CSng(ps(i).X)
            pts(i).Y = CSng(ps(i).Y)
        Next
        Return pts
    End Function
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean

        Dim param() As Double = Nothing
        Dim obj As Object = Nothing
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Layout: param(0) is the pen code, param(1) is the pattern code, and every following pair is
    ''' one vertex's X and Y in file units.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        Dim i As Integer, x As Double, y As Double
        Me.PenCode = CInt(param(0))
        Me.PatternCode = CInt(param(1))
        ' The upper bound is param.Length / 2 - 2, which gives one slot per coordinate pair; for
        ' example, 8 values give 8/2-2 = 2, so three points are read from pairs (2,3), (4,5) and
        ' (6,7).
        ReDim Me.ps(param.Length / 2 - 2)
        ' The bounds start at the Integer extremes so the first vertex replaces them; with only
        ' two values, ps gets upper bound -1, the loop never runs, and these sentinels remain.
        DblMbr.XMin = Integer.MaxValue : DblMbr.YMin = Integer.MaxValue
        DblMbr.XMax = Integer.MinValue : DblMbr.YMax = Integer.MinValue
        For i = 0 To Me.ps.Length - 1
            CoreObj.FileToReal(CInt(param(i * 2 + 2)), CInt(param(i * 2 + 3)), x, y)
            Me.ps(i).X = x : Me.ps(i).Y = y
            DblMbr.XMin = Math.Min(DblMbr.XMin, x) : DblMbr.YMin = Math.Min(DblMbr.YMin, y)
            DblMbr.XMax = Math.Max(DblMbr.XMax, x) : DblMbr.YMax = Math.Max(DblMbr.YMax, y)
        Next i

        Return True
    End Function
    ''' <summary>
    ''' Returns only the X,Y pairs in vertex order with no pen or pattern codes; three points give n
    ''' = 5, which is six values.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim i As Integer, n As Integer, param() As Double
        n = Me.ps.Length * 2 - 1
        ReDim param(n)
        For i = 0 To Me.ps.Length - 1
            param(i * 2) = Me.ps(i).X
            param(i * 2 + 1) = Me.ps(i).Y
        Next i
        Return param
    End Function
    ''' <summary>
    ''' A single-point polyline returns that point as both begin and end; an empty ps throws when
    ''' indexed.
    ''' </summary>
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)
        BegPT.X = Me.ps(0).X : BegPT.Y = Me.ps(0).Y
        EndPT.X = Me.ps(Me.ps.Length - 1).X : EndPT.Y = Me.ps(Me.ps.Length - 1).Y
    End Sub
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.PointF, ByRef EndPT As System.Drawing.PointF)
        BegPT.X = Me.ps(0).X : BegPT.Y = Me.ps(0).Y
        EndPT.X = Me.ps(Me.ps.Length - 1).X : EndPT.Y = Me.ps(Me.ps.Length - 1).Y
    End Sub
    ''' <summary>
    ''' CInt rounds to the nearest integer, with halves going to the even value.
    ''' </summary>
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.Point, ByRef EndPT As System.Drawing.Point)
        BegPT.X = CInt(Me.ps(0).X) : BegPT.Y = CInt(Me.ps(0).Y)
        EndPT.X = CInt(ps(Me.ps.Length - 1).X) : EndPT.Y = CInt(ps(Me.ps.Length - 1).Y)
    End Sub
    ''' <summary>
    ''' Adds the distance of each consecutive pair; fewer than two points skip the loop and yield 0
    ''' before CTDbl is applied.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        Dim i As Integer, totalLen As Double = 0
        For i = 0 To Me.ps.Length - 2
            totalLen = totalLen + MathClass.CalcDistance(ps(i), ps(i + 1))
        Next i
        Return MathClass.CTDbl(totalLen)
    End Function
    Public Overrides Function CalcArea() As Double
        Return MathClass.CalcArea(Me.ps)
    End Function
    ''' <summary>
    ''' Only the first two vertices define the line, and the rest are ignored. In the general case
    ''' the line is y = Cx + B with A = 1; for ps(0) = (0,0) and ps(1) = (2,2), point (0,1) gives 0
    ''' + 0 - 1 = -1, so the result is True. The result depends only on the line, not on which
    ''' vertex comes first.
    ''' </summary>
    Public Overrides Function IsOnLeftSide(ByVal pt As System.Drawing.Point) As Boolean
        Dim A As Double, B As Double, C As Double
        ' For a vertical line x = k, the test becomes pt.X - k < 0; with k = 5, any point with X
        ' below 5 returns True.
        If Me.ps(0).X = Me.ps(1).X Then
            C = 1 : B = -Me.ps(0).X : A = 0
        ElseIf Me.ps(0).Y = Me.ps(1).Y Then
            C = 0 : A = 1 : B = Me.ps(0).Y
        Else
            C = (Me.ps(0).Y - Me.ps(1).Y) / (Me.ps(0).X - Me.ps(1).X)
            A = 1 : B = Me.ps(0).Y - C * Me.ps(0).X
        End If
        If pt.X * C + B - A * pt.Y < 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Applies the same two-vertex line test as the Point overload, but uses Double coordinates
    ''' directly without integer rounding.
    ''' </summary>
    Public Overrides Function IsOnLeftSide(ByVal pt As PointDouble) As Boolean
        Dim A As Double, B As Double, C As Double
        If Me.ps(0).X = Me.ps(1).X Then
            C = 1 : B = -Me.ps(0).X : A = 0
        ElseIf Me.ps(0).Y = Me.ps(1).Y Then
            C = 0 : A = 1 : B = Me.ps(0).Y
        Else
            C = (Me.ps(0).Y - Me.ps(1).Y) / (Me.ps(0).X - Me.ps(1).X)
            A = 1 : B = Me.ps(0).Y - C * Me.ps(0).X
        End If
        If pt.X * C + B - A * pt.Y < 0 Then
            Return True
        End If
        Return False
    End Function
End Class
''' <summary>
''' This class's Read never fills SymbolNumber, Size, Angle, X or Y, so they keep whatever values
''' are assigned to the object directly.
''' </summary>
Public NotInheritable Class TrueTypePointBlock
    Inherits GraphicsBlock
    Public SymbolNumber As Integer
    Public Size As Integer
    Public Angle As Integer
    Public X, Y As Double
    Public Sub New()
        Me.ObjCode = 41
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Returns just the anchor X and Y.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim param(1) As Double
        param(0) = Me.X
        param(1) = Me.Y
        Return param
    End Function
End Class
''' <summary>
''' TextStr is not touched by Read here, so only the numeric fields come from the map record.
''' </summary>
Public NotInheritable Class TextObjectBlock
    Inherits GraphicsBlock
    Public Angle As Integer
    Public X, Y As Double
    Public TextStr As String
    Public TextSize As Integer
    Public Sub New()
        Me.ObjCode = 17
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean

        Dim param() As Double = Nothing
        Dim obj As Object = Nothing

        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Expects at least nine values: angle, text size, pen code, the anchor pair, and two corner
    ''' pairs, all coordinates in file units.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        Me.Angle = CInt(param(0))
        Me.TextSize = CInt(param(1))
        Me.PenCode = CInt(param(2))
        CoreObj.FileToReal(CInt(param(3)), CInt(param(4)), Me.X, Me.Y)
        CoreObj.FileToReal(CInt(param(5)), CInt(param(6)), Me.DblMbr.XMin, Me.DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(7)), CInt(param(8)), Me.DblMbr.XMax, Me.DblMbr.YMax)
        ' Called only after both corners are written, so it works on the freshly converted values.
        DblMbr.GetMaxMin()
        Return True
    End Function
    ''' <summary>
    ''' Angle and TextSize go out as whole numbers, while X and Y are real coordinates; the pen code
    ''' and bounds are left out.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim Params(3) As Double
        Params(0) = Me.Angle
        Params(1) = Me.TextSize
        Params(2) = Me.X
        Params(3) = Me.Y

        Return Params
    End Function
End Class
Public NotInheritable Class RectBlock
    Inherits GraphicsBlock

    Public Sub New()
        Me.ObjCode = 20
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        Dim obj As Object = Nothing

        ' objCode refers to the same ObjCode field, because Visual Basic names are not case
        ' sensitive.
        CoreObj.GetObj(fno, fid, rec.caption, rec.Type, rec.Status, objCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Expects six values: two corner pairs in file units, then pen and pattern codes; the corners
    ''' are stored without reordering.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        CoreObj.FileToReal(CInt(param(0)), CInt(param(1)), DblMbr.XMin, DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(2)), CInt(param(3)), DblMbr.XMax, DblMbr.YMax)
        PenCode = CInt(param(4))
        PatternCode = CInt(param(5))
        Return True
    End Function
    Public Overrides Function GetValues() As Double()
        Dim param(3) As Double
        param(0) = DblMbr.XMin
        param(1) = DblMbr.YMin
        param(2) = DblMbr.XMax
        param(3) = DblMbr.YMax

        Return param
    End Function
End Class
Public NotInheritable Class EllipseBlock
    Inherits GraphicsBlock
    Public Sub New()
        Me.ObjCode = 26
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        Dim obj As Object = Nothing

        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Uses the same six-value layout as the rectangle; the bounds describe the box that contains
    ''' the ellipse.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        CoreObj.FileToReal(CInt(param(0)), CInt(param(1)), Me.DblMbr.XMin, Me.DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(2)), CInt(param(3)), Me.DblMbr.XMax, Me.DblMbr.YMax)
        Me.PenCode = CInt(param(4))
        Me.PatternCode = CInt(param(5))
        Return True
    End Function
    Public Overrides Function GetValues() As Double()
        Dim param(3) As Double
        param(0) = Me.DblMbr.XMin
        param(1) = Me.DblMbr.YMin
        param(2) = Me.DblMbr.XMax
        param(3) = Me.DblMbr.YMax

        Return param
    End Function
    ''' <summary>
    ''' Uses π times the box width, which is the circumference of a circle with that diameter;
    ''' height is ignored, so a 10-wide box gives about 31.416 whatever its height.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        Return (Math.PI * Math.Abs(Me.DblMbr.XMax - Me.DblMbr.XMin))
    End Function
    ''' <summary>
    ''' Multiplies the vertical side length (XMin,YMin to XMin,YMax) by the horizontal one (to
    ''' XMax,YMin), then by π/4, using corners rounded with CInt; for a 10 by 6 box this is π·60/4 ≈
    ''' 47.12.
    ''' </summary>
    Public Overrides Function CalcArea() As Double
        Return MathClass.CTDbl(Math.PI * MathClass.CalcDistance(CInt(Me.DblMbr.XMin), CInt(Me.DblMbr.YMin), CInt(Me.DblMbr.XMin), CInt(Me.DblMbr.YMax)) * _
            MathClass.CalcDistance(CInt(Me.DblMbr.XMin), CInt(Me.DblMbr.YMin), CInt(Me.DblMbr.XMax), CInt(Me.DblMbr.YMin)) / 4)
    End Function
End Class
Public NotInheritable Class ArcBlock
    Inherits GraphicsBlock
    ''' <summary>
    ''' Angles are in degrees, as the 360 wrap and the π/180 conversion elsewhere assume.
    ''' </summary>
    Public StartAng As Double, EndAng As Double
    Public Sub New()
        Me.ObjCode = 61
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        Dim obj As Object = Nothing
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then
            Return False
        End If
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        Me.StartAng = CDbl(param(0))
        Me.EndAng = CDbl(param(1))
        ' This shift puts the start below the end when both lie in 0..360; for example, start 300
        ' and end 30 become -60 and 30, which is a 90° span. Later code must therefore accept a
        ' negative StartAng.
        If Me.StartAng > Me.EndAng Then Me.StartAng = Me.StartAng - 360

        CoreObj.FileToReal(CInt(param(2)), CInt(param(3)), Me.DblMbr.XMin, Me.DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(4)), CInt(param(5)), Me.DblMbr.XMax, Me.DblMbr.YMax)

        ' Runs once both corners are written.
        DblMbr.GetMaxMin()
        Me.PenCode = CInt(param(6))
        Me.PatternCode = CInt(param(7))
        Return True
    End Function
    ''' <summary>
    ''' Returns the angles as stored, so StartAng may be negative after Read's shift; pen and
    ''' pattern codes are not included.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim value(5) As Double
        value(0) = Me.StartAng : value(1) = Me.EndAng
        value(2) = DblMbr.XMin : value(3) = DblMbr.YMin
        value(4) = DblMbr.XMax : value(5) = DblMbr.YMax
        Return value
    End Function
    ''' <summary>
    ''' Each angle is mapped to a point on the ellipse within the bounds, giving the arc's two ends.
    ''' </summary>
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.Point, ByRef EndPT As System.Drawing.Point)
        BegPT = MathClass.GetEllipseAnglePT(Me.DblMbr, Me.StartAng)
        EndPT = MathClass.GetEllipseAnglePT(Me.DblMbr, Me.EndAng)
    End Sub
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.PointF, ByRef EndPT As System.Drawing.PointF)
        BegPT = MathClass.GetEllipseAnglePTDbl(Me.DblMbr, Me.StartAng).GetPointF
        EndPT = MathClass.GetEllipseAnglePTDbl(Me.DblMbr, Me.EndAng).GetPointF
    End Sub
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)
        BegPT = MathClass.GetEllipseAnglePTDbl(Me.DblMbr, Me.StartAng)
        EndPT = MathClass.GetEllipseAnglePTDbl(Me.DblMbr, Me.EndAng)
    End Sub
    ''' <summary>
    ''' Finds the angle halfway along the arc. For start 300 and end 30 set directly, the span is
    ''' 360-300+30 = 90 and the result is 345; for -60 and 30 after Read, the result is -15, which
    ''' is passed on unchanged because only values of 360 or more are wrapped.
    ''' </summary>
    Function GetMediaPoint() As System.Drawing.Point
        Dim Ang As Double
        If Me.EndAng >= Me.StartAng Then
            Ang = Me.EndAng - Me.StartAng
        Else
            Ang = 360 - Me.StartAng + Me.EndAng
        End If
        Ang = Me.StartAng + Ang / 2
        If Ang >= 360 Then
            Ang = Ang - 360
        End If
        Return MathClass.GetEllipseAnglePT(Me.DblMbr, Ang)
    End Function
    ''' <summary>
    ''' Uses arc length on a circle whose diameter is the box width: width·π·span/360. A width of 10
    ''' and a 90° span give about 7.854.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        If Me.EndAng >= Me.StartAng Then
            Return MathClass.CTDbl((DblMbr.XMax - DblMbr.XMin) * Math.PI * (Me.EndAng - Me.StartAng) / 360)
        Else
            Return MathClass.CTDbl((DblMbr.XMax - DblMbr.XMin) * Math.PI * (360 - Me.StartAng + Me.EndAng) / 360)
        End If
    End Function
    ''' <summary>
    ''' The else branch wraps through 360, so start 300 and end 30 give 90.
    ''' </summary>
    Public Function GetAngleVal() As Double
        If Me.EndAng >= Me.StartAng Then
            Return (Me.EndAng - Me.StartAng)
        Else
            Return (360 - Me.StartAng + Me.EndAng)
        End If
    End Function
    ''' <summary>
    ''' Gives sector area with R as half the width, ignoring height; R = 5 and 90° give 25π/4 ≈
    ''' 19.63.
    ''' </summary>
    Public Function CalcFullArea() As Double
        Dim Ang, R, result As Double
        If Me.EndAng >= Me.StartAng Then
            Ang = Me.EndAng - Me.StartAng
        Else
            Ang = 360 - Me.StartAng + Me.EndAng
        End If

        R = (DblMbr.XMax - DblMbr.XMin) / 2

        result = R * R * Math.PI * Ang / 360

        Return result
    End Function

    ''' <summary>
    ''' Computes the area between the arc and its chord: the sector minus the chord triangle. A span
    ''' under 0.0001 is treated as a full 360° circle.
    ''' </summary>
    Public Overrides Function CalcArea() As Double
        Dim Ang, R, result As Double
        If Me.EndAng >= Me.StartAng Then
            If Me.EndAng - Me.StartAng < 0.0001 Then
                Ang = 360
            Else
                Ang = Me.EndAng - Me.StartAng
            End If
        Else
            Ang = 360 - Me.StartAng + Me.EndAng
        End If

        R = (DblMbr.XMax - DblMbr.XMin) / 2

        result = R * R * Math.PI * Ang / 360

        ' Since sin(Ang-180) equals -sin(Ang), adding here is the same as subtracting
        ' 0.5·R²·sin(span) as the other branch does. For R = 5 and 90°, this gives 19.635 - 12.5 ≈
        ' 7.135; at exactly 180° the triangle has no area and is skipped.
        If Ang > 180 Then
            Ang = Ang - 180
            result = result + 0.5 * R * R * Math.Sin(Ang * Math.PI / 180)
        ElseIf Ang < 180 Then
            result = result - 0.5 * R * R * Math.Sin(Ang * Math.PI / 180)
        End If
        Return MathClass.CTDbl(result)
    End Function
    Public Function IsBetweenAngle(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' The angle of (x,y) around the box centre is stored as an Integer, so fractional degrees
        ' are rounded before the comparisons.
        Dim n As Integer = MathClass.GetLineAngle(x, y, (DblMbr.XMin + DblMbr.XMax) / 2, (DblMbr.YMin + DblMbr.YMax) / 2)
        If Me.StartAng < Me.EndAng Then
            ' The n - 360 clause handles a negative start left by Read: with start -60, end 30 and
            ' n = 350, n - 360 = -10 falls in range and returns True.
            If (n >= Me.StartAng AndAlso n <= Me.EndAng) OrElse (n - 360 >= Me.StartAng AndAlso n - 360 <= Me.EndAng) Then
                Return True
            End If
        Else
            ' Handles a range that wraps past 360, such as start 300 and end 30 (n ≤ 30 or n ≥
            ' 300). Equal start and end also land here and match every angle.
            If n <= Me.EndAng OrElse n >= Me.StartAng Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Tests whether pt lies strictly inside the ellipse bounded by DblMbr, rather than testing a
    ''' side. With a box of 0..10 by 0..6, the centre (5,3) gives -1 and returns True, while (10,3)
    ''' gives 0 and falls through. Reaching End Function without Return yields the Boolean default,
    ''' False.
    ''' </summary>
    Public Overrides Function IsOnLeftSide(ByVal pt As System.Drawing.Point) As Boolean
        If (pt.X - (Me.DblMbr.XMin + Me.DblMbr.XMax) / 2) ^ 2 / _
            ((Me.DblMbr.XMin - Me.DblMbr.XMax) / 2) ^ 2 + _
            ((pt.Y - (Me.DblMbr.YMin + Me.DblMbr.YMax) / 2) ^ 2) / _
            ((Me.DblMbr.YMin - Me.DblMbr.YMax) / 2) ^ 2 - 1 < 0 Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same inside-the-ellipse test as the Point overload, applied to Double coordinates.
    ''' </summary>
    Public Overrides Function IsOnLeftSide(ByVal pt As PointDouble) As Boolean
        If (pt.X - (Me.DblMbr.XMin + Me.DblMbr.XMax) / 2) ^ 2 / _
            ((Me.DblMbr.XMin - Me.DblMbr.XMax) / 2) ^ 2 + _
            ((pt.Y - (Me.DblMbr.YMin + Me.DblMbr.YMax) / 2) ^ 2) / _
            ((Me.DblMbr.YMin - Me.DblMbr.YMax) / 2) ^ 2 - 1 < 0 Then
            Return True
        End If
    End Function
End Class
Public NotInheritable Class PolyLineExBlock
    Inherits GraphicsBlock
    ''' <summary>
    ''' Integer vertices, unlike PolyLineBlock's Double ones.
    ''' </summary>
    Public ps() As System.Drawing.Point
    Public Sub New()
        Me.ObjCode = 8
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean

        Dim param() As Double = Nothing
        Dim obj As Object = Nothing
        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        Dim i As Integer, x As Double, y As Double
        Me.PenCode = CInt(param(0))
        Me.PatternCode = CInt(param(1))
        ' Uses the same point-count rule as PolyLineBlock: pairs start at param(2), and 8 values
        ' give three points.
        ReDim Me.ps(param.Length / 2 - 2)
        DblMbr.XMin = Integer.MaxValue : DblMbr.YMin = Integer.MaxValue
        DblMbr.XMax = Integer.MinValue : DblMbr.YMax = Integer.MinValue
        For i = 0 To Me.ps.Length - 1
            CoreObj.FileToReal(CInt(param(i * 2 + 2)), CInt(param(i * 2 + 3)), x, y)
            ' The vertices are rounded with CInt, but the bounds below use the unrounded x and y,
            ' so the two can differ by up to half a unit.
            Me.ps(i).X = CInt(x) : Me.ps(i).Y = CInt(y)
            DblMbr.XMin = Math.Min(DblMbr.XMin, x) : DblMbr.YMin = Math.Min(DblMbr.YMin, y)
            DblMbr.XMax = Math.Max(DblMbr.XMax, x) : DblMbr.YMax = Math.Max(DblMbr.YMax, y)
        Next i

        Return True
    End Function
    ''' <summary>
    ''' Returns the integer vertex coordinates as X,Y pairs without pen or pattern codes.
    ''' </summary>
    Public Overrides Function GetValues() As Double()
        Dim i As Integer, value() As Double, k As Integer
        k = Me.ps.Length * 2 - 1
        ReDim value(k)
        For i = 0 To Me.ps.Length - 1
            value(i * 2) = Me.ps(i).X
            value(i * 2 + 1) = Me.ps(i).Y
        Next i
        Return value
    End Function
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.Point, ByRef EndPT As System.Drawing.Point)
        BegPT.X = Me.ps(0).X : BegPT.Y = Me.ps(0).Y
        EndPT.X = Me.ps(Me.ps.Length - 1).X : EndPT.Y = Me.ps(Me.ps.Length - 1).Y
    End Sub
    ''' <summary>
    ''' The segment distances are summed from integer points, and the result is returned without
    ''' CTDbl.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        Dim i As Integer, totalLen As Double = 0
        For i = 0 To Me.ps.Length - 2
            totalLen = totalLen + MathClass.CalcDistance(ps(i), ps(i + 1))
        Next i
        Return totalLen
    End Function
    Public Overrides Function CalcArea() As Double
        Return MathClass.CalcArea(Me.ps)
    End Function
    Public Overrides Function IsOnLeftSide(ByVal pt As System.Drawing.Point) As Boolean
        Dim A As Double, B As Double, C As Double
        If Me.ps(0).X = Me.ps(1).X Then
            C = 1 : B = -Me.ps(0).X : A = 0
        ElseIf Me.ps(0).Y = Me.ps(1).Y Then
            C = 0 : A = 1 : B = Me.ps(0).Y
        Else
            C = (Me.ps(0).Y - Me.ps(1).Y) / (Me.ps(0).X - Me.ps(1).X)
            A = 1 : B = Me.ps(0).Y - C * Me.ps(0).X
        End If
        If pt.X * C + B - A * pt.Y < 0 Then
            Return True
        End If
        Return False
    End Function
End Class
Public NotInheritable Class ArcExBlock
    Inherits GraphicsBlock
    Public StartAng As Double, EndAng As Double
    Public Sub New()
        Me.ObjCode = 11
    End Sub
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, _
    ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean
        Dim param() As Double = Nothing
        Dim obj As Object = Nothing

        CoreObj.GetObj(fno, fid, rec.caption, rec.type, rec.status, Me.ObjCode, obj)
        If obj Is Nothing Then Return False
        param = CType(obj, Double())
        Me.Read(CoreObj, param)
        param = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Uses the same eight-value layout as ArcBlock, but the angles are rounded with CInt, start is
    ''' not shifted when it exceeds end, and GetMaxMin is not called, so wrap-around is left to the
    ''' else branches below.
    ''' </summary>
    Public Overrides Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean
        Me.StartAng = CInt(param(0))
        Me.EndAng = CInt(param(1))

        CoreObj.FileToReal(CInt(param(2)), CInt(param(3)), Me.DblMbr.XMin, Me.DblMbr.YMin)
        CoreObj.FileToReal(CInt(param(4)), CInt(param(5)), Me.DblMbr.XMax, Me.DblMbr.YMax)

        Me.PenCode = CInt(param(6))
        Me.PatternCode = CInt(param(7))
        Return True
    End Function
    Public Overrides Function GetValues() As Double()
        Dim value(5) As Double
        value(0) = Me.StartAng : value(1) = Me.EndAng
        value(2) = DblMbr.XMin : value(3) = DblMbr.YMin
        value(4) = DblMbr.XMax : value(5) = DblMbr.YMax
        Return value
    End Function
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As System.Drawing.Point, ByRef EndPT As System.Drawing.Point)
        BegPT = MathClass.GetEllipseAnglePT(Me.DblMbr, Me.StartAng)
        EndPT = MathClass.GetEllipseAnglePT(Me.DblMbr, Me.EndAng)
    End Sub
    Function GetMediaPoint() As System.Drawing.Point
        Dim Ang As Double
        If Me.EndAng >= Me.StartAng Then
            Ang = Me.EndAng - Me.StartAng
        Else
            Ang = 360 - Me.StartAng + Me.EndAng
        End If
        Ang = Me.StartAng + Ang / 2
        If Ang >= 360 Then
            Ang = Ang - 360
        End If
        Return MathClass.GetEllipseAnglePT(Me.DblMbr, Ang)
    End Function
    ''' <summary>
    ''' Uses the same width·π·span/360 arc length as ArcBlock, without the CTDbl step.
    ''' </summary>
    Public Overrides Function CalcLen() As Double
        If Me.EndAng >= Me.StartAng Then
            Return ((DblMbr.XMax - DblMbr.XMin) * Math.PI * (Me.EndAng - Me.StartAng) / 360)
        Else
            Return ((DblMbr.XMax - DblMbr.XMin) * Math.PI * (360 - Me.StartAng + Me.EndAng) / 360)
        End If
    End Function
    ''' <summary>
    ''' Has no small-span full-circle case, so equal start and end give a span of 0 and an area of
    ''' 0.
    ''' </summary>
    Public Overrides Function CalcArea() As Double
        Dim Ang, R, result As Double
        If Me.EndAng >= Me.StartAng Then
            Ang = Me.EndAng - Me.StartAng
        Else
            Ang = 360 - Me.StartAng + Me.EndAng
        End If

        R = (DblMbr.XMax - DblMbr.XMin) / 2

        result = R * R * Math.PI * Ang / 360

        If Ang > 180 Then
            Ang = Ang - 180
            result = result + 0.5 * R * R * Math.Sin(Ang * Math.PI / 180)
        ElseIf Ang < 180 Then
            result = result - 0.5 * R * R * Math.Sin(Ang * Math.PI / 180)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Because Read never shifts angles negative here, there is no n - 360 clause; a wrapping range
    ''' such as 300 to 30 uses the else branch.
    ''' </summary>
    Public Function IsBetweenAngle(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim n As Integer = MathClass.GetLineAngle(x, y, (DblMbr.XMin + DblMbr.XMax) / 2, (DblMbr.YMin + DblMbr.YMax) / 2)
        If Me.StartAng < Me.EndAng Then
            If n >= Me.StartAng AndAlso n <= Me.EndAng Then
                Return True
            End If
        Else
            If n <= Me.EndAng OrElse n >= Me.StartAng Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Tests whether pt is strictly inside the ellipse bounded by DblMbr; when it is not, the
    ''' function ends without Return and yields False.
    ''' </summary>
    Public Overrides Function IsOnLeftSide(ByVal pt As System.Drawing.Point) As Boolean
        If (pt.X - (Me.DblMbr.XMin + Me.DblMbr.XMax) / 2) ^ 2 / _
            ((Me.DblMbr.XMin - Me.DblMbr.XMax) / 2) ^ 2 + _
            ((pt.Y - (Me.DblMbr.YMin + Me.DblMbr.YMax) / 2) ^ 2) / _
            ((Me.DblMbr.YMin - Me.DblMbr.YMax) / 2) ^ 2 - 1 < 0 Then
            Return True
        End If
    End Function
End Class
