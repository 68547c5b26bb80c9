' What 058 CPTCalc calls of the progress window beyond the other files: the overall bar's value, which its
' calculation adds each storey's share to (Pro.SetProgress(..., Pro.GetCurProgress() + share)).
Partial Class FormProgress
    ''' <summary>Where the overall bar stands now (0–100).</summary>
    Public Function GetCurProgress() As Double
        Return prgTip.Value
    End Function
End Class
