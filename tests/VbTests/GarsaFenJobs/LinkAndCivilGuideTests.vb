Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 链接管理 (ManagingLinkClass) and 土建导航 (TJProcess), neither with a licence check: the first posts
''' the host's link management; the second shows the civil workflow guide, seven steps that 下一步 walks through,
''' marking each step's thumbnail, until the last.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LinkAndCivilGuideTests
    Private Shared Function NewSession() As UIApplication
        Return New UIApplication(Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>).Application)
    End Function

    <Test>
    Public Sub ManagingLink_PostsTheHostsLinkManagement()
        Dim ui = NewSession()
        Assert.That(New ManagingLinkClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(ui.PostedCommands.Select(Function(c) c.Id), [Is].EqualTo({RevitCommandId.LookupPostableCommandId(PostableCommand.ManageLinks).Id}))
    End Sub

    <Test>
    Public Sub TJProcess_WalksTheSevenStepsOfTheCivilGuide()
        Dim ui = NewSession()
        Dim steps As New List(Of String)
        Using driver As New ModalFormDriver(Of ProcessForm)(
            Sub(form)
                Dim [next] = CType(form.Controls.Find("Button2", True).Single(), Button)
                Dim marked = Function() String.Join(",", form.Controls.Find("PictureBox1", True).Single().Controls.OfType(Of PictureBox)().
                                                          Where(Function(p) p.BackColor = System.Drawing.Color.DeepSkyBlue).Select(Function(p) p.Name))
                steps.Add(form.Text & ":" & ProcessForm.ImgNum & ":" & marked())
                While [next].Enabled
                    [next].PerformClick()
                    steps.Add(ProcessForm.ImgNum & ":" & marked())
                End While
            End Sub)
            Assert.That(New TJProcess().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            If driver.Failure IsNot Nothing Then Throw driver.Failure
            Assert.That(driver.Seen)
        End Using
        Assert.That(steps, [Is].EqualTo({"土建导航:0:PictureBox9", "1:PictureBox10", "2:PictureBox11", "3:PictureBox12",
                                         "4:PictureBox13", "5:PictureBox14", "6:PictureBox15"}))
    End Sub
End Class
