' ComponentMath.CTDbl with a number of decimals: 069 CADIntoLibIxreVik's table window (TableChangeForm) keys the cells
' of a table by their corners with it. Written from that caller with the rule that 058's BaseGraphy held in its own
' two-argument CTDbl, which now hands on to this one as its one-argument CTDbl does.

Partial Public Class ComponentMath
    ''' <summary>
    ''' The value with ws decimals, trailing zeros dropped (ClearXSLPart): 12.3456 with 1 gives "12.3", 12.04 gives
    ''' "12". Rounded to 6 places first, away from zero, so that float noise such as 2.4999999999 doesn't decide the
    ''' last digit.
    ''' </summary>
    Public Shared Function CTDbl(ByVal value As Double, ByVal ws As Integer) As String
        If Not IsNumeric(value) Then Return ""
        value = Math.Round(value, 6, MidpointRounding.AwayFromZero)
        Return ClearXSLPart(value.ToString("f" & ws))
    End Function
End Class
