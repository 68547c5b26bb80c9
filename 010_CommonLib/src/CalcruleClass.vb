''' <summary>
''' Plain holder for one calculation rule. The properties only store values and write nothing to the
''' database. Unset string properties are Nothing rather than empty, unlike in BillRuleSetData.
''' </summary>
Public Class CalcruleClass
    ''' <summary>
    ''' Integer fields start at 0, so a record whose Id or Pid was never assigned looks the same as
    ''' one explicitly set to 0.
    ''' </summary>
    Private _id As Integer
    Private _pid As Integer
    Private _formula As String
    Private _description As String
    Private _typename As String
    Private _countitem As String
    Private _method As String

    ''' <summary>
    ''' The getter and setter pass the value straight through with no range check, so negative or
    ''' zero values are stored as given.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Public Property Pid() As Integer
        Get
            Return _pid
        End Get
        Set(value As Integer)
            _pid = value
        End Set
    End Property

    ''' <summary>
    ''' Formula is kept verbatim. Nothing here parses or validates it, and an empty string stays
    ''' distinct from Nothing.
    ''' </summary>
    Public Property Formula() As String
        Get
            Return _formula
        End Get
        Set(value As String)
            _formula = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
        End Set
    End Property

    Public Property Typename() As String
        Get
            Return _typename
        End Get
        Set(value As String)
            _typename = value
        End Set
    End Property

    Public Property Countitem() As String
        Get
            Return _countitem
        End Get
        Set(value As String)
            _countitem = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing puts Method back in its unset state, which cannot be told apart from never
    ''' having assigned it.
    ''' </summary>
    Public Property Method() As String
        Get
            Return _method
        End Get
        Set(value As String)
            _method = value
        End Set
    End Property

End Class
