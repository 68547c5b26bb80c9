''' <summary>
''' ComPactData has an empty body, so calling it has no effect.
''' </summary>
Public Class CompactDatabaseClass
    Public Sub ComPactData()

    End Sub
End Class
