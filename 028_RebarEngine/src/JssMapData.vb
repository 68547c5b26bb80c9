' 计算式数据: the named values a length formula is worked out with (e.g. {"d", "l"} -> {pile diameter, pile height}),
' written from its callers in 027, 028 and 031. They make it from parallel name and value arrays, from one name and
' value, or empty, and add names one at a time. Every caller passes False as the last argument and none reads it back;
' it is kept as given. The evaluator that reads the map (JSSRegexClass.GetCalcValue, CptCalBase.CalcFormulaValue)
' belongs to the engine's rules and is not written here.
Public Class JssMapData
    ''' <summary>The names in the order they were given.</summary>
    Public ReadOnly Names As New List(Of String)
    ''' <summary>The value of each name, in the same order.</summary>
    Public ReadOnly Values As New List(Of Object)
    ''' <summary>The last constructor argument as the caller gave it.</summary>
    Public ReadOnly Flag As Boolean

    Public Sub New(ByVal flag As Boolean)
        Me.Flag = flag
    End Sub

    Public Sub New(ByVal name As String, ByVal value As Object, ByVal flag As Boolean)
        Me.New(flag)
        Add(name, value)
    End Sub

    ''' <summary>Names and values pair up by position; a name without a value gets Nothing.</summary>
    Public Sub New(ByVal names As String(), ByVal values As Object(), ByVal flag As Boolean)
        Me.New(flag)
        For i As Integer = 0 To names.Length - 1
            Add(names(i), If(values IsNot Nothing AndAlso i < values.Length, values(i), Nothing))
        Next
    End Sub

    ''' <summary>Adds a name, or gives an existing one its new value.</summary>
    Public Sub Add(ByVal name As String, ByVal value As Object)
        Dim index As Integer = Names.IndexOf(name)
        If index >= 0 Then
            Values(index) = value
        Else
            Names.Add(name)
            Values.Add(value)
        End If
    End Sub
End Class
