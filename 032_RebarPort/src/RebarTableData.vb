' Holds a public Double sum and an Integer entry count, both starting at zero.
Imports Microsoft.VisualBasic
Imports NPOI.SS.Formula.Functions
Imports RebarEngine
Imports RebarEngine.MbrBar

Public Class RebarTableData
    Sub New()

    End Sub

    Public sumValue As Double = 0
    Public EntryCount As Integer = 0

End Class
