Imports NUnit.Framework
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 041's 断开数据库 (ClearDataConnectionClass): the command sets up the installation project of the model, then
''' saves the project document into the project database and lets the database go. It has no licence check.
''' </summary>
<TestFixture>
Public Class AzInstallJobTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    <Test>
    Public Sub DisconnectSavesTheProjectDocumentThatTheNextCommandReadsBack()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Disconnect")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        ' a setting held in the open project's document, not yet in the database
        CommInit.ProjectDocment3DManager.PropertyNameSetting("管道") = "[材质]"
        Dim file As String = doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf")
        Assert.That(AzProjects.Scalar(file, "select count(*) from Proj_FileStorage where FileName = 'ProjectDocumentXml'"), [Is].EqualTo(0))

        Using box As New MessageBoxWatcher()
            Assert.That(New AZAllExecuteCommand.ClearDataConnectionClass().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Assert.That(box.Texts, [Is].EqualTo({"清理数据连接成功"}))
        End Using
        ' the document went into the database on the way out
        Assert.That(AzProjects.Scalar(file, "select count(*) from Proj_FileStorage where FileName = 'ProjectDocumentXml'"), [Is].EqualTo(1))

        ' the next command opens the project again and finds the setting
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        Assert.That(CommInit.ProjectDocment3DManager.PropertyNameSetting("管道"), [Is].EqualTo("[材质]"))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
