' Holds one rule's name, symbol and value as plain public string fields, with no logic.
Namespace TJ
Public Class RuleValue
    Public ruleName As String
    Public ruleSymbol As String
    Public ruleValue As String
End Class
End Namespace
