' Plain data holder with three public string fields and no validation logic.
Imports System.Data.SqlClient
Imports NPOI.HSSF.Record
Imports NPOI.SS.Formula.Functions

Public Class RuleValue
    Public ruleName As String
    Public ruleSymbol As String
    Public ruleValue As String
End Class
