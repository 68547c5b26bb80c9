''' <summary>
''' Holds a level name with two elevations, a relative value and, per its own comment, an exact
''' value in global coordinates. Both are Double?, so either can stay Nothing on its own, and the
''' properties store and return values unchanged.
''' </summary>
Public Class SubwayBaseInfoItem
    Dim _levelName As String
    Property LevelName As String
        Get
            Return _levelName
        End Get
        Set(value As String)
            _levelName = value
        End Set
    End Property

    Dim _relativeValue As Double?
    ''' <summary>
    ''' 相对值
    ''' </summary>
    ''' <returns></returns>
    Property RelativeValue As Double?
        Get
            Return _relativeValue
        End Get
        Set(value As Double?)
            _relativeValue = value
        End Set
    End Property

    Dim _exactValue As Double?
    ''' <summary>
    ''' 精确值，全局坐标系中的数值
    ''' </summary>
    ''' <returns></returns>
    Property ExactValue As Double?
        Get
            Return _exactValue
        End Get
        Set(value As Double?)
            _exactValue = value
        End Set
    End Property
End Class
