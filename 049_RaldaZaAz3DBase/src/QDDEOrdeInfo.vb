''' <summary>
''' Pairs a key string with two order numbers, all set by the constructor.
''' </summary>
Public Class QDDEOrdeInfo
    Public Property keyStr As String
    Public Property QdOrder As Integer = 0
    Public Property DeOrder As Integer = 0
    Public Sub New(qdOrder As Integer, deOrder As Integer, kStr As String)

        Me.QdOrder = qdOrder
        Me.DeOrder = deOrder
        keyStr = kStr

    End Sub
End Class
