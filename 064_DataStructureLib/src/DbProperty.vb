''' <summary>
''' Holds a name/value pair of strings with an integer Id. The properties have getters only and no
''' shown code changes the fields after construction, so the values stay as the constructor set
''' them. The two-argument constructor leaves Id at its default of 0.
''' </summary>
Public Class DbProperty
#Region "变量"
    Private _Id As Integer
    Private _IndexName As String
    Private _Value As String
#End Region


#Region "属性"
    Public ReadOnly Property Id() As Integer
        Get
            Return _Id
        End Get
    End Property
    Public ReadOnly Property IndexName() As String
        Get
            Return _IndexName
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return _Value
        End Get
    End Property

#End Region

#Region "方法"
    Public Sub New(ByVal pIndexName As String, ByVal pValue As String, ByVal pid As Integer)
        _Id = pid
        _IndexName = pIndexName
        _Value = pValue
    End Sub
    Public Sub New(ByVal pIndexName As String, ByVal pValue As String)
        _IndexName = pIndexName
        _Value = pValue
    End Sub
#End Region
End Class
