' Plain data holder with four public string fields, each initialised so none starts as Nothing.
Namespace NewUserControlProjectLorleRel
Public Class TypeRuleData
    Public Num As String = ""
    Public ElemName As String = ""
    Public KeyWords As String = ""
    Public ID As String = ""
End Class
End Namespace
