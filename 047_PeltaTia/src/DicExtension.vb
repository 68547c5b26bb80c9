''' <summary>
''' Extension methods that read from and write to generic dictionaries. The read helpers never throw
''' on a missing key or a Nothing dictionary: they fall back to a default, which is Nothing, an
''' empty string or zero. The write helpers change the dictionary passed in and return that same
''' instance, so calls can be chained.
''' </summary>
Public Module DicExtension
    <Runtime.CompilerServices.Extension>
    Public Function GetValue(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey) As TValue
        ' Checking for Nothing first lets callers pass an unset dictionary. The result is then the
        ' default of TValue, so a numeric value type gives 0 instead of an error.
        If dic IsNot Nothing AndAlso dic.ContainsKey(key) Then
            Return dic(key)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 获取参数的值(若存在是字符串，否则为空)
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dic"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function GetValueByStr(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey) As String
        ' Starts as an empty string, so a missing key, a Nothing dictionary and a stored Nothing
        ' value all return "" instead of Nothing.
        Dim tmpStr As String = String.Empty
        If dic IsNot Nothing AndAlso dic.ContainsKey(key) Then
            Dim tmp As Object = Nothing
            If dic.TryGetValue(key, tmp) AndAlso tmp IsNot Nothing Then
                tmpStr = tmp.ToString()
            End If
        End If
        Return tmpStr
    End Function
    ''' <summary>
    ''' 获取参数的值(若存在是双精度类型，否则为空)
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dic"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function GetValueByDouble(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey) As Double
        Dim tmp As Double = 0.0
        If dic IsNot Nothing AndAlso dic.ContainsKey(key) Then
            ' TryParse uses the current culture and writes 0 when parsing fails, so a stored "3.5"
            ' gives 3.5 while "abc" gives 0.0 without throwing.
            Double.TryParse(dic(key).ToString, tmp)
        End If
        Return tmp
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function GetValueByInteger(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey) As Integer
        Dim tmp As Integer = 0
        If dic IsNot Nothing AndAlso dic.ContainsKey(key) Then
            ' A stored "3.5" fails integer parsing and comes back as 0, the same result as a
            ' missing key.
            Integer.TryParse(dic(key).ToString, tmp)
        End If
        Return tmp
    End Function
    ''' <summary>
    ''' 使用src更新dest
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dest"></param>
    ''' <param name="src"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function UpdateDic(Of TKey, TValue)(dest As Dictionary(Of TKey, TValue), src As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)
        ' An empty or Nothing source returns dest untouched; otherwise dest must not be Nothing.
        If src Is Nothing OrElse src.Count <= 0 Then Return dest
        ' Source values win: a key present in both ends up with the src value, and dest keeps any
        ' keys that src lacks.
        For Each key In src.Keys
            If dest.ContainsKey(key) Then
                dest(key) = src(key)
            Else
                dest.Add(key, src(key))
            End If
        Next
        Return dest
    End Function

    ''' <summary>
    ''' 字典是否包含某些键
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dic"></param>
    ''' <param name="keys"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function ContainsKeys(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), keys As List(Of TKey)) As Boolean
        ' An empty key list gives True because there is no key that can fail the check.
        For Each key In keys
            If Not dic.ContainsKey(key) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' 尝试添加，可以添加进去
    ''' </summary>
    ''' <typeparam name="TKey"></typeparam>
    ''' <typeparam name="TValue"></typeparam>
    ''' <param name="dic"></param>
    ''' <param name="key"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function TryAdd(Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), key As TKey, value As TValue) As Dictionary(Of TKey, TValue)
        ' Acts as an upsert: a key that is already present has its value overwritten.
        If Not dic.ContainsKey(key) Then
            dic.Add(key, value)
        Else
            dic(key) = value
        End If
        Return dic
    End Function
End Module
