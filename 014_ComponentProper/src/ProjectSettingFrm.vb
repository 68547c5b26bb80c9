''' <summary>
''' The window of 工程设置: the calculation settings page with 确定 (DialogResult OK) and 取消.
''' </summary>
Public Class ProjectSettingFrm
End Class
