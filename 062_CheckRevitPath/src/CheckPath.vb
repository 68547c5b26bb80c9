' Looks up a Revit install folder in the local-machine registry from the version chosen in the
' combo box. One button shows that folder and the other starts Revit.exe from it, minimized with
' focus. Both use GetRevitPath, which returns an empty string when the key is missing.
Imports Microsoft.Win32
Public Class CheckPath

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim path As String = GetRevitPath(cmbbb.Text)
        MsgBox(path)
    End Sub
    Private Function GetRevitPath(revitbb As String) As String
        ' Removing "Revit" turns a choice such as "Revit2020" into "2020", which is the version
        ' segment of the key path.
        Dim rbb As String = revitbb.Replace("Revit", "")
        Dim strRegediTPath As String = "SOFTWARE\Autodesk\Revit\" & rbb & "\REVIT-05:0804"
        Dim regBase As RegistryKey = Registry.LocalMachine.OpenSubKey(strRegediTPath, False)
        If regBase Is Nothing Then
            Return ""
        End If
        Dim path As String = regBase.GetValue("InstallationLocation").ToString()
        regBase.Close()
        Return path
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim path As String = GetRevitPath(cmbbb.Text)
        ' An empty result means no matching key was found, so nothing is launched.
        If String.IsNullOrEmpty(path) Then
            Return
        End If
        path += "\Revit.exe"
        Shell(path, AppWinStyle.MinimizedFocus, False)
    End Sub
End Class
