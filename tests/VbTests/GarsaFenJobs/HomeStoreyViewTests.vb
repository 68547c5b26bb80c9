Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 楼层三维(家装) (JZLCSWClass, no licence check): its window (LCSWForm for 家装) lists the home-furnishing classes
''' that the project database names (pub_cpt_type's 电器/家具/… with their pub_cpt_class rows); with a storey ticked and
''' a class unticked, the storey's new 3D view hides what belongs to that class.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class HomeStoreyViewTests
    <Test>
    Public Sub HomeStoreyView_AnUntickedFurnishingClassIsHiddenInTheStoreysView()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewFamilyType id="26" name="三维视图" family="ThreeDimensional"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <Family id="9" name="家具" category="OST_Furniture"><Symbol id="10" name="沙发"/></Family>
                <FamilyInstance id="11" symbol="10" level="2" at="1000,1000,0"/>
                <FamilyInstance id="12" symbol="10" level="2" at="3000,1000,0"/>
            </Model>)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-props-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Properties>
                 <%= From c In {"沙发", "餐桌"}
                     Select <Params GUID=<%= Guid.NewGuid().ToString() %> NewGuid=<%= Guid.NewGuid().ToString() %> Name=<%= c %>>
                                <Param Name="构件类型" Value=<%= c %>/>
                            </Params> %>
             </Properties>.Save(file)
        RevitDBOClass.NewInitProPerties(doc, file)
        Change(doc, Sub()
                        For Each pair In {({11, "沙发"}), ({12, "餐桌"})}
                            Dim e = doc.GetElement(New ElementId(CInt(pair(0))))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity(CStr(pair(1)), doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", CStr(pair(1)), doc)
                        Next
                    End Sub)
        ' the project database's component classes
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "jzlcsw-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        For Each statement In {"create table pub_cpt_type (id int, cpttype nvarchar(50))", "create table pub_cpt_class (pid int, typename nvarchar(50))",
                               "insert into pub_cpt_type values (1, '墙')", "insert into pub_cpt_type values (2, '家具')",
                               "insert into pub_cpt_class values (1, '砼外墙')", "insert into pub_cpt_class values (2, '沙发')",
                               "insert into pub_cpt_class values (2, '餐桌')"}
            db.SqlParameters.Clear()
            Assert.That(db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        SqlDbOperating.SqlPublicModule.g_db = db
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Try
            Using boxes As New MessageBoxWatcher(), window As New ModalFormDriver(Of LCSWForm)(
                Sub(f)
                    Dim classes = f.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)()
                    Assert.That(classes.Select(Function(n) n.Text), [Is].EqualTo({"家具"}))
                    Assert.That(classes.Single().Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"沙发", "餐桌"}))
                    f.FloorList.SetItemChecked(0, True)
                    classes.Single().Nodes(0).Checked = False
                    f.Btn_OK.PerformClick()
                End Sub)
                Assert.That(New JZLCSWClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                If window.Failure IsNot Nothing Then Throw window.Failure
                Assert.That(window.Seen, [Is].True)
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
        End Try
        Dim view = TryCast(ui.ActiveUIDocument.ActiveView, View3D)
        Assert.That(view?.Name, [Is].EqualTo("F1三维视图"))
        Assert.That(doc.GetElement(New ElementId(11)).IsHidden(view), [Is].True)
        Assert.That(doc.GetElement(New ElementId(12)).IsHidden(view), [Is].False)
    End Sub
End Class
