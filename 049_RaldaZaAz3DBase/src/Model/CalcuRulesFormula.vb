' Pairs a CalcuItemEnum item with a formula string and its numeric value, which starts at 0.0.
Namespace Model
Public Class CalcuRulesFormula
    Public Property ItemName As CalcuItemEnum
    Public Property FormulaString As String
    Public Property FormulaValue As Double = 0.0
End Class
End Namespace
