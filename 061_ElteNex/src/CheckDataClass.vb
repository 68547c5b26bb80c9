''' <summary>
''' Holds one check result as strings: spec name, class name, rule name, number and error value,
''' plus the public id and pid fields. The parameterized constructor sets everything at once.
''' Afterwards only ErrorValue and the id and pid fields can be changed.
''' </summary>
Public Class CheckDataClass
    Private _specName As String
    Private _ClassName As String
    Private _RuleName As String
    Private _No As String
    Private _ErrorValue As String
    ''' <summary>
    ''' The integer 0 is implicitly converted to the string "0", so id and pid read "0" until
    ''' assigned.
    ''' </summary>
    Public id As String = 0
    Public pid As String = 0
    ''' <summary>
    ''' Leaves all five backing fields Nothing, and only ErrorValue can be filled in later.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(specName As String, className As String, RuleName As String, No As String, ErrorValue As String, ByVal id As String, ByVal pid As String)
        _specName = specName
        _ClassName = className
        _RuleName = RuleName
        _No = No
        _ErrorValue = ErrorValue

        ' The id and pid parameters shadow the fields of the same name, so Me. is required to
        ' assign the fields.
        Me.id = id
        Me.pid = pid
    End Sub

    Public ReadOnly Property SpecName() As String
        Get
            Return _specName
        End Get
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return _ClassName
        End Get
    End Property

    Public ReadOnly Property RuleName() As String
        Get
            Return _RuleName
        End Get
    End Property

    Public ReadOnly Property No() As String
        Get
            Return _No
        End Get
    End Property

    Public Property ErrorValue() As String
        Get
            Return _ErrorValue
        End Get
        Set(value As String)
            _ErrorValue = value
        End Set
    End Property

End Class
