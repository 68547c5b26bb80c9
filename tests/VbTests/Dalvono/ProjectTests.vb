Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>S1 (DALVONO) 工程: opening a project (FormBegin → ProjClass.OpenProj) and 工程设置 (FormProj).</summary>
    <TestFixture>
    Public Class ProjectTests

        <Test>
        Public Sub OpeningAProjectShowsItAndItsPapers()
            Using p As New DalvonoProject()
                Assert.That(DALVONO.PubProc.g_lastMainFile, [Is].EqualTo(p.ProjectFile))
                Assert.That(p.Main.ComboPaperType.Items.Cast(Of Object).Select(Function(o) CStr(o)),
                            [Is].EqualTo({"轴网", "柱网平面图", "结构平面图", "建筑平面图"}))
                Assert.That(p.Main.Text, Does.Contain("楼1"))
            End Using
        End Sub

        <Test>
        Public Sub ProjectSettingsOpenOnTheProjectsOwnData()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                p.Exec("update prj_project set name='楼1', createunit='甲', mode=1")
                Dim loaded As New List(Of String)
                Using t = DalvonoProject.Answer(Of DALVONO.FormProj)(
                    Sub(f)
                        ' 工程设置 opens on the project (FormProj's Load): its name and units, its floors and the
                        ' calculation mode (1: 定额)
                        loaded.Add(f.txtGCMC.Text)
                        loaded.Add(f.txtJSDW.Text)
                        loaded.Add(CStr(f.grdfloor.Rows(0).Cells(0).Value) & "/" & CStr(f.grdfloor.Rows(0).Cells(2).Value))
                        loaded.Add(f.grdPaper.Rows(0).Cells(0).Value & ":" & f.grdPaper.Rows(0).Cells(1).Value & "-" & f.grdPaper.Rows(0).Cells(2).Value)
                        loaded.Add(CStr(f.Radiode.Checked))
                        f.DialogResult = DialogResult.Cancel
                    End Sub)
                    p.Main.mniProjInfo.PerformClick()
                End Using
                Assert.That(loaded, [Is].EqualTo({"楼1", "甲", "1/3000", "1:1-1", "True"}))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub
    End Class
End Namespace
