''' <summary>
''' Field-only data holders with no methods or constructors: each carries an integer id, three of
''' the five also carry an integer pid, and every other field is a string.
''' </summary>
Public Class CalcCount
    Public id, pid As Integer
    Public className, qdNo, qdName, unit, countItem, prop, addStr, calcModel As String
End Class
Public Class ModelCalcRule
    Public id, pid As Integer
    Public countItem, formula, model, description, typename, method As String
End Class
Public Class CalcCondition
    Public id As Integer
    Public name, itemName, conditionDesc, value, valueDesc, belong As String
End Class
Public Class CalcMethod
    Public id As Integer
    Public typename, rulename, ruleContent, mode, desp, remark As String
End Class

Public Class QDDEItemDetail
    Public id As Integer
    Public pid As Integer
    Public parentID As String
    Public qdNO As String
    Public countItem As String
    Public proper As String
End Class
