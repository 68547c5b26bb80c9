''' <summary>
''' Keeps DbProperty objects in a dictionary keyed by IndexName, so lookups by name go straight to
''' the entry. Both convenience Add overloads build a DbProperty and pass it to the single-argument
''' Add, which throws on a name already present instead of overwriting it. Item and GetValue index
''' the dictionary directly, so an absent key raises KeyNotFoundException; call Contains first when
''' the key may be missing. Remove ignores keys that are not present. ToCollection copies each entry
''' into a VB Collection as a three-string array (empty string, name, value), keyed by the name.
''' </summary>
Public Class DbPropertyArray

    Private mDicPro As Dictionary(Of String, DbProperty) = New Dictionary(Of String, DbProperty)

    Public Sub New()

    End Sub
    ''' <summary>
    ''' 获取个数（只读）
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return (mDicPro.Count)
        End Get
    End Property
    ''' <summary>
    ''' 向属性数组中添加属性
    ''' </summary>
    Public Sub Add(ByVal indexName As String, ByVal value As String, ByVal id As Integer)

        Dim newProperty As DbProperty = New DbProperty(indexName, value, id)
        Me.Add(newProperty)
    End Sub

    Public Sub Add(ByVal indexName As String, ByVal value As String)

        Dim newProperty As DbProperty = New DbProperty(indexName, value)
        Me.Add(newProperty)
    End Sub

    Public Sub Add(ByVal pPro As DbProperty)
        If mDicPro.ContainsKey(pPro.IndexName) Then
            Throw New System.Exception("不能添加重复的键值")
        End If
        mDicPro.Add(pPro.IndexName, pPro)
    End Sub

    Public Function Item(ByVal key As String) As DbProperty
        Return (mDicPro.Item(key))
    End Function

    Public Function Contains(ByVal key As String) As Boolean
        Return (mDicPro.ContainsKey(key))
    End Function

    Public Function GetValue(ByVal key As String) As String
        Return (mDicPro.Item(key).Value)
    End Function
    ''' <summary>
    ''' 删除属性（由键值）
    ''' </summary>
    Public Sub Remove(ByVal key As String)
        mDicPro.Remove(key)
    End Sub

    ''' <summary>
    ''' 转化为集合
    ''' </summary>
    Public Function ToCollection() As Collection
        Dim coll As Collection = New Collection
        Dim pro As KeyValuePair(Of String, DbProperty)
        For Each pro In Me.mDicPro
            coll.Add(New String() {"", pro.Key, pro.Value.Value}, pro.Key)
        Next
        Return (coll)
    End Function

End Class
