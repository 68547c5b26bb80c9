' Plain data row pairing an offset key with a fill colour and pattern name.
Imports System.Drawing

Public Class FloorClass
    Public Property Offset As String = ""
    Public Property Fillcolor As Color
    Public Property Fillstyle As String = ""
End Class
