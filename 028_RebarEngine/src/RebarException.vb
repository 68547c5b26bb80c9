' RebarEngine.RebarException: the error that the engine's callers throw when a member can't be calculated (a beam whose
' spans don't join, a stair run without a size), its message saying why; absent from the tree, written from its
' callers (027 CalculateDocument, RebarCalcClass).

Public Class RebarException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
