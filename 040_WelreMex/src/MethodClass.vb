' Reports whether any open WinForms form has the same Name as the given form, and sets the first
' such form TopMost before returning True.
Imports System.Windows.Forms

Public Class MethodClass
    Public Shared Function IsFormOpen(ByVal ofrm As Form) As Boolean
        Dim isExists As Boolean = False
        For Each frm As Form In Application.OpenForms
            If frm.Name = ofrm.Name Then
                frm.TopMost = True
                isExists = True
                Exit For
            End If
        Next
        Return isExists
    End Function
End Class
