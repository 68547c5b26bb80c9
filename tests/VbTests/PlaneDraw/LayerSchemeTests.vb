Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's PlaneDrawClass (图层管理): the window starts from the default scheme of PropertyConfig\PlotComponentColor.xml
''' (no scheme is stored yet); 应用到视图 applies the scheme to the picked views: each component class of the view's
''' drawing type gets the file's line colour as its override in that view.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LayerSchemeTests
    <TearDown>
    Public Sub DropDatabase()
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        FuncIxreVik.PubModule.doc = Nothing
    End Sub

    <Test>
    Public Sub DefaultScheme_OverridesTheLinesOfTheColumnsInAColumnWallPlan()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "layers-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_class_stteing (className nvarchar(50), fillingcolor nvarchar(50), fillingimg nvarchar(50), lineColor nvarchar(50), lineClass nvarchar(50), remark nvarchar(50), sheetType nvarchar(50), projectName nvarchar(50), isSelect int)", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db

        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                           <Level id="3" name="F2" elevation="3000"/>
                           <ViewFamilyType id="25" name="柱墙图" family="StructuralPlan"/>
                           <ViewPlan id="22" name="一层柱墙图" level="2" type="25"/>
                           <Family id="30" name="混凝土柱" category="OST_StructuralColumns"><Symbol id="31" name="KZ1"/></Family>
                           <Column id="41" symbol="31" at="0,0,0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                       </Model>)
        FuncIxreVik.PubModule.doc = doc
        ShippedPropertyClasses(doc)
        Dim column = doc.GetElement(New ElementId(41))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(column, RevitDBOClass.GetEntity("框架柱", doc))
                        RevitDBOClass.SetPropertyValue(column, "构件类型", "框架柱", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New PlaneDrawClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of CompSet)().Single()
        Try
            Using boxes As New MessageBoxWatcher(),
                  pick As New ModalFormDriver(Of ApplyToView)(
                    Sub(f)
                        Dim tree = CType(f.Controls.Find("Sheeted", True).Single(), TreeList)
                        tree.GetNodeList().First(Function(n) Equals(n.Tag, New ElementId(22))).Checked = True
                        CType(f.Controls.Find("Confirm_apply", True).Single(), Button).PerformClick()
                    End Sub)
                CType(window.Controls.Find("ApplyToView", True).Single(), Button).PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            window.Close()
        End Try

        Dim view = CType(doc.GetElement(New ElementId(22)), View)
        Dim lines = view.GetElementOverrides(column.Id).ProjectionLineColor
        Assert.That({lines.IsValid, lines.Red, lines.Green, lines.Blue}, [Is].EqualTo({True, 0, 0, 0}))
    End Sub

    ''' <summary>恢复默认 gives back the file's line style of a row edited while the view filter shows the plan drawings,
    ''' also after a second edit that follows a first restore.</summary>
    <Test>
    Public Sub RestoreDefaults_AfterEditsUnderThePlanFilter_GivesBackTheDefaultLineStyle()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "layers-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Assert.That(db.ExecSQLPara("create table pub_cpt_class_stteing (className nvarchar(50), fillingcolor nvarchar(50), fillingimg nvarchar(50), lineColor nvarchar(50), lineClass nvarchar(50), remark nvarchar(50), sheetType nvarchar(50), projectName nvarchar(50), isSelect int)", True, ""), [Is].True)
        SqlDbOperating.SqlPublicModule.g_db = db
        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                       </Model>)
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New PlaneDrawClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of CompSet)().Single()
        Try
            Dim filter = CType(window.Controls.Find("ViewFilter", True).Single(), ComboBox)
            Dim grid = CType(CType(window.Controls.Find("PicHost", True).Single(), DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            filter.SelectedItem = "平面图"
            Dim row = CType(grid.GetRow(0), newPicNameClass)
            Dim name = row.StyleName, sheet = row.StylePic, lineStyle = row.LineStyle
            For pass = 1 To 2
                filter.SelectedItem = "全部"
                filter.SelectedItem = "平面图"
                grid.SetRowCellValue(0, "LineStyle", "edited")
                CType(window.Controls.Find("Recover", True).Single(), Button).PerformClick()
                Dim restored = CType(grid.DataSource, List(Of newPicNameClass)).Single(Function(x) x.StyleName = name AndAlso x.StylePic = sheet)
                Assert.That(restored.LineStyle, [Is].EqualTo(lineStyle), "restore " & pass)
            Next
        Finally
            window.Close()
        End Try
    End Sub
End Class
