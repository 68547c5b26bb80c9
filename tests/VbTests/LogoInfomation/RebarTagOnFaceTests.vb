Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068's 钢筋标记 (CreateRebarTagClass, no licence check): the user picks a face of a member, and the bars of the
''' active view that lie within 75 mm of that face (by their driving curves) are tagged as one group with the rebar tag
''' type, the tag's leader freed and its head put off the face, outside the member; the next pick is cancelled and the
''' command ends. The tag settings are kept in the project database (Prj_TagInformation), as the add-in opens it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RebarTagOnFaceTests
    Private _folder As String
    Private _db As SqlDB.DbClass

    <TearDown>
    Public Sub CloseProject()
        FuncIxreVik.PubModule.doc = Nothing
        SqlDbOperating.SqlPublicModule.g_db = Nothing
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing
        If _folder IsNot Nothing Then Directory.Delete(_folder, True)
        _folder = Nothing
    End Sub

    ''' <summary>Four bars along the wall at y, from z = 100 up at 100 (inside a transaction).</summary>
    Private Shared Function Bars(doc As Document, y As Double) As Rebar
        Dim bar As Rebar = Nothing
        Change(doc, Sub()
                        bar = Rebar.CreateFromCurves(doc, RebarStyle.Standard, RebarBarType.Create(doc), Nothing, Nothing,
                            doc.GetElement(New ElementId(5)), XYZ.BasisZ, New List(Of Curve) From {Line.CreateBound(New XYZ(500 * Mm, y * Mm, 100 * Mm), New XYZ(5500 * Mm, y * Mm, 100 * Mm))},
                            RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
                        bar.SetLayoutAsNumberWithSpacing(4, 100 * Mm, True, True, True)
                    End Sub)
        Return bar
    End Function

    <Test>
    Public Sub RebarTag_TheBarsOnThePickedFaceAreTaggedOffThatFace()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="22" name="一层结构平面" level="2"/>
                <Family id="30" name="钢筋标记1" category="OST_StructuralFramingTags"><Symbol id="31" name="数量类型和编号"/></Family>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
            </Model>)
        _folder = Path.Combine(Path.GetTempPath(), "logo-rtag-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Dim dbFile = Path.Combine(_folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        _db = New SqlDB.DbClass()
        _db.DbLogin(dbFile, "")
        Assert.That(_db.ExecSQLPara("create table Prj_TagInformation (prjname nvarchar(50), prjvalue nvarchar(50))", True, ""), [Is].True)
        Call New SqlDbOperating.InitClass().Init(_db)
        FuncIxreVik.PubModule.doc = doc
        ' the wall's faces are at y = -100 and 100: one set of bars 30 from the +Y face, one 30 from the -Y face
        Dim near = Bars(doc, 70)
        Dim far = Bars(doc, -70)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ' the user clicks the wall's +Y face, then presses Esc
        ui.ActiveUIDocument.Selection.QueueClicks({New ElementId(5)}, {New XYZ(3000 * Mm, 100 * Mm, 1500 * Mm)})
        Using watcher As New MessageBoxWatcher()
            Assert.That(New CreateRebarTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Dim tag = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Single()
        Assert.That({tag.TaggedLocalElementId, tag.GetTypeId()}, [Is].EqualTo({near.Id, New ElementId(31)}))
        Assert.That(tag.LeaderEndCondition, [Is].EqualTo(LeaderEndCondition.Free))
        ' off the +Y face, outside the wall
        Assert.That(tag.TagHeadPosition.Y, [Is].GreaterThan(100 * Mm))
        Assert.That({near.LookupParameter("标记").AsString(), far.LookupParameter("标记").AsString()}, [Is].EqualTo({"4", ""}))
    End Sub
End Class
