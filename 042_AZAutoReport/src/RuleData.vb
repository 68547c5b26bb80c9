''' <summary>
''' Plain field holders with no checks: RuleData adds only a display string built from specName and
''' pid, and AutoQDDEData only carries values.
''' </summary>
Public Class RuleData
    Public id As Integer
    Public pid As Integer
    Public name As String '规则名称
    Public ruleValue As String
    Public specName As String

    Public Overrides Function ToString() As String
        ' For specName "A" and pid 3 this returns "A(3)"; a Nothing specName formats as empty,
        ' giving "(3)".
        Return String.Format("{0}({1})", specName, pid)
    End Function
End Class

Public Class AutoQDDEData
    Public id As Integer
    Public ruleId As Integer
    Public parent_id As String
    Public qd_no As String
    Public qd_name As String
    Public qd_dw As String '单位
    Public countitem As String
    Public prop As String '属性
    Public addstr As String '附加字符串
    Public calcrule As String
    Public express As String '计算公式
    Public fbName As String
End Class
