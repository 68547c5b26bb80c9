Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework

''' <summary>
''' 015's 关于 (About; no licence check): the about box (HelpBox) opens from its command, with its picture (a blank
''' placeholder), the release date that it reads beside the add-in (publishdate.ini) and the version of the add-in's
''' project template (data\default\MainDB.cxt). The test folder drops the add-in's data folder (VbTests.vbproj), so the
''' template is put back from the add-in's own output for this test.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AboutTests
    <Test>
    Public Sub About_TheAboutBoxOpensWithItsPictureAndReleaseDate()
        Dim here = Path.GetDirectoryName(GetType(HelpBox).Assembly.Location)
        Dim made = Not Directory.GetDirectories(here).Any(Function(d) Path.GetFileName(d) = "data")
        Dim template = Path.Combine(here, "data", "default", "MainDB.cxt")
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(template))
            File.Copy(Path.Combine(here, "..", "..", "..", "..", "..", "038_UIClassIxrevik", "src", "bin", "Debug", "net48", "data", "default", "MainDB.cxt"), template, True)
            Using window As New ModalFormDriver(Of HelpBox)(
                Sub(f)
                    Assert.That(f.PictureBox1.Image, [Is].Not.Null)
                    Assert.That(f.LabeDate.Text, Does.StartWith("发布日期："))
                    Assert.That(f.labelCxtVersion.Text, Does.StartWith("数据库版本 "))
                End Sub), boxes As New MessageBoxWatcher()
                Assert.That(New About().Execute(Nothing, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                If window.Failure IsNot Nothing Then Throw window.Failure
                Assert.That(window.Seen)
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            ' the data folder stays as it was (beside Data, which the installation tests use)
            If made Then Directory.Delete(Path.Combine(here, "data"), True) Else File.Delete(template)
        End Try
    End Sub
End Class
