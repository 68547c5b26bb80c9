Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's FlatCreateDrawing (生成图纸; not in the ribbon's TabConfiguration.xml): in the sheet window a new sheet is
''' described (新建: name, number, title block, direction, and the views picked in the view tree) and made in the model on
''' 确定, with its title block and the views in viewports; the sheet's number and major are kept in the database.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SheetCreationTests
    Private _folder As String

    <SetUp>
    Public Sub CreateDatabase()
        _folder = IO.Path.Combine(IO.Path.GetTempPath(), "sheets-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(_folder)
        Dim dbFile = IO.Path.Combine(_folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_class_viewMajor (sheetID nvarchar(50), major nvarchar(50), orderId int)", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db
    End Sub

    <TearDown>
    Public Sub DropDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        FuncIxreVik.PubModule.doc = Nothing
    End Sub

    <Test>
    Public Sub NewSheet_IsMadeWithItsTitleBlockAndThePickedView()
        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                           <ViewFamilyType id="25" name="建筑平面图" family="FloorPlan"/>
                           <ViewPlan id="22" name="一层平面" level="2" type="25"/>
                       </Model>)
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)
        Assert.That(New FlatCreateDrawing().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        ' the model has no title block: the command loads the four the add-in ships
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Family)).Select(Function(f) f.Name), [Is].EquivalentTo({"A0 公制", "A1 公制", "A2 公制", "A3 公制"}))
        Dim window = OpenFormsNow().OfType(Of CreateSheet)().Single()
        Try
            Using pick As New ModalFormDriver(Of AddView)(
                    Sub(f)
                        Dim tree = CType(f.Controls.Find("AddTreelist", True).Single(), TreeList)
                        tree.GetNodeList().Single(Function(n) Equals(n.Tag, New ElementId(22))).Checked = True
                        CType(f.Controls.Find("Confirm_Bat", True).Single(), Button).PerformClick()
                    End Sub),
                  describe As New ModalFormDriver(Of NewFrm)(
                    Sub(f)
                        CType(f.Controls.Find("Sheetname_New", True).Single(), TextEdit).Text = "一层建筑平面图"
                        CType(f.Controls.Find("Direc_New", True).Single(), ComboBoxEdit).Text = "横向"
                        Dim views = CType(f.Controls.Find("View_New", True).Single(), ButtonEdit)
                        views.PerformClick(views.Properties.Buttons(0))
                        CType(f.Controls.Find("Ok_New", True).Single(), Button).PerformClick()
                    End Sub)
                CType(window.Controls.Find("BtnNew", True).Single(), Button).PerformClick()
                If pick.Failure IsNot Nothing Then Throw pick.Failure
                If describe.Failure IsNot Nothing Then Throw describe.Failure
                Assert.That(pick.Seen AndAlso describe.Seen, [Is].True)
            End Using
            Using boxes As New MessageBoxWatcher()
                CType(window.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
                Assert.That(boxes.Texts, Has.Member("生成成功"))
            End Using
        Finally
            window.Close()
        End Try

        Dim sheet = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().Single()
        Assert.That(sheet.Name, [Is].EqualTo("一层建筑平面图"))
        Assert.That(sheet.GetAllPlacedViews(), [Is].EqualTo({New ElementId(22)}))
        Dim titleBlock = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single()
        Assert.That(titleBlock.Symbol.Name, [Is].EqualTo("A0 公制"))
        Assert.That(titleBlock.OwnerViewId, [Is].EqualTo(sheet.Id))
        Dim rows As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara("select * from pub_cpt_class_viewMajor", rows, Nothing)
        Assert.That(rows.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("sheetID"))), [Is].EqualTo({sheet.SheetNumber}))
    End Sub
End Class
