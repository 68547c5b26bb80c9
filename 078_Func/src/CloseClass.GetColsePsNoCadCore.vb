Imports CadLib

Partial Public Class CloseClass
    ''' <summary>
    ''' The form of GetColsePs that the searches without a CadCore (GetAllClose(fno, Ps), through
    ''' FindSCloseArea and FindNCloseArea without CadObj) call. Those searches have no drawing, so this
    ''' hands on with none: outlines whose points name stored lines or arcs need the CadCore overloads.
    ''' </summary>
    Private Function GetColsePs(ByVal closePs As ArrayList, ByRef reClosePs As ArrayList, ByVal IsIntClose As Boolean, ByVal IsS As Boolean) As Boolean
        Return GetColsePs(Nothing, closePs, reClosePs, IsIntClose, IsS)
    End Function
End Class
