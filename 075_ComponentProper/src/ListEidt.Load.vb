''' <summary>
''' The window's Load, which nothing joined: it reads the project's calculation mode and shapes the window for it
''' (as FormulaForm does), reads the characteristic flag, and fills the libraries (speciality and quota trees) and
''' the custom lists, as the template import reloads them.
''' </summary>
Partial Public Class ListEidt

    Private Sub ListEidt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CalcModeFlag = GetProInfoCaleMode()
        SetCaleModeForm()
        SetCheck()
        LoadZyk()
        LoadChapter()
        Loadpub_fb()
        LoadPub_qdk()
        LoadPub_dek()
        LoadSys_qd_xmtz2()
    End Sub
End Class
