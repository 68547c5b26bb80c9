''' <summary>
''' Holds a parameter's type, name and value as strings. The value setter passes the incoming string
''' to RoadCommonClass.FloatNumberMatch with 999, True, True. When that returns False, it exits
''' without storing anything, so a rejected value silently leaves the previous one in place.
''' </summary>
Public Class ParameterizationDataClass
    Private _parameterType As String

    Public Property ParameterType As String
        Get
            Return _parameterType
        End Get
        Set(value As String)
            _parameterType = value
        End Set
    End Property

    Private _paramterName As String
    Public Property ParameterName As String
        Get
            Return _paramterName
        End Get
        Set(value As String)
            _paramterName = value
        End Set
    End Property

    Private _paramterValue As String
    Public Property ParameterValue As String
        Get
            Return _paramterValue
        End Get
        Set(value As String)
            If RoadCommonClass.FloatNumberMatch(value, 999, True, True) = False Then
                Exit Property
            End If
            _paramterValue = value
        End Set
    End Property
End Class
