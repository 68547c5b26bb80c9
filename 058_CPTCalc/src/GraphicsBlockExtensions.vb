' Shows a single GraphicsBlock on its own in a DrawGraphydlg.
Imports CadLib
Public Module GraphicsBlockExtensions

    Public Sub Show(obj As GraphicsBlock)


        Dim str As New Func.DrawGraphydlg
        ReDim str.graphys(0)
        str.graphys(0) = obj
        str.ShowDialog()

    End Sub
End Module
