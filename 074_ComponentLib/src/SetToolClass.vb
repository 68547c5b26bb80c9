''' <summary>
''' Shared tool state. InitParam puts IsSameCPT back to False and clears SelectFnos.
''' </summary>
Public Class SetToolClass
    Public Shared IsSameCPT As Boolean = False
    Public Shared SelectFnos() As Integer = Nothing
    Public Shared Sub InitParam()
        IsSameCPT = False
        SelectFnos = Nothing
    End Sub
End Class
