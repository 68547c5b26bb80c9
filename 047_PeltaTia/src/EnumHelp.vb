' Uses reflection to turn an enum's declared members into name/value lists, dictionaries or
' KeyValueModelItem lists, and to parse a name back into a member. KeyValueModelItem holds one
' name/value pair, and its ToString shows either the key or the value, so a list control that
' displays items through ToString can show either one.
Imports System.Reflection

Public Class EnumHelp
    ''' <summary>
    ''' 枚举值转键值对字典
    ''' </summary>
    ''' <typeparam name="T">枚举</typeparam>
    ''' <returns></returns>
    Public Shared Function EnumToKeyValue(Of T)() As List(Of KeyValuePair(Of String, Integer))
        Dim re = New List(Of KeyValuePair(Of String, Integer))()
        Dim type As Type = GetType(T)
        Dim items = type.GetFields()
        For Each it As FieldInfo In items
            ' An enum's GetFields also returns the instance field value__, which is marked special
            ' name; this test excludes it so that only the members remain.
            If Not it.IsSpecialName Then
                ' GetRawConstantValue returns the value in the enum's underlying type. CInt
                ' overflows for Long values outside the Integer range.
                re.Add(New KeyValuePair(Of String, Integer)(it.Name, CInt(it.GetRawConstantValue())))
            End If
        Next

        Return re
    End Function

    ''' <summary>
    ''' 根据key获取枚举值
    ''' </summary>
    ''' <typeparam name="T">枚举</typeparam>
    ''' <param name="key">key</param>
    ''' <returns></returns>
    Public Shared Function GetEnumToValue(Of T)(ByVal key As String) As Object
        ' Enum.Parse is case-sensitive and also accepts numeric text. An unknown name throws
        ' ArgumentException, and the result is returned boxed.
        Return CType([Enum].Parse(GetType(T), key), T)
    End Function

    ''' <summary>
    ''' 枚举值转键值对字典
    ''' </summary>
    ''' <typeparam name="T">枚举</typeparam>
    ''' <returns></returns>
    Private Shared Function EnumToKeyValueDic(Of T)() As Dictionary(Of String, String)
        Dim re = New Dictionary(Of String, String)()
        Dim type As Type = GetType(T)
        Dim items = type.GetFields()
        For Each it As FieldInfo In items
            If Not it.IsSpecialName Then
                ' Values are stored as text, e.g. a member equal to 3 is stored as "3".
                re.Add(it.Name, CStr(it.GetRawConstantValue()))
            End If
        Next

        Return re
    End Function

    ''' <summary>
    ''' 枚举值转类(key value)实例列表
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="isToStringKey">字符串显示时，显示的是key还是value</param>
    ''' <returns></returns>
    Public Shared Function EnumToKeyValueModelList(Of T)(Optional ByVal isToStringKey As Object = True) As List(Of KeyValueModelItem)
        Dim re = New List(Of KeyValueModelItem)()
        Dim type As Type = GetType(T)
        Dim items = type.GetFields()
        For Each it As FieldInfo In items
            If Not it.IsSpecialName Then
                ' isToStringKey is typed Object and converted with CBool, so any value CBool
                ' accepts works.
                re.Add(New KeyValueModelItem(it.Name, CStr(it.GetRawConstantValue()), CBool(isToStringKey)))
            End If
        Next

        Return re
    End Function

End Class

Public Class KeyValueModelItem
    ''' <summary>
    ''' Chooses which of the two strings ToString returns.
    ''' </summary>
    Private isToStringKey As Boolean = True
    Private _key As String
    Private _value As String

    Sub New(ByVal key As String, ByVal value As String, Optional ByVal isToStringKey As Boolean = True)
        _key = key
        _value = value
        Me.isToStringKey = isToStringKey
    End Sub

    Public Property Key As String
        Get
            Return _key
        End Get
        Set(value As String)
            _key = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        If (isToStringKey) Then
            Return Key
        Else
            Return Value
        End If
    End Function

End Class
