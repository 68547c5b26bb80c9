''' <summary>
''' Init opens a modeless search dialog that shares this component's CAD object.
''' </summary>
Public Class CPTFindClass
    Inherits BaseComponet
    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        Dim dlg As New CPTFindDlg
        dlg.CadObj = Me.CadObj
        dlg.Show()
      
    End Sub
 
End Class
