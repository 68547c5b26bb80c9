''' <summary>
''' Holds one rule's name, symbol and value as plain public strings, with no behavior.
''' </summary>
Public Class RuleValue

    Public ruleName As String
    Public ruleSymbol As String ' 规则符号
    Public ruleValue As String ' 规则值

End Class
