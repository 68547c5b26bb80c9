' Sorts row objects by descending pts.Y, so rows with larger Y come first and rows with equal Y
' compare as equal.
Imports System.Data.SqlServerCe
Imports Cad3DLib
Imports System.Windows.Forms
Imports CadLib
Imports CPTCalc


Public Class TableRowReverserClass
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Any item that is not a row throws here.
        Dim rowX As row = CType(x, row)
        Dim rowY As row = CType(y, row)
        Dim rev As Integer
        If rowX.pts.Y = rowY.pts.Y Then
            rev = 0
        ElseIf rowX.pts.Y < rowY.pts.Y Then
            rev = 1
        Else
            rev = -1
        End If
        Return rev
    End Function
End Class
