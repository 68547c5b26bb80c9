' The unit helper that 015 GarsaFen's waterproofing handler (FsEx) names ComponentFunctionLib.CSUnitChange, which the
' tree lacked; written from that caller, with only the member it calls.
Public Class CSUnitChange
    ''' <summary>Metres to the host's feet: 3 m gives 9.843 ft.</summary>
    Public Shared Function mtoFt(ByVal m As Double) As Double
        Return m * 1000 / 304.8
    End Function
End Class
