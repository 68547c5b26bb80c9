Imports NUnit.Framework
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 034's 清除报表数据 (DeleteDataCommand), behind its licence check (CheckDog refuses here): on an installation project
''' set up as 034's commands set it up (CommInit with the part's Init), the command asks first; No keeps the report
''' results, Yes empties the result tables and says so.
''' </summary>
<TestFixture>
Public Class ReportDataDeleteTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    <Test>
    Public Sub NoKeepsTheResultsAndYesEmptiesThem()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Clear")
        Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), New WeltaNia.Init()), [Is].True)
        Dim db = doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf")
        Try
            AzProjects.Execute(db, "insert into ins_compute_result (id, pid, floorfrom, floorto, cptclass, name, result) values (1, 1, 1, 1, '管道', 'DN50', '5')")
            Dim job = GetType(WeltaNia.DeleteDataCommand).GetMethod("DeleteReportData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Using box As New MessageBoxWatcher(DialogResult.No)
                Assert.That(job.Invoke(New WeltaNia.DeleteDataCommand(), Nothing), [Is].EqualTo(Result.Succeeded))
                Assert.That(box.Texts, [Is].EqualTo({"是否确定删除报表数据！"}))
            End Using
            Assert.That(CInt(AzProjects.Scalar(db, "select count(*) from ins_compute_result")), [Is].EqualTo(1))
            Using box As New MessageBoxWatcher(DialogResult.Yes)
                Assert.That(job.Invoke(New WeltaNia.DeleteDataCommand(), Nothing), [Is].EqualTo(Result.Succeeded))
                Assert.That(box.Texts, [Is].EqualTo({"是否确定删除报表数据！", "清除成功！"}))
            End Using
            Assert.That(CInt(AzProjects.Scalar(db, "select count(*) from ins_compute_result")), [Is].EqualTo(0))
        Finally
            CommInit.ProjecDBDispose(doc)
        End Try
    End Sub
End Class
