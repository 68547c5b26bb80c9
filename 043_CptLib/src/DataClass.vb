''' <summary>
''' Keeps a list of values per string key: SetValue appends under the key, and GetValue reads by
''' 1-based position.
''' </summary>
Public Class DataClass
    Dim Insclo As New Collection ' 构件模型集合

    Public Sub SetValue(ByVal value As Object, ByVal key As String)
        If Insclo.Contains(key) Then
            CType(Insclo.Item(key), Collection).Add(value)
        Else
            Dim col As New Collection
            Insclo.Add(col, key)
            col.Add(value)
        End If
    End Sub
    ''' <summary>
    ''' A missing key and a position past the end both return "". For example, after two SetValue
    ''' calls on "k", GetValue("k", 3) returns "".
    ''' </summary>
    Public Function GetValue(ByVal key As String, Optional Index As Integer = 1) As Object
        If Insclo.Contains(key) Then
            Dim col As Collection = Insclo.Item(key)
            If col.Count >= Index Then
                Return col.Item(Index)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
End Class
