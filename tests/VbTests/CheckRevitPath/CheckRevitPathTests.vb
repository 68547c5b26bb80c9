Imports Microsoft.Win32
Imports NUnit.Framework

''' <summary>S2: CheckRevitPath's window finds Revit's install path from the registry (查找).</summary>
<TestFixture>
Public Class CheckRevitPathTests
    Private Const RevitKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Autodesk\Revit\2020\REVIT-05:0804"

    Private Shared Function ClickFind(version As String) As List(Of String)
        Using form As New CheckRevitPath.CheckPath(), boxes As New MessageBoxWatcher()
            form.Show()
            form.cmbbb.Text = version
            form.Button1.PerformClick()
            Return boxes.Texts
        End Using
    End Function

    <Test>
    Public Sub FindShowsTheInstallPathOfTheChosenVersion()
        Registry.SetValue(RevitKey, "InstallationLocation", "/opt/Autodesk/Revit 2020")
        Try
            Assert.That(ClickFind("Revit2020"), [Is].EqualTo({"/opt/Autodesk/Revit 2020"}))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Autodesk\Revit\2020")
        End Try
    End Sub

    <Test>
    Public Sub FindShowsNothingWhereRevitIsNotInstalled()
        Assert.That(ClickFind("Revit2019"), [Is].EqualTo({""}))
    End Sub

    <Test>
    Public Sub LaunchDoesNothingWhereRevitIsNotInstalled()
        Using form As New CheckRevitPath.CheckPath()
            form.Show()
            form.cmbbb.Text = "Revit2019"
            Assert.DoesNotThrow(Sub() form.Button2.PerformClick())
        End Using
    End Sub
End Class
