''' <summary>
''' Pairs a class name with its rule text, both set by the constructor.
''' </summary>
Public Class RuleData
    Public ClassName As String = ""
    Public RuleText As String = ""
    Public Sub New(strClassName As String, strRuleText As String)
        ClassName = strClassName
        RuleText = strRuleText
    End Sub
End Class
