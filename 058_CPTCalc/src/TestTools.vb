' Shows blocks in a DrawGraphydlg, either one directly or many collected by AddObj in the shared
' array g, which ShowGraphy() shows and then empties.
Imports CadLib
Public Class TestTools
    Public Shared g() As CadLib.GraphicsBlock = Nothing
    Public Shared Sub ShowGraphy(obj As CadLib.GraphicsBlock)
        Dim str As New Func.DrawGraphydlg
        ReDim str.graphys(0)
        str.graphys(0) = obj
        str.ShowDialog()
    End Sub
    Public Shared Sub ShowGraphy()
        Dim str As New Func.DrawGraphydlg
        str.graphys = g
        str.ShowDialog()
        ' Empties g so later AddObj calls start a fresh set.
        Clear()
    End Sub

    Public Shared Sub AddObj(obj As CadLib.GraphicsBlock)
        If g Is Nothing Then
            ReDim g(0)
        Else
            ReDim Preserve g(g.Length)
        End If
        g(g.Length - 1) = obj
    End Sub

    Public Shared Sub Clear()
        g = Nothing
    End Sub
End Class
