Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComPropertyLib
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 017's 施工段 (SetSectionProject, TJSetSectionProject, AZSetSectionProject; the commands have no licence check): the
''' window (SectionProJectFrm) that the command opens with its stage types lists the construction-stage types through its
''' event (SectionPro) in the order of their 顺序号, which it numbers afresh.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SectionProjectTests
    <Test>
    Public Sub SectionProject_StagesAreListedByOrderNumberAndRenumbered()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="8" name="施工段B" thickness="1" foundation="true"/>
                <FloorType id="9" name="施工段A" thickness="1" foundation="true"/>
                <FloorType id="10" name="XJB-120" thickness="120"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each t In {({8, "3"}), ({9, "1"})}
                            Dim e = doc.GetElement(New ElementId(CInt(t(0))))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("施工段", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "施工段", doc)
                            RevitDBOClass.SetPropertyValue(e, "顺序号", CStr(t(1)), doc)
                            ComponentFunctionLib.GeometryClass.SetSectionProMaterial(doc, e, e.Name)   ' as 新建 gives it
                        Next
                    End Sub)
        ' the project database, whose section_project_info the window offers as the stages' projects
        Dim dbFile = IO.Path.Combine(IO.Path.GetTempPath(), "sections-" & Guid.NewGuid().ToString("N") & ".sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        db.SqlParameters.Clear()
        Assert.That(db.ExecSQLPara("create table section_project_info (SectionName nvarchar(100))", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db
        Dim ui As New UIApplication(doc.Application)
        Dim form As New SectionProJectFrm
        form.init(doc)
        form.types.Add("土建")   ' as TJSetSectionProject offers it
        Using boxes As New MessageBoxWatcher()
            form.Show()   ' its Load raises the event that fills the list
            Try
                Assert.That(boxes.Texts, [Is].Empty)
                Assert.That(form.TypeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value), [Is].EqualTo({"施工段A", "施工段B"}))
            Finally
                form.Close()
                form.Dispose()
            End Try
        End Using
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        db.Dispose()
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(8)), "顺序号", doc), [Is].EqualTo("2"))
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(9)), "顺序号", doc), [Is].EqualTo("1"))
    End Sub
End Class
