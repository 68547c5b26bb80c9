Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>S1 (DALVONO) 帮助 → 关于: the about box names the program and its version.</summary>
    <TestFixture>
    Public Class HelpTests

        <Test>
        Public Sub AboutShowsTheProgramsVersion()
            Using p As New DalvonoProject()
                Dim shown As String = Nothing
                Using t = DalvonoProject.Answer(Of DALVONO.AboutBox)(
                    Sub(f)
                        shown = f.LabelVersion.Text
                        f.Close()
                    End Sub)
                    p.Main.mnAbout.PerformClick()
                End Using
                Dim version As Version = GetType(DALVONO.MainForm).Assembly.GetName().Version
                Assert.That(shown, [Is].EqualTo("版本 " & version.ToString()))
            End Using
        End Sub
    End Class
End Namespace
