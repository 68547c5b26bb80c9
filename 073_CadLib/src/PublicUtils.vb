''' <summary>
''' Defines plain data records for a drawing library: a captured point pairing screen and origin
''' coordinates with a layer number, a small graphic record, and per-layer display and labelling
''' settings with defaults. MBRDoubleVar is a double-precision bounding rectangle. It takes its
''' extent from point arrays or another rectangle, grows by union, tests point containment, full
''' containment and overlap, and converts to an integer Rectangle. Its tests assume min is not
''' greater than max, so corners set in either order should go through GetMaxMin first.
''' </summary>
Public Structure CapturePoint
    Public ScreenPoint As Point
    Public OriginPoint As Point
    Public LayerID As Integer
    ''' <summary>
    ''' Copies only the two points; LayerID keeps its current value.
    ''' </summary>
    Sub Equal(ByVal SPoint As CapturePoint)
        ScreenPoint = SPoint.ScreenPoint
        OriginPoint = SPoint.OriginPoint
    End Sub
End Structure

Public Class GraphyRec
    Public caption As String
    Public fid, type, status As Integer
End Class

Public Class GLayer

    Public G3E_FNO As Integer
    Public Name As String
    Public Visiable As Boolean = True
    Public Selected As Boolean = True
    Public Writeable As Boolean = True
    Public Captured As Boolean = True
    Public MaxScale As Integer = Integer.MaxValue
    Public MinScale As Integer = Integer.MinValue

    '//Is tagged data needed for this layer
    Public DataNeeded As Boolean = True
    Public UseLayerStyle As Boolean = True
    Public GraphyPenColor As Integer = 8421504
    Public GraphyPenWidth As Integer = 1
    Public BrushPattern As Integer = 0
    Public GraphyFont As String = "newera"
    Public GraphySize As Integer = 12
    Public GraphySymbol As Integer = 74
    Public GraphyFontColor As Integer = 8421504
    Public NeedLabel As Boolean = False
    Public LabelOverlap As Boolean = False
    Public LabelColor As Integer = 16711680
    Public LabelField As Integer = 0
    Public LabelFont As String = ""
    Public LabelSize As Integer = 9
    Public LabelMinView As Integer = 1000
    Public BrushForeColor As Integer
    Public BrushBackColor As Integer
    Public LabelTrans As Integer
    Public LabelPos As Integer

End Class

Public Class MBRDoubleVar
    Public XMin, YMin, XMax, YMax As Double
    Sub New()
    End Sub
    Sub SetValue(ByVal mbr As MBRVar)
        Me.XMin = mbr.XMin
        Me.YMin = mbr.YMin
        Me.XMax = mbr.XMax
        Me.YMax = mbr.YMax
    End Sub
    Sub SetValue(ByVal mbr As MbrDoubleVar)
        Me.XMin = mbr.XMin
        Me.YMin = mbr.YMin
        Me.XMax = mbr.XMax
        Me.YMax = mbr.YMax
    End Sub
    ''' <summary>
    ''' Unions the two extents; the result is a true bounding box only when both rectangles are
    ''' already normalized.
    ''' </summary>
    Sub AddValue(ByVal mbr As MbrDoubleVar)
        Me.XMin = Math.Min(XMin, mbr.XMin)
        Me.XMax = Math.Max(XMax, mbr.XMax)
        Me.YMin = Math.Min(YMin, mbr.YMin)
        Me.YMax = Math.Max(YMax, mbr.YMax)
    End Sub
    Function InterSectWith(ByRef mbr As MbrDoubleVar) As Boolean
        ' Compares twice the distance between centres with the sum of widths, per axis, and counts
        ' touching edges as overlapping. For example, with this box at X 0..10 and mbr at 8..12,
        ' |10-20|=10 ≤ 10+4, so it is True. With mbr at 11..12, |10-23|=13 > 11, so it is False.
        ' Only this box's width is taken as absolute, so mbr must be normalized.
        If Math.Abs(XMin + XMax - mbr.XMin - mbr.XMax) <= Math.Abs(Me.XMin - Me.XMax) + mbr.XMax - mbr.XMin _
        AndAlso Math.Abs(YMin + YMax - mbr.YMin - mbr.YMax) <= Math.Abs(YMin - YMax) + mbr.YMax - mbr.YMin Then
            Return True
        Else
            Return False
        End If
    End Function

    Function FullContain(ByRef mbr As MBRDoubleVar) As Boolean
        ' Boundaries are inclusive, so an identical box counts as fully contained.
        If mbr.XMin >= XMin AndAlso mbr.XMax <= XMax AndAlso mbr.YMin >= YMin AndAlso mbr.YMax <= YMax Then Return True Else Return False
    End Function
    Function GetBound() As Rectangle
        ' The Double values become Integer arguments, so fractional coordinates are rounded.
        Return New Rectangle(XMin, YMin, XMax - XMin, YMax - YMin)
    End Function
    Sub GetMaxMin()
        Dim value As Double
        If Me.XMin > Me.XMax Then
            value = XMin
            XMin = XMax
            XMax = value
        End If
        If Me.YMin > Me.YMax Then
            value = YMin
            YMin = YMax
            YMax = value
        End If
    End Sub
    ''' <summary>
    ''' Inclusive on all four edges.
    ''' </summary>
    Function IsVisible(ByVal x As Double, ByVal y As Double) As Boolean
        If x >= XMin AndAlso x <= XMax AndAlso y >= YMin AndAlso y <= YMax Then Return True
        Return False
    End Function
    Sub SetValue(ByVal ps() As Point)
        ' Seeds the extent from the first point, so an empty array throws here.
        Me.XMin = ps(0).X : Me.XMax = ps(0).X : Me.YMin = ps(0).Y : Me.YMax = ps(0).Y
        Dim i As Integer
        For i = 1 To ps.Length - 1
            Me.XMin = Math.Min(XMin, ps(i).X)
            Me.XMax = Math.Max(XMax, ps(i).X)
            Me.YMin = Math.Min(YMin, ps(i).Y)
            Me.YMax = Math.Max(YMax, ps(i).Y)
        Next
    End Sub
    Sub SetValue(ByVal ps() As PointDouble)
        ' Same as the Point overload, with double coordinates kept unrounded.
        Me.XMin = ps(0).X : Me.XMax = ps(0).X : Me.YMin = ps(0).Y : Me.YMax = ps(0).Y
        Dim i As Integer
        For i = 1 To ps.Length - 1
            Me.XMin = Math.Min(XMin, ps(i).X)
            Me.XMax = Math.Max(XMax, ps(i).X)
            Me.YMin = Math.Min(YMin, ps(i).Y)
            Me.YMax = Math.Max(YMax, ps(i).Y)
        Next
    End Sub
End Class
