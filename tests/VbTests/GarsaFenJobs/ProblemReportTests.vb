Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 问题反馈 (UserProbClass; no licence check): the command opens the problem-report window (UserProbLib.Form1)
''' beside the host, modeless; 发送 with nothing written asks for the problem first, and 关闭 closes the window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ProblemReportTests
    <Test>
    Public Sub ProblemReport_TheCommandOpensTheReportWindowWhichAsksForTheProblemBeforeSending()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim ui As New UIApplication(doc.Application)
        Using boxes As New MessageBoxWatcher()
            Assert.That(New UserProbClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
            Dim form = OpenFormsNow().OfType(Of UserProbLib.Form1)().Single()
            Try
                Assert.That(form.Visible And Not form.Modal, [Is].True)
                form.btnSend.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"请填写您遇到的问题。"}))
                form.btnClose.PerformClick()
                Assert.That(OpenFormsNow().OfType(Of UserProbLib.Form1)(), [Is].Empty)
            Finally
                form.Dispose()
            End Try
        End Using
    End Sub
End Class
