''' <summary>
''' Holds a named characteristic, converting the Chinese flag texts given to the constructor into a
''' boolean and an enum.
''' </summary>
Public Class Characteristic
    Public Name As String
    Public IsInstance As Boolean
    Public Source As CharacteristicSource '0参数 1扩展数据

    Public Sub New(name As String, isInstance As String, source As String)
        Me.Name = name
        Me.IsInstance = (isInstance = "实例")
        ' Any source text other than exactly "参数" becomes Extended, including Nothing or empty
        ' text.
        Me.Source = IIf(source = "参数", CharacteristicSource.Parameter, CharacteristicSource.Extended)
    End Sub
End Class

Public Enum CharacteristicSource
    Parameter
    Extended
End Enum
