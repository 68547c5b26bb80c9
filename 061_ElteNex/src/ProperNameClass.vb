''' <summary>
''' Two plain holders for property data. ProperNameClass carries a property name fixed at
''' construction, plus an editable default value, calculator text and three public text fields.
''' ProperData is a bare triple of name, calc and value. Neither class validates or interprets its
''' strings.
''' </summary>
Public Class ProperNameClass
    Private _mProperName As String = ""
    Private _mDetafultValue As String = ""
    Private _mCalculator As String = ""
    Public textType As String = ""
    Public condition As String = ""
    Public listvalue As String = ""
    ''' <summary>
    ''' Leaves the calculator, textType, condition and listvalue as empty strings.
    ''' </summary>
    Public Sub New(ByVal mProperName As String, ByVal mDetafultValue As String)
        _mProperName = mProperName
        _mDetafultValue = mDetafultValue
    End Sub
    ''' <summary>
    ''' Sets every field at once, the three public ones through Me because the parameters share
    ''' their names.
    ''' </summary>
    Public Sub New(ByVal mProperName As String, ByVal mDetafultValue As String, ByVal mCalculator As String, ByVal textType As String, ByVal condition As String, ByVal listvalue As String)
        _mProperName = mProperName
        _mDetafultValue = mDetafultValue
        _mCalculator = mCalculator
        Me.textType = textType
        Me.condition = condition
        Me.listvalue = listvalue
    End Sub

    ''' <summary>
    ''' Has no setter, so the name given to either constructor stays fixed.
    ''' </summary>
    Public ReadOnly Property mProperName() As String
        Get
            Return _mProperName
        End Get

    End Property
    Public Property mDetafultValue() As String
        Get
            Return _mDetafultValue
        End Get
        Set(ByVal Value As String)
            _mDetafultValue = Value
        End Set
    End Property
    Public Property mCalculator() As String
        Get
            Return _mCalculator
        End Get
        Set(ByVal Value As String)
            _mCalculator = Value
        End Set
    End Property
End Class
''' <summary>
''' Unlike ProperNameClass, all three members are public fields that start empty and can be changed
''' freely.
''' </summary>
Public Class ProperData
    Public ProperName As String = ""
    Public Calc As String = ""
    Public Value As String = ""
End Class
