' Holds one alignment record as strings. Numeric setters check input with
' RoadCommonClass.FloatNumberMatch and silently keep the previous value on rejection, while
' CurveType accepts only "0" to "3" and shows a message otherwise. The helper methods convert the
' strings implicitly, scale them ×1000, and pass lengths through Unit.CovertToYC for Revit points.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Bridge
Imports GraphicsMathLib
Imports RevitCXConversionLib

Public Class ThreeDCurveDataClass
    Implements ICloneable
    Public Property Id As String
    Public Property Type As String

    Private _station As String
    Public Property Station As String
        Get
            Return _station
        End Get
        Set(value As String)
            ' A rejected value leaves _station unchanged without any error, so callers cannot tell
            ' from the setter whether the assignment took effect.
            If Not RoadCommonClass.FloatNumberMatch(value, 999, False, True) Then
                Exit Property
            End If
            _station = value

        End Set
    End Property

    Public Property Azimuth As String
    Private _xCoordinate As String
    Public Property XCoordinate As String
        Get
            Return _xCoordinate
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                Exit Property
            End If
            _xCoordinate = value

        End Set
    End Property
    Private _yCoordinate As String
    Public Property YCoordinate As String
        Get
            Return _yCoordinate
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                Exit Property
            End If
            _yCoordinate = value

        End Set
    End Property
    Private _distance As String
    Public Property Distance As String
        Get
            Return _distance
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, False, True) Then
                Exit Property
            End If
            _distance = value

        End Set
    End Property

    Private _r1 As String
    Public Property R1 As String
        Get
            Return _r1
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                Exit Property
            End If
            _r1 = value

        End Set
    End Property

    Private _r2 As String
    Public Property R2 As String
        Get
            Return _r2
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                Exit Property
            End If
            _r2 = value

        End Set
    End Property

    Private _curveType As String
    Public Property CurveType As String
        Get
            Return _curveType
        End Get
        Set(value As String)
            ' CurveType selects the segment kind in GetTheeDCurveData; "0" is accepted here but
            ' produces no points there.
            Dim StrList As New List(Of String) From {"0", "1", "2", "3"}
            If Not StrList.Contains(value) Then
                MessageBox.Show("接线类型格式不符")
                Exit Property
            End If


            _curveType = value

        End Set
    End Property

    Private _elevation As String
    Public Property Elevation As String
        Get
            Return _elevation
        End Get
        Set(value As String)
            If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                Exit Property
            End If
            _elevation = value

        End Set
    End Property
    Dim pattern As String = "^K\d{1,}\+\d{1,3}(\.?\d{1,})?$"

    Public Function GetXYZ() As XYZ
        ' Coordinates and elevation are multiplied by 1000 before Unit.CovertToYC, matching the
        ' ×1000 station scale used for heights.
        Return New XYZ(Unit.CovertToYC(CDbl(XCoordinate) * 1000), Unit.CovertToYC(CDbl(YCoordinate) * 1000), Unit.CovertToYC(CDbl(Elevation) * 1000))
    End Function
    Public Function GetVector() As Vector2
        Return New Vector2(Me.XCoordinate, Me.YCoordinate)
    End Function
    Public Function GetVectorToMM() As Vector2
        ' String properties are multiplied implicitly, so a non-numeric value throws when this
        ' method runs rather than when it is assigned.
        Return New Vector2(Me.XCoordinate * 1000, Me.YCoordinate * 1000)
    End Function
    Public Function GetStationValue() As Double
        Return RoadCommonClass.ConvertPileMarkerToMeters(Station)
    End Function
    ''' <summary>
    ''' String-to-number comparisons decide the sign: R1 "0" with R2 "500" gives 1, R1 "-300" with
    ''' R2 "0" gives −1, and both "0" give 0.
    ''' </summary>
    Public Function GetDeflection() As Integer
        If R1 = 0 AndAlso R2 = 0 Then
            Return 0
        ElseIf R1 > 0 OrElse R2 > 0 Then
            Return 1
        Else
            Return -1
        End If
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow, but every field is an immutable string, so editing the copy's
        ' properties leaves the original unchanged.
        Return Me.MemberwiseClone()
    End Function

End Class
