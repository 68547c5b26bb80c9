Imports CptLib
Imports NUnit.Framework

''' <summary>
''' 058 CPTCalc: every quantity item of the calculation (CptLib.CalcResult) carries its formula as text, written with the
''' signs the rules use (×, ÷, full-width +) and notes in brackets; Calc evaluates it into result.
''' </summary>
<TestFixture>
Public Class CalcResultTests
    <Test>
    Public Sub FormulaWithWrittenSignsAndNotesEvaluates()
        Dim item As New CalcResult With {.formula = "(1.2＋0.8)×3[长度]÷2"}
        Assert.That(item.Calc(), [Is].True)
        Assert.That(item.result, [Is].EqualTo(3.0).Within(0.000001))
    End Sub

    <Test>
    Public Sub FormulaThatDoesNotEvaluateLeavesTheResult()
        Dim item As New CalcResult With {.formula = "2*(3+", .result = 7}
        Assert.That(item.Calc(), [Is].False)
        Assert.That(item.result, [Is].EqualTo(7))
    End Sub
End Class
