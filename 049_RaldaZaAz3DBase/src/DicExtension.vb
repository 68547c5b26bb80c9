''' <summary>
''' Helpers that read dictionaries without throwing and write into them. The readers return a
''' default (Nothing, an empty string or 0) when the dictionary or the key is missing, and the
''' Double and Integer readers convert the stored value through its text. The writers change the
''' dictionary they are given and return that same instance.
''' </summary>
Public Module DicExtension

    Public Function GetValue(Of TKey, TValue)(ByVal dic As Dictionary(Of TKey, TValue), ByVal key As TKey) As TValue
        If dic Is Nothing Then
            Return Nothing
        End If
        If dic.ContainsKey(key) Then
            Return dic(key)
        End If
        Return Nothing
    End Function

    Public Function GetValueByStr(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), ByVal key As TKey) As String
        Dim re = String.Empty

        If dic Is Nothing Then
            Return re
        End If
        If dic.ContainsKey(key) Then
            Dim item = TryCast(Nothing, Object)
            ' If the stored value is Nothing, the result stays an empty string instead of ToString
            ' being called on it.
            If dic.TryGetValue(key, item) Then
                If item IsNot Nothing Then
                    re = item.ToString
                End If
            End If

        End If
        Return re

    End Function

    Public Function GetValueByDouble(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), ByVal key As TKey) As Double
        Dim re = 0.0

        If dic Is Nothing Then
            Return re
        End If
        If dic.ContainsKey(key) Then
            ' If parsing fails, TryParse sets re to 0. For example, "3.5" gives 3.5 and "abc"
            ' gives 0.
            Double.TryParse(dic(key).ToString, re)
        End If
        Return re
    End Function

    Public Function GetValueByInteger(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), ByVal key As TKey) As Integer
        Dim re = 0

        If dic Is Nothing Then
            Return re
        End If
        If dic.ContainsKey(key) Then
            Integer.TryParse(dic(key).ToString, re)
        End If
        Return re
    End Function

    Public Function UpdateDic(Of TKey, TValue)(dest As Dictionary(Of TKey, TValue), src As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)
        ' When src is Nothing or empty, dest is returned untouched, even if dest is Nothing.
        ' Otherwise dest must exist, because values from src overwrite or extend it in place.
        If src Is Nothing OrElse src.Count <= 0 Then
            Return dest
        End If

        For Each key As TKey In src.Keys
            If dest.ContainsKey(key) Then
                dest(key) = src(key)
            Else
                dest.Add(key, src(key))
            End If
        Next

        Return dest
    End Function

    Public Function ContainsKeys(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), keys As List(Of TKey)) As Boolean
        ' An empty key list returns True. Otherwise the loop stops at the first absent key.
        For Each keyT In keys

            If dic.ContainsKey(keyT) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function TryAdd(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey, value As TValue) As Dictionary(Of TKey, TValue)

        ' Existing keys are overwritten, so this behaves as add-or-replace rather than
        ' add-if-absent.
        If dic.ContainsKey(key) = False Then
            dic.Add(key, value)
        Else
            dic(key) = value
        End If
        Return dic
    End Function
End Module
