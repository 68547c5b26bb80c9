''' <summary>
''' Abstract base for a drawable map object. It holds an object link code, an integer and a double
''' minimum bounding rectangle, and pen and pattern codes that default to 1 and 0. Every member is
''' overridable with a neutral default: GetValues returns Nothing, CalcLen and CalcArea return 0,
''' Read and IsOnLeftSide return False, GetBegEndPoint leaves its arguments untouched, and GetMbr
''' returns MBR.
''' </summary>
Public MustInherit Class GraphicsBlock

    Public ObjCode As Integer   '物件連結碼
    Public MBR As New MBRVar     '最小包圍矩形
    Public DblMbr As New MBRDoubleVar
    Public PenCode As Integer = 1
    Public PatternCode As Integer = 0
    Public Overridable Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByVal fno As Integer, ByVal fid As Integer, ByRef rec As GraphyRec) As Boolean

    End Function
    Public Overridable Function Read(ByRef CoreObj As MapFileCoreLib.MIGraphy, ByRef param() As Double) As Boolean

    End Function
    Public Overridable Function GetValues() As Double()
        Return Nothing
    End Function
    Public Overridable Sub GetBegEndPoint(ByRef BegPT As System.Drawing.Point, ByRef EndPT As System.Drawing.Point)

    End Sub
    Public Overridable Sub GetBegEndPoint(ByRef BegPT As System.Drawing.PointF, ByRef EndPT As System.Drawing.PointF)

    End Sub
    Public Overridable Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)

    End Sub
    Public Overridable Function GetMbr() As MBRVar
        Return MBR
    End Function
    Public Overridable Function CalcLen() As Double
        Return 0
    End Function
    Public Overridable Function CalcArea() As Double
        Return 0
    End Function

    Public Overridable Function IsOnLeftSide(ByVal pt As System.Drawing.Point) As Boolean

    End Function
    Public Overridable Function IsOnLeftSide(ByVal pt As PointDouble) As Boolean

    End Function
End Class
