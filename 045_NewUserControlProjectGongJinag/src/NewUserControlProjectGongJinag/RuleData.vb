' Pairs a class name with rule text, and both start as empty strings rather than Nothing.
Namespace NewUserControlProjectLorleRel
Friend Class RuleData
    Public ClassName As String
    Public RuleText As String

    Public Sub New()
        ClassName = ""
        RuleText = ""
    End Sub
End Class


End Namespace
