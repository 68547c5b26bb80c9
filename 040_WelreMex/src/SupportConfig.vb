''' <summary>
''' Plain settings holder for supports: a split distance, horizontal and vertical offsets, a height
''' choice and the name of a linked model. Every numeric setting is an Integer, so a caller working
''' in Double units must round or truncate before assigning, and no setter checks its range, so
''' negative or zero values are kept as given. IsUseRealHeight is a flag stored beside two height
''' settings, RealHeight and PercentHeight. Both heights are always held, and nothing in this class
''' reads the flag to pick one, so that choice rests entirely on the code that consumes the
''' settings.
''' </summary>
Public Class SupportConfig
    Dim _splitDistance As Integer
    ''' <summary>
    ''' 分割距离
    ''' </summary>
    ''' <returns></returns>
    Property SplitDistance As Integer
        Get
            Return _splitDistance
        End Get
        Set(value As Integer)
            _splitDistance = value
        End Set
    End Property

    ''' <summary>
    ''' 水平偏移
    ''' </summary>
    Dim _horizontalDistance As Integer
    Property HorizontalDistance As Integer
        Get
            Return _horizontalDistance
        End Get
        Set(value As Integer)
            _horizontalDistance = value
        End Set
    End Property
    ''' <summary>
    ''' 垂直偏移
    ''' </summary>
    Dim _verticalDistance As Integer
    Property VerticalDistance As Integer
        Get
            Return _verticalDistance
        End Get
        Set(value As Integer)
            _verticalDistance = value
        End Set
    End Property
    ''' <summary>
    ''' 是否使用实际高度
    ''' </summary>
    Dim _isUseRealHeight As Boolean
    Property IsUseRealHeight As Boolean
        Get
            Return _isUseRealHeight
        End Get
        Set(value As Boolean)
            _isUseRealHeight = value
        End Set
    End Property
    ''' <summary>
    ''' 实际高度值
    ''' </summary>
    Dim _RealHeight As Integer
    Property RealHeight As Integer
        Get
            Return _RealHeight
        End Get
        Set(value As Integer)
            _RealHeight = value
        End Set
    End Property
    Dim _percentHeight As Integer
    ''' <summary>
    ''' 百分比高度
    ''' </summary>
    Property PercentHeight As Integer
        Get
            Return _percentHeight
        End Get
        Set(value As Integer)
            _percentHeight = value
        End Set
    End Property
    ''' <summary>
    ''' 关联链接名称
    ''' </summary>
    Dim _linkModel As String
    ''' <summary>
    ''' 关联链接名称
    ''' </summary>
    ''' <returns></returns>
    Property LinkModel As String
        Get
            Return _linkModel
        End Get
        Set(value As String)
            _linkModel = value
        End Set
    End Property
End Class
