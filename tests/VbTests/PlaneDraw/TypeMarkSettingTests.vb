Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's DrawStteingClass (名称设置; not in the ribbon's TabConfiguration.xml): the window lists the column types with
''' the marks the drawings write (类型标记, or the type's name where it has none); "(*)" replaces what stands in brackets
''' in every column's mark, and the marks are written to the types.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class TypeMarkSettingTests
    <TearDown>
    Public Sub DropDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
    End Sub

    <Test>
    Public Sub BracketRule_RewritesTheMarksOfAllColumnTypes()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "plot-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_class_select (isSimplifyBeam int)", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db

        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                           <Family id="30" name="混凝土柱" category="OST_StructuralColumns">
                               <Symbol id="31" name="KZ1(500x500)">
                                   <Param name="族名称" type="Text" value="混凝土柱"/><Param name="类型标记" type="Text" value="KZ1(A)"/>
                               </Symbol>
                               <Symbol id="32" name="KZ2(600x600)">
                                   <Param name="族名称" type="Text" value="混凝土柱"/><Param name="类型标记" type="Text" value=""/>
                               </Symbol>
                           </Family>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim types = {doc.GetElement(New ElementId(31)), doc.GetElement(New ElementId(32))}
        Change(doc, Sub()
                        For Each t In types
                            RevitDBOClass.AddProperty(t, RevitDBOClass.GetEntity("框架柱", doc))
                            RevitDBOClass.SetPropertyValue(t, "构件类型", "框架柱", doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New DrawStteingClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of PlotSettingFrm)().Single()
        Try
            CType(window.Controls.Find("BeforeModify", True).Single(), TextBox).Text = "（*）"
            CType(window.Controls.Find("AfterModify", True).Single(), TextBox).Text = "B"
            CType(window.Controls.Find("ApplyOk", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
        Finally
            window.Close()
        End Try

        ' a type without a mark shows, and so gets, its name: its brackets are rewritten too
        Assert.That(types.Select(Function(t) t.GetParameters("类型标记")(0).AsString()), [Is].EqualTo({"KZ1(B)", "KZ2(B)"}))
    End Sub
End Class
