Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's project settings (工程设置: ExportInstalClass → ExportInstalFrm) with its 钢筋比重 page
''' (StellProportionFrm): the page shows the project's rebar standard by group, and 确定 writes the standard, as
''' edited, back to the project (ins_cpt_item_rebar_proportion).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationSettingsTests
    <Test>
    Public Sub TheSettingsWindowWritesTheEditedRebarStandardBack()
        Dim folder = Path.Combine(Path.GetTempPath(), "logo-settings-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(folder, "GjConfig"))
        File.WriteAllText(Path.Combine(folder, "GjConfig", "钢筋比重.xml"),
            <root><criterion>
                      <Params Classify="1" Caption="普通钢筋"><Param Name="16" default="1.578"/><Param Name="20" default="2.466"/></Params>
                      <Params Classify="2" Caption="冷轧带肋"><Param Name="16" default="1.600"/></Params>
                  </criterion></root>.ToString())
        Dim dbFile = Path.Combine(folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <TextNoteType id="21" name="3.5mm"/>
                <Family id="30" name="A1 公制" category="OST_TitleBlocks"><Symbol id="31" name="A1 公制"/></Family>
            </Model>)
        Try
            ' the program's property classes, as the add-in reads them at start: the window files its settings under 出图设置
            RevitModels.ShippedPropertyClasses(doc)
            Assert.That(db.ExecSQLPara("create table ins_cpt_item_rebar_proportion (id int, name nvarchar(50), value nvarchar(50), classify int)", True, ""), [Is].True)
            Assert.That(db.ExecSQLPara("create table Prj_TagInformation (PrjName nvarchar(50), prjvalue nvarchar(50))", True, ""), [Is].True)
            Call New SqlDbOperating.InitClass().Init(db)
            RebarEngine.InitRebarEngine(New RebarSettingsTests.ProjectDocument(RebarEngine.ProjectFileInfo.Create(folder, Path.Combine(folder, "工程1.rvt"))))

            Dim shown As List(Of String) = Nothing
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim frm = OpenFormsNow().OfType(Of ExportInstalFrm)().FirstOrDefault()
                                       ' (the messages of its loading, answered by the watcher, come first)
                                       If frm Is Nothing OrElse Not frm.Visible OrElse OpenFormsNow().Any(Function(f) f.GetType().Name = "MessageBoxForm") Then Return
                                       timer.Stop()
                                       Dim groups = CType(frm.sp.Controls.Find("ListClassify", True).Single(), ListBox)
                                       shown = groups.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToList()
                                       frm.sp.DataTableDic("1").Select("zj = '20'").Single()("bz") = "2.47"
                                       CType(frm.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
                                   End Sub
            timer.Start()
            Using New MessageBoxWatcher()
                Assert.That(New ExportInstalClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            End Using
            timer.Dispose()

            Assert.That(shown, [Is].EqualTo({"1", "2"}))
            Dim ds As DataSet = Nothing
            db.SqlParameters.Clear()
            Assert.That(db.QueryInterfacePara("select name, value, classify from ins_cpt_item_rebar_proportion", ds, ""), [Is].True)
            Dim rows = ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("classify").ToString() & ":" & r("name").ToString() & "=" & r("value").ToString())
            Assert.That(rows, [Is].EquivalentTo({"1:16=1.578", "1:20=2.47", "2:16=1.600"}))
        Finally
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
