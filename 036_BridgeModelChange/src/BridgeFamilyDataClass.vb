''' <summary>
''' Holds one family's name, its type name and a list of parameter entries, plus an integer Id kept
''' in a private backing field. The list starts empty, so callers can add entries straight away.
''' </summary>
Public Class BridgeFamilyDataClass
    Private _id As Integer
    ''' <summary>
    ''' 族名
    ''' </summary>
    ''' <returns></returns>
    Public Property FamilyName As String
    ''' <summary>
    ''' 族类型名
    ''' </summary>
    ''' <returns></returns>
    Public Property FamilyTypeName As String
    ''' <summary>
    ''' 参数化集合
    ''' </summary>
    ''' <returns></returns>
    Public Property ParameterizationDatas As List(Of ParameterizationDataClass) = New List(Of ParameterizationDataClass)
    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property
End Class
