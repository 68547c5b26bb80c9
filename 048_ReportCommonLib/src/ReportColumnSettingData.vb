''' <summary>
''' Holds one report column's settings as plain properties over private fields, with defaults of
''' index -1, an empty name, width 20, and both flags off.
''' </summary>
Public Class ReportColumnSettingData
    ''' <summary>
    ''' Starting at -1 lets a caller tell a column whose index was never set apart from one set to 0
    ''' or above.
    ''' </summary>
    Private _columnIndex As Integer = -1
    Private _columnName As String = ""
    Private _columnWidth As Integer = 20
    Private _isMerge As Boolean = False
    Private _isHide As Boolean = False


    Public Property ColumnIndex As Integer
        Get
            Return _columnIndex
        End Get
        Set(ByVal value As Integer)
            ' Setters store values unchecked, so negative widths or indexes pass through
            ' unchanged.
            _columnIndex = value
        End Set
    End Property

    Public Property ColumnName As String
        Get
            Return _columnName
        End Get
        Set(ByVal value As String)
            _columnName = value
        End Set
    End Property

    Public Property ColumnWidth As Integer
        Get
            Return _columnWidth
        End Get
        Set(ByVal value As Integer)
            _columnWidth = value
        End Set
    End Property

    Public Property IsMerge As Boolean
        Get
            Return _isMerge
        End Get
        Set(ByVal value As Boolean)
            _isMerge = value
        End Set
    End Property

    Public Property IsHide As Boolean
        Get
            Return _isHide
        End Get
        Set(ByVal value As Boolean)
            _isHide = value
        End Set
    End Property

End Class
