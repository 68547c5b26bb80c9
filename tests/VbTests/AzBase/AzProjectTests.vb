Imports System.IO
Imports NUnit.Framework
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D

''' <summary>
''' The installation project of a model (067 CommInit, 049 ProjectDocument3D and its database): opening a model gives
''' it a project database beside it, made from the add-in's template and upgraded to the current version, and the
''' project document that the installation commands work on; the document is kept in that database.
''' </summary>
<TestFixture>
Public Class AzProjectTests
    Private Shared Function SmallModel() As XElement
        Return <Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>
    End Function

    Private Shared Function ProjectDatabase(doc As Autodesk.Revit.DB.Document) As String
        Return Path.ChangeExtension(doc.PathName.Replace("\", "/"), ".sdf")
    End Function

    <Test>
    Public Sub OpeningAModelMakesItsProjectDatabaseFromTheTemplateAndUpgradesIt()
        AzProjects.UseShippedFiles()
        ' a model file as the example host opens one (README), which is not named .rvt
        Dim doc = AzProjects.OpenModel(SmallModel(), "Tower", ".xml")
        Using box As New MessageBoxWatcher()
            CommInit.InitProperty(doc)
            Assert.That(CommInit.ProjectDocment3DManager, [Is].Not.Null)
            Assert.That(box.Texts, [Is].Empty)
        End Using

        ' "Tower.xml" gets "Tower.sdf" beside it, upgraded step by step to the last version; the template stays as it was
        Dim file = ProjectDatabase(doc)
        Assert.That(IO.File.Exists(file), [Is].True)
        Assert.That(AzProjects.Scalar(file, "select Version from Proj_DataBase"), [Is].EqualTo("2.1.6.3"))
        Assert.That(AzProjects.TableNames(file), Has.Member("QD_XM").And.Member("Proj_Property").And.Member("ins_report_characterState"))
        Assert.That(AzProjects.Scalar(Path.Combine(AzProjects.AddInFolder, "Data", "Default", "MainDB.sdf"), "select Version from Proj_DataBase"),
                    [Is].EqualTo("1.0.0.1"))
        ' the last step (2.1.6.3) gave the report-character table its IsRevit column
        Assert.That(CLng(AzProjects.Scalar(file, "select count(*) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME='ins_userdefine_report_character' and COLUMN_NAME='IsRevit'")),
                    [Is].EqualTo(1))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub TheProjectDocumentIsSavedInTheProjectDatabaseAndReadBackOnTheNextOpen()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(SmallModel(), "Plant")
        CommInit.InitProperty(doc)
        Dim first = CommInit.ProjectDocment3DManager
        Dim building = first.AddSingleProject("1#楼")
        building.AddKindProject("给排水", AzSpecialityCategory.水暖工程)
        building.AddKindProject("电气", AzSpecialityCategory.电气工程)
        building.CalcDigit = 3

        ' closing the model saves the document into the database and closes it; opening again reads it back
        CommInit.ProjecDBDispose(doc)
        CommInit.InitProperty(doc)
        Dim again = CommInit.ProjectDocment3DManager
        Assert.That(again, [Is].Not.SameAs(first))
        Dim building2 = again.SingleProjectItem.Single(Function(s) s.Name = "1#楼")
        Assert.That(building2.CalcDigit, [Is].EqualTo(3))
        Assert.That(building2.KindProjectItem.Select(Function(k) k.Name & ":" & k.SpecialityCategory.ToString()),
                    [Is].EqualTo({"给排水:水暖工程", "电气:电气工程"}))
        Assert.That(building2.KindProjectItem(0), [Is].InstanceOf(Of RaldaZa.AzCommon3D.AzData.PlumbingKindProject))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub ClosingTheCurrentModelLeavesAnotherOpenModelCurrent()
        AzProjects.UseShippedFiles()
        Dim first = AzProjects.OpenModel(SmallModel(), "Left")
        Dim second = AzProjects.OpenModel(SmallModel(), "Right")
        CommInit.InitProperty(first)
        CommInit.InitProperty(second)
        ' the closed model's entry and its database are gone; the context is one of a model still open
        CommInit.ProjecDBDispose(second)
        Assert.That(CommInit.IsExistShared, [Is].True)
        Assert.That(CommInit.CurrDocument, [Is].Not.SameAs(second))
        CommInit.ProjecDBDispose(first)
    End Sub

    <Test>
    Public Sub AFailedUpgradeStepStopsTheChainAtTheLastVersionReached()
        ' a 1.0.0.0 database lacks the single-calculation table that step 1.0.0.1 alters
        Dim file As String = Path.Combine(Path.GetTempPath(), "az-db-" & Guid.NewGuid().ToString("N") & ".sdf")
        AzProjects.WriteDatabase(file, "1.0.0.0")
        Dim db As New SdfDB()
        Assert.That(db.Open(file, "<PROJECT_DB_PASSWORD>"), [Is].True)
        Using box As New MessageBoxWatcher()
            Dim updater As New ProjDBVersionUpdate(db, db)
            updater.CheckUpdate()
            Assert.That(updater.GetVersion(), [Is].EqualTo(New Version("1.0.0.0")))
            Assert.That(box.Texts, [Is].EqualTo({"升级单构件计算表失败"}))
        End Using
        Assert.That(db.IsTableName("Proj_Calc_Template"), [Is].False, "the steps after the failed one did not run")

        ' with the table in place the same call goes through every step
        db.ExecuteNonQuerySQL("create table Az_Calc_SingleCpt (ID int, CptName nvarchar(100), Formula nvarchar(1000))", True)
        Using box As New MessageBoxWatcher()
            Dim updater As New ProjDBVersionUpdate(db, db)
            updater.CheckUpdate()
            Assert.That(updater.GetVersion(), [Is].EqualTo(New Version("2.1.6.3")))
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(db.IsTableName("Proj_Calc_Template"), [Is].True)
        db.Dispose()
    End Sub

    ''' <summary>A project database upgraded to the last version, open.</summary>
    Private Shared Function UpgradedDatabase() As SdfDB
        Dim file As String = Path.Combine(Path.GetTempPath(), "az-db-" & Guid.NewGuid().ToString("N") & ".sdf")
        AzProjects.WriteDatabase(file, "1.0.0.0")
        AzProjects.Execute(file, "create table Az_Calc_SingleCpt (ID int, CptName nvarchar(100), Formula nvarchar(1000))")
        Dim db As New SdfDB()
        Assert.That(db.Open(file, "<PROJECT_DB_PASSWORD>"), [Is].True)
        Using box As New MessageBoxWatcher()
            Call New ProjDBVersionUpdate(db, db).CheckUpdate()
        End Using
        Return db
    End Function

    <Test>
    Public Sub RestoringOneComponentsRulesKeepsTheDescriptionsOfOtherBills()
        Dim db = UpgradedDatabase()
        ' the project holds no bill rows yet, but two descriptions of another bill
        db.ExecuteNonQuerySQL("insert into Proj_Calc_QD_CalcDescription (ID,PID,fx_No,Nr,orderId) values (1,0,'030802001','按设计图示数量计算',1)", True)
        db.ExecuteNonQuerySQL("insert into Proj_Calc_QD_CalcDescription (ID,PID,fx_No,Nr,orderId) values (2,0,'030802001','扣除阀门所占长度',2)", True)
        ' the system database's rules of the province: one rule of the component, its bill and the bill's description
        Dim sysFile As String = Path.Combine(Path.GetTempPath(), "az-sys-" & Guid.NewGuid().ToString("N") & ".sdf")
        AzProjects.WriteDatabase(sysFile, "1.0.0.0")
        AzProjects.Execute(sysFile,
            "create table Province_List (Name nvarchar(20), Abbreviation nvarchar(10))",
            "insert into Province_List values ('福建','FJ')",
            "create table Rule_FJ_Proj_Calc_Template (ID int primary key, PID int, SpecialtyName nvarchar(10), Name nvarchar(500), RuleValue ntext, orderId int)",
            "create table Rule_FJ_Proj_Template_Detail (calc_template_Id int, Classid int, ID int primary key, PID nvarchar(50), qd_no nvarchar(50), qd_name nvarchar(500), qd_dw nvarchar(50), countitem nvarchar(50), property nvarchar(10), addstr nvarchar(100), calcrule nvarchar(100), express nvarchar(50), fbName nvarchar(200))",
            "create table Rule_FJ_Proj_Calc_QD_XMT (ID int primary key identity, PID int, fx_No nvarchar(50), tz_Na nvarchar(100), tz_Nr nvarchar(300), orderId int, islook int default(0))",
            "create table Rule_FJ_Proj_Calc_QD_CalcDescription (ID int primary key, PID int, fx_No nvarchar(50), Nr nvarchar(300), orderId int)",
            "insert into Rule_FJ_Proj_Calc_Template values (1,3,'给排水','管道','',1)",
            "insert into Rule_FJ_Proj_Template_Detail values (1,0,1,'0','030801001','镀锌钢管','m','长度','','','','','给排水')",
            "insert into Rule_FJ_Proj_Calc_QD_CalcDescription values (1,0,'030801001','按设计图示管道中心线以长度计算',1)")
        Dim sysDb As New SdfDB()
        Assert.That(sysDb.Open(sysFile, "<PROJECT_DB_PASSWORD>"), [Is].True)

        Dim project As New ProjDBOperation(db)
        Assert.That(project.ImputCalcRuleSysDbByDb(sysDb, "福建", "给排水", "3"), [Is].True)
        Assert.That(project.GetAllProj_Calc_QD_CalcDescriptionList().Select(Function(d) d.ID & ":" & d.fx_No),
                    [Is].EquivalentTo({"1:030802001", "2:030802001", "3:030801001"}))
        sysDb.Dispose()
        db.Dispose()
    End Sub

    <Test>
    Public Sub ANewHandCalculationComponentKeepsItsOwnIdAndParent()
        Dim db = UpgradedDatabase()
        ' the table numbers its rows, as the insert names no id
        db.ExecuteNonQuerySQL("create table Az_Node_HandComputation_Speciality (ID int identity(1,1) primary key, ParentId int, Speciality nvarchar(50), TypeName nvarchar(50), CptName nvarchar(50), HashID int)", True)
        Dim project As New ProjDBOperation(db)
        Dim first As New Model.HandComputation_Speciality With {.ParentId = 5, .Speciality = "给排水", .TypeName = "管道", .CptName = "镀锌钢管", .HashID = 11}
        project.AddCptNameAz_Node_HandComputation_Speciality(first)
        ' the same names under another parent
        Dim second As New Model.HandComputation_Speciality With {.ParentId = 8, .Speciality = "给排水", .TypeName = "管道", .CptName = "镀锌钢管", .HashID = 12}
        project.AddCptNameAz_Node_HandComputation_Speciality(second)
        Assert.That(first.ID, [Is].EqualTo(1))
        Assert.That(second.ID, [Is].EqualTo(2))
        Assert.That(second.ParentId, [Is].EqualTo(8))
        db.Dispose()
    End Sub
End Class
