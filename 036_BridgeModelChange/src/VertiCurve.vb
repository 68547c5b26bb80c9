' Builds vertical (profile) curves from grade-change points and evaluates elevation by station.
' GetAllVertiCurve walks the interior points, takes the incoming and outgoing grades from each
' point's neighbours, skips points where the grade does not change, and derives the curve length,
' tangent length, external distance and the start and end stations and heights from that point's
' radius. VertiCurve stores these values, and GetHeight returns the elevation at a station: along
' the tangent grades outside the curve, with a parabolic term added inside it. MyPointZDM holds
' each input point; its setters ignore any value that fails RoadCommonClass.FloatNumberMatch.
Imports System.Math

Public Class VerticalCurve
    Private objMyPointRadiusList As New List(Of MyPointZDM)

    ''' <summary>
    ''' Needs at least three points; fewer gives an empty list. The first and last points only
    ''' supply grades. Points are expected in station order, and two equal consecutive stations make
    ''' a grade divide by zero.
    ''' </summary>
    Public Overloads Shared Function GetAllVertiCurve(objMyPointRadiusList As List(Of MyPointZDM)) As List(Of VertiCurve)
        Dim listCurve As New List(Of VertiCurve)
        For i As Integer = 1 To objMyPointRadiusList.Count - 2
            ' ii is the incoming grade and iii the outgoing one. With heights 100, 102, 101 at
            ' stations 0, 100, 200, ii = 0.02, iii = -0.01 and w = -0.03.
            Dim ii As Double = (objMyPointRadiusList.Item(i).Height - objMyPointRadiusList.Item(i - 1).Height) / _
                                (objMyPointRadiusList.Item(i).Station - objMyPointRadiusList.Item(i - 1).Station)
            Dim iii As Double = (objMyPointRadiusList.Item(i + 1).Height - objMyPointRadiusList.Item(i).Height) / _
                                (objMyPointRadiusList.Item(i + 1).Station - objMyPointRadiusList.Item(i).Station)
            Dim wValue As Double = iii - ii
            Dim R1 As Double = objMyPointRadiusList.Item(i).Radius
            ' Equal grades need no curve, so no entry is produced for this point.
            If wValue = 0 Then Continue For
            Dim sub1 As New VertiCurve
            sub1.stationBpd = objMyPointRadiusList.Item(i).Station
            sub1.w = wValue
            ' Parabolic curve geometry: L = |w|·R, T = L/2, E = T²/(2R). Continuing the example
            ' with R = 10000: L = 300, T = 150, E = 1.125, StationStart = -50, StationEnd = 250,
            ' HeightStart = 102 - 150·0.02 = 99 and HeightEnd = 102 + 150·(-0.01) = 100.5.
            sub1.L = Abs(wValue) * R1
            sub1.T = sub1.L / 2
            sub1.E = (sub1.T ^ 2) / (2 * R1)
            sub1.R = R1
            sub1.i1 = ii
            sub1.i2 = iii
            sub1.StationStart = sub1.stationBpd - sub1.T
            sub1.StationEnd = sub1.stationBpd + sub1.T
            Dim offsetValue As Double = sub1.T * ii
            sub1.HeightStart = objMyPointRadiusList.Item(i).Height - offsetValue
            Dim offsetValue1 As Double = sub1.T * iii
            sub1.HeightEnd = objMyPointRadiusList.Item(i).Height + offsetValue1
            listCurve.Add(sub1)
        Next
        Return listCurve
    End Function
End Class

Public Class VertiCurve
    Private m_w As Double
    ''' <summary>
    ''' 坡度角
    ''' </summary>
    Public Property w() As Double
        Get
            Return m_w
        End Get
        Set(ByVal value As Double)
            m_w = value
        End Set
    End Property
    Private m_L As Double
    ''' <summary>
    ''' 竖曲线长度
    ''' </summary>
    Public Property L() As Double
        Get
            Return m_L
        End Get
        Set(ByVal value As Double)
            m_L = value
        End Set
    End Property
    Private m_R As Double
    ''' <summary>
    ''' 圆曲线半径
    ''' </summary>
    Public Property R() As Double
        Get
            Return m_R
        End Get
        Set(ByVal value As Double)
            m_R = value
        End Set
    End Property
    Private m_T As Double
    ''' <summary>
    ''' 切线长
    ''' </summary>
    Public Property T() As Double
        Get
            Return m_T
        End Get
        Set(ByVal value As Double)
            m_T = value
        End Set
    End Property
    Private m_E As Double
    ''' <summary>
    ''' 外竖距
    ''' </summary>
    Public Property E() As Double
        Get
            Return m_E
        End Get
        Set(ByVal value As Double)
            m_E = value
        End Set
    End Property
    Private m_StationStart As Double
    ''' <summary>
    ''' 起始桩号
    ''' </summary>
    Public Property StationStart() As Double
        Get
            Return m_StationStart
        End Get
        Set(ByVal value As Double)
            m_StationStart = value
        End Set
    End Property
    Private m_StationEnd As Double
    ''' <summary>
    ''' 终止桩号
    ''' </summary>
    Public Property StationEnd() As Double
        Get
            Return m_StationEnd
        End Get
        Set(ByVal value As Double)
            m_StationEnd = value
        End Set
    End Property
    Private m_HeightStart As Double
    ''' <summary>
    ''' 起点标高
    ''' </summary>
    Public Property HeightStart() As Double
        Get
            Return m_HeightStart
        End Get
        Set(ByVal value As Double)
            m_HeightStart = value
        End Set
    End Property
    Private m_HeightEnd As Double
    ''' <summary>
    ''' 终点标高
    ''' </summary>
    Public Property HeightEnd() As Double
        Get
            Return m_HeightEnd
        End Get
        Set(ByVal value As Double)
            m_HeightEnd = value
        End Set
    End Property
    Private m_stationBpd As Double
    ''' <summary>
    ''' 变坡点桩号
    ''' </summary>
    Public Property stationBpd() As Double
        Get
            Return m_stationBpd
        End Get
        Set(ByVal value As Double)
            m_stationBpd = value
        End Set
    End Property
    Private m_i1 As Double
    ''' <summary>
    ''' 前坡度
    ''' </summary>
    Public Property i1() As Double
        Get
            Return m_i1
        End Get
        Set(ByVal value As Double)
            m_i1 = value
        End Set
    End Property
    Private m_i2 As Double
    ''' <summary>
    ''' 后坡度
    ''' </summary>
    Public Property i2() As Double
        Get
            Return m_i2
        End Get
        Set(ByVal value As Double)
            m_i2 = value
        End Set
    End Property

    Public Function GetHeight(value As Double) As Double
        ' Stays 0 only if no branch matches, for example with a NaN station, which fails every
        ' comparison.
        Dim height1 As Double = 0
        If value >= StationStart AndAlso value <= StationEnd Then
            Dim lengthX As Double = value - StationStart
            Dim AngleA As Double
            ' A negative w (grade decreasing, a crest) subtracts x²/(2R) from the incoming tangent
            ' line, and a positive w adds it. In the example at station 100, x = 150 gives 99 + 3
            ' - 1.125 = 100.875, which is 102 - E.
            If w < 0 Then
                AngleA = -1 * lengthX ^ 2 / (2 * R)
            Else
                AngleA = lengthX ^ 2 / (2 * R)
            End If
            If value < stationBpd Then
                height1 = HeightStart + (value - StationStart) * i1 + AngleA
            Else
                height1 = HeightStart + (value - StationStart) * i1 + AngleA
            End If
        ElseIf value < StationStart Then
            ' Before the curve the incoming grade i1 is extended backwards from HeightStart; after
            ' it the outgoing grade i2 is extended from HeightEnd.
            height1 = HeightStart + (value - StationStart) * i1
        ElseIf value > StationEnd Then
            height1 = HeightEnd + (value - StationEnd) * i2
        End If
        Return height1
    End Function

End Class

''' <summary>
''' 纵坡点数据
''' </summary>
Public Class MyPointZDM
    Private m_Id As Integer
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property
    Private m_Height As Double
    ''' <summary>
    ''' 标高
    ''' </summary>
    Public Property Height() As Double
        Get
            Return m_Height
        End Get
        Set(ByVal value As Double)
            ' The value is converted to text with CStr and checked; if the check fails the
            ' assignment is silently dropped, and the previous value, initially 0, stays.
            If Not RoadCommonClass.FloatNumberMatch(CStr(value), 999, True, True) Then Return
            m_Height = value
        End Set
    End Property
    Private m_Station As Double
    ''' <summary>
    ''' 桩号
    ''' </summary>
    Public Property Station() As Double
        Get
            Return m_Station
        End Get
        Set(ByVal value As Double)
            ' Same guard as Height and Radius, except that the third argument here is False.
            If Not RoadCommonClass.FloatNumberMatch(CStr(value), 999, False, True) Then Return
            m_Station = value
        End Set
    End Property
    Private m_Radius As Double
    ''' <summary>
    ''' 半径
    ''' </summary>
    Public Property Radius() As Double
        Get
            Return m_Radius
        End Get
        Set(ByVal value As Double)
            If Not RoadCommonClass.FloatNumberMatch(CStr(value), 999, True, True) Then Return
            m_Radius = value
        End Set
    End Property
End Class
