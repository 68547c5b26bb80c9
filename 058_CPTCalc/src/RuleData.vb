''' <summary>
''' Plain record holding a rule's id, pid, name and string value.
''' </summary>
Public Class RuleData
    Public id As Integer
    Public pid As Integer
    Public name As String
    Public ruleValue As String
End Class
