''' <summary>
''' 条件符号: the comparison signs that CommonClass.ConditionSplit looks for in a condition text, each
''' in its full-width/Unicode form and in its ASCII form (the names ending in "e"), and the stand-in
''' sign (zzcj, "|") that both forms are turned into before the text is split. The signs are those
''' that OperationClass.ConditionSplit lists for the same job, in the same order (≤, ≥, ≠, =, >, <).
''' Written from CommonClass's calls; the first commit lacks the class.
''' </summary>
Public NotInheritable Class ConditionContent
    Public Const xchgf As String = "≤"
    Public Const xchgfe As String = "<="
    Public Const cjhf As String = "≥"
    Public Const cjhfe As String = ">="
    Public Const cjfh As String = "≠"
    Public Const cjfhe As String = "<>"
    Public Const denghao As String = "="
    Public Const dayu As String = ">"
    Public Const dayudy As String = "＞"
    Public Const xiaoyu As String = "<"
    Public Const xiaoyudy As String = "＜"
    ''' <summary>the sign ConditionSplit splits on</summary>
    Public Const zzcj As String = "|"
End Class
