''' <summary>
''' Plain mutable record holding two integer ids, a formula string and a double result, starting as
''' empty and zero.
''' </summary>
Public Class ins_compute_result2
    Public fid As Integer
    Public detailid As Integer
    Public formula As String = ""
    Public result As Double = 0
End Class
