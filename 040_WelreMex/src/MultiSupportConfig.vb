''' <summary>
''' Setters accept any Integer, including zero and negatives. No relation between StartPosition,
''' EndPosition, SplitDistance and SupportCount is enforced here.
''' </summary>
Public Class MultiSupportConfig
    ''' <summary>
    ''' Class-level Dim makes this field Private, so callers reach it only through IsAlongCurve, and
    ''' a new instance reads False.
    ''' </summary>
    Dim _isAlongCurve As Boolean
    Property IsAlongCurve As Boolean
        Get
            Return _isAlongCurve
        End Get
        Set(value As Boolean)
            _isAlongCurve = value
        End Set
    End Property
    ''' <summary>
    ''' The Integer backing fields are not initialised, so a new instance reports 0 for
    ''' StartPosition and for each position, distance and count below.
    ''' </summary>
    Dim _startPosition As Integer
    Property StartPosition As Integer
        Get
            Return _startPosition
        End Get
        Set(value As Integer)
            _startPosition = value
        End Set
    End Property
    Dim _endPosition As Integer
    Property EndPosition As Integer
        Get
            Return _endPosition
        End Get
        Set(value As Integer)
            _endPosition = value
        End Set
    End Property
    Dim _splitDistance As Integer
    Property SplitDistance As Integer
        Get
            Return _splitDistance
        End Get
        Set(value As Integer)
            _splitDistance = value
        End Set
    End Property
    ''' <summary>
    ''' Each property only stores and returns its field and raises no change event, so readers see
    ''' the last value written.
    ''' </summary>
    Dim _supportCount As Integer
    Property SupportCount As Integer
        Get
            Return _supportCount
        End Get
        Set(value As Integer)
            _supportCount = value
        End Set
    End Property
End Class
