' The rows of the calculation-rule tables (CalRule.mdb: sys_cpt_Default_countrule, sys_cpt_Default_condition,
' sys_cpt_Default_condition2, sys_cpt_count, sys_cpt_count_proper; MainDB.sdf: pub_cpt_countrule_Proper) as
' CalcRule and CalRuleParamClass read and write them, written from those callers: one field per column.

''' <summary>A component's default calculation rule (pid: the component).</summary>
Public Class sys_cpt_Default_countrule
    Public pid As Integer
    Public calcrule As String
End Class

''' <summary>A component's default condition.</summary>
Public Class sys_cpt_Default_condition
    Public pid As Integer
    Public condition As String
End Class

''' <summary>A component's second default condition.</summary>
Public Class sys_cpt_Default_condition2
    Public pid As Integer
    Public condition As String
End Class

''' <summary>A quantity item (id, name) of a component (pid).</summary>
Public Class sys_cpt_count
    Public pid As Integer
    Public id As Integer
    Public name As String
    Public condition As Integer
End Class

''' <summary>The unit, floor flag and keyword of a quantity item.</summary>
Public Class sys_cpt_count_proper
    Public id As Integer
    Public pid As Integer
    Public Unit As String
    Public isAddfloor As Integer
    Public KeyWord As String
End Class

''' <summary>A name that a rule formula may use for a component (pid; 0: every component).</summary>
Public Class pub_cpt_countrule_Proper
    Public id As Integer
    Public pid As Integer
    Public name As String
    Public defValue As String
End Class
