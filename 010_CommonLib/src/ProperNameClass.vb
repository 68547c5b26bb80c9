''' <summary>
''' Describes one named property: its name, a default value, calculator text and display details
''' such as text type, condition, list values and unit. The name is set at construction and is only
''' readable afterwards, while the default value and calculator can be changed through their
''' properties.
''' </summary>
Public Class ProperNameClass

    ''' <summary>
    ''' Sets only the name and default value, so DisplayName stays empty and calculator, textType,
    ''' condition, listvalue and unit keep their empty defaults.
    ''' </summary>
    Public Sub New(ByVal mProperName As String, ByVal mDetafultValue As String)
        _mProperName = mProperName
        _mDetafultValue = mDetafultValue

    End Sub
    Sub New(ByVal mProperName As String, ByVal mDetafultValue As String, ByVal mCalculator As String, ByVal textType As String,
            ByVal condition As String, ByVal listvalue As String, ByVal unit As String)
        Me.unit = unit

        _mProperName = mProperName
        _mDetafultValue = mDetafultValue
        _mCalculator = mCalculator
        Me.textType = textType
        Me.condition = condition
        Me.listvalue = listvalue

        DisplayName = _mProperName
        IsCanDelete = False
    End Sub
    Private _mProperName As String = ""
    Property IsCanDelete As Boolean = False
    Property DisplayName As String = ""
    Public textType As String = ""
    Public condition As String = ""
    Public unit As String = ""
    Public listvalue As String = ""
    ''' <summary>
    ''' There is no setter, so the name can only come from a constructor.
    ''' </summary>
    Public ReadOnly Property mProperName As String
        Get
            Return _mProperName
        End Get

    End Property

    Private _mDetafultValue As String = ""
    Public Property mDetafultValue As String
        Get
            Return _mDetafultValue
        End Get
        Set(value As String)
            _mDetafultValue = value
        End Set
    End Property

    Private _mCalculator As String = ""
    Public Property mCalculator As String
        Get
            Return _mCalculator
        End Get
        Set(value As String)
            _mCalculator = value
        End Set
    End Property
End Class
