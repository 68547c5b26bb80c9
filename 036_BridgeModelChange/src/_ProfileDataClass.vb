''' <summary>
''' Holds four strings as two Width/High pairs, all set together by the constructor and left
''' readable and replaceable through public properties.
''' </summary>
Public Class CustomProfileDataClass
    Public Property Width1 As String
    Public Property High1 As String
    Public Property Width2 As String
    Public Property High2 As String
    Public Sub New(Width1 As String, High1 As String, Width2 As String, High2 As String)
        Me.Width1 = Width1
        Me.High1 = High1
        Me.Width2 = Width2
        Me.High2 = High2
    End Sub
End Class
