''' <summary>
''' Opens CopyFloordlg modally, preset with the CAD object, project path, paper type text and source
''' floor text, then disposes it.
''' </summary>
Public Class CopyFloorClass
    Public Sub New()

    End Sub
    Public Sub ShowCopyFloorDlg(ByVal CadObj As CadLib.CadCore, ByVal projpath As String, ByVal txtPaperType As String, ByVal txtfloor As String)
        Dim dlg As New CopyFloordlg
        dlg.CadObj = CadObj
        dlg.DataPath = projpath
        dlg.Papertypetext = txtPaperType
        dlg.ComboOriFloor.Text = txtfloor
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

End Class
