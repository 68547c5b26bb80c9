Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitLibIxreVik

''' <summary>
''' 030 RevitDBOClass / DataSaveInDataStorage: the program's own properties, stored in the model's extensible storage.
''' </summary>
<TestFixture>
Public Class StoredPropertyTests
    <Test>
    Public Sub ProjectSettingsStayInTheSavedModel()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim props As String = PropertyFile("工匠数据集", "b1f2e3d4-0000-0000-0000-000000000001", "b1f2e3d4-0000-0000-0000-000000000002", "工程名称", "结构类型")
        RevitDBOClass.NewInitProPerties(doc, props)
        Change(doc, Sub() Call New DataSaveInDataStorage(doc).SetPropertyValue("工程名称", "一号楼"))
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-saved-" & Guid.NewGuid().ToString("N") & ".xml")
        doc.SaveAs(path)

        Dim reopened As Document = New Application("2019").OpenDocumentFile(path)
        RevitDBOClass.NewInitProPerties(reopened, props)
        Assert.That(New DataSaveInDataStorage(reopened).GetProperValue("工程名称"), [Is].EqualTo("一号楼"))
        Assert.That(New FilteredElementCollector(reopened).OfClass(GetType(DataStorage)).Count(Function(e) e.Name = "工匠数据集"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub OpeningMovesStoredValuesFromTheOldSchemaToTheNewOne()
        Const OldGuid As String = "c1f2e3d4-0000-0000-0000-000000000001"
        Const NewGuid As String = "c1f2e3d4-0000-0000-0000-000000000002"
        Dim doc As Document = Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0">
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="楼层编号">5</Item><Item field="数据集合" key="构件类型">标高</Item></Entity>
                </Level>
            </Model>)
        RevitDBOClass.NewInitProPerties(doc, PropertyFile("标高", OldGuid, NewGuid, "楼层编号", "构件类型"))
        Dim level As Element = doc.GetElement(New ElementId(2))
        Assert.That(RevitDBOClass.GetPropertyValue(level, "楼层编号", doc), [Is].EqualTo("5"))
        Assert.That(level.GetEntitySchemaGuids(), [Is].EqualTo({New Guid(NewGuid)}))
        Assert.That(Schema.Lookup(New Guid(OldGuid)), [Is].Null)
    End Sub
End Class
