Imports System.Windows.Forms
Imports RaldaZa.Az3D.Base
Imports ReportCommonLib
Partial Public Class ChaKanForm

    Private Sub Btnsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnsg.Click
        Dim shousl As New ShouGaoForm
        ' This opens the same dialog as Btnsg17_Click; only Issl differs.
        shousl.Issl = True
        shousl.ShowDialog()
    End Sub

    Private Sub Btnsg17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnsg17.Click
        Dim shousl As New ShouGaoForm
        shousl.Issl = False
        shousl.ShowDialog()
    End Sub

End Class
