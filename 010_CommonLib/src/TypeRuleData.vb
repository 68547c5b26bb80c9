''' <summary>
''' Plain holder of five string fields, each defaulting to an empty string.
''' </summary>
Public Class TypeRuleData
    Public Num As String = ""
    Public ElemName As String = ""
    Public KeyWords As String = ""
    Public ID As String = ""
    Public Specialty As String = ""
End Class
