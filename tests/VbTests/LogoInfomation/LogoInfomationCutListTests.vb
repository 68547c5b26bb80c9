Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's tag, label, cut-list and DWG-export jobs, with the rebar standard (钢筋比重) of 028 that
''' the cut list weighs its bars by.
''' The commands ask the rebar licence first (GJCheckDog): here the licence-server stand-in refuses, so they stop;
''' the jobs are run from behind that check, through the code the command runs once it has passed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationCutListTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <Level id="6" name="F2" elevation="3000"/>
            <TextNoteType id="21" name="3.5mm"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewPlan id="23" name="二层结构平面" level="6"/>
        </Model>

    <Test>
    Public Sub TagLabelAndCutListCommandsStopAtTheirLicenceCheck()
        Dim doc As Document = Open(Model)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim commands As IExternalCommand() = {
            New BeamlogoViewClass(), New ColumnslogoViewClass(), New WalllogoViewClass(), New FloorlogoViewClass(),
            New LogoRebarInfomationPClass1(), New LogoRebarInfomationPClass2(), New LogoRebarInfomationSelectClass(),
            New LogoDrawClass(), New TagPoleClass(), New TagPoleBathClass(), New TagWallClass(), New TagBathWallClass(),
            New TagBeamClass(), New TagBathBeamClass(), New TagFloorClass(), New TagBathFloorClass(), New TagotherClass(),
            New TagBathotherClass(), New ElementDimensionClass(), New ExportDwgClass(),
            New LogoRebarInfomationClass(), New TagBathCompoundClass(), New TagCompoundClass()}
        RefusedLicence.Run(Sub()
                               Using New MessageBoxWatcher()
                                   For Each cmd In commands
                                       Assert.That(cmd.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                                   Next
                               End Using
                           End Sub)
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements(), [Is].Empty)
    End Sub

    ''' <summary>导出DWG (ExportDwgFrm → PublicClass.ExportDWG, the host's DWG export): a sheet goes to
    ''' "&lt;sheet number&gt;&lt;sheet name&gt;.dwg" in the folder, with the detail lines and notes of the views on it, in
    ''' millimetres.</summary>
    <Test>
    Public Sub ExportDwgWritesTheSheetsLinesAndNotesInMillimetres()
        Dim doc As Document = Open(Model)
        Dim view = CType(doc.GetElement(New ElementId(22)), View)
        Change(doc, Sub()
                        doc.Create.NewDetailCurve(view, Line.CreateBound(New XYZ(0, 0, 0), New XYZ(6000 * Mm, 0, 0)))
                        TextNote.Create(doc, view.Id, New XYZ(3000 * Mm, 500 * Mm, 0), "KL1 300x600", New TextNoteOptions(New ElementId(21)))
                    End Sub)
        Dim sheet As ViewSheet
        Using New MessageBoxWatcher()
            sheet = DesinDrawing.CreateDraw(doc, New List(Of ElementId) From {view.Id}, "A1 公制")
        End Using
        Dim folder = Path.Combine(Path.GetTempPath(), "logo-dwg-" & Guid.NewGuid().ToString("N"))
        PublicClass.ExportDWG(doc, sheet.Id, "AutoCAD 2010", folder)
        Dim files = Directory.GetFiles(folder)
        Assert.That(files.Select(Function(f) Path.GetFileName(f)), [Is].EqualTo({sheet.SheetNumber & "一层结构平面.dwg"}))
        Dim pairs = File.ReadAllLines(files(0))
        Dim at = Array.IndexOf(pairs, "LINE")
        Assert.That(at, [Is].GreaterThan(0))
        Assert.That(pairs(at + 10), [Is].EqualTo("6000"), "the line's end X in mm")
        Assert.That(pairs, Has.Member("KL1 300x600"))
    End Sub

    ''' <summary>The cut list's lengths (下料长度): rounded to whole millimetres as set (四舍五入, 向上, 向下), then
    ''' snapped to the nearest step (half a step and more goes up), then shown in cm when set.</summary>
    <Test>
    Public Sub CutListLengthsAreRoundedSnappedAndConverted()
        Assert.That(PublicClass.GetLengthValue(1237.4, "四舍五入", "50毫米", "毫米单位"), [Is].EqualTo(1250))
        Assert.That(PublicClass.GetLengthValue(1224.6, "向下", "50毫米", "毫米单位"), [Is].EqualTo(1200))
        Assert.That(PublicClass.GetLengthValue(1225, "四舍五入", "50毫米", "毫米单位"), [Is].EqualTo(1250), "half a step goes up")
        Assert.That(PublicClass.GetLengthValue(1221.2, "向上", "10毫米", "厘米单位"), [Is].EqualTo(122))
        Assert.That(PublicClass.GetLengthValue(1221.5, "四舍五入", "1毫米", "毫米单位"), [Is].EqualTo(1222))
    End Sub

    ''' <summary>
    ''' The cut list's weights (单根重量, 合计重量): a row of the list (as PublicClass.GetReabrInfo makes it) weighs a
    ''' metre of its bar by the rebar standard - the system folder's GjConfig\钢筋比重.xml, with the project's value
    ''' (ins_cpt_item_rebar_proportion) over the default - in the group of its grade (L: 冷轧带肋); a diameter the
    ''' standard lacks weighs nothing.
    ''' </summary>
    <Test>
    Public Sub CutListRowsAreWeighedByTheProjectsRebarStandardForTheirGrade()
        Dim folder = Path.Combine(Path.GetTempPath(), "logo-gjbz-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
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
        Try
            Assert.That(db.ExecSQLPara("create table ins_cpt_item_rebar_proportion (id int, name nvarchar(50), value nvarchar(50), classify int)", True, ""), [Is].True)
            db.SqlParameters.Clear()
            db.SqlParameters.Add(1)
            db.SqlParameters.Add("20")
            db.SqlParameters.Add("2.47")
            db.SqlParameters.Add(1)
            Assert.That(db.ExecSQLPara("insert into ins_cpt_item_rebar_proportion values(?,?,?,?)", True, ""), [Is].True)
            Call New SqlDbOperating.InitClass().Init(db)
            RebarEngine.InitRebarEngine(New RebarSettingsTests.ProjectDocument(RebarEngine.ProjectFileInfo.Create(folder, Path.Combine(folder, "工程1.rvt"))))
            PublicClass.RebarTableStteingDic = New Dictionary(Of String, String)
            Dim grades As New Dictionary(Of String, String) From {{"HRB400", "C"}, {"CRB550", "L"}}
            Dim row = Function(type As String, length As Double) New RebarDataClass("", Nothing, "梁", "KL1", "1", type, Nothing, length, "10", CStr(length * 10), "", "", grades, 1, "KL1", New RebarData(), 1, "", "")
            Dim bar16 = row("16 HRB400", 2000)
            Assert.That({bar16.Dgzl, bar16.Hjzl}, [Is].EqualTo({3.16, 31.6}), "1.578 kg/m x 2 m, ten bars")
            Assert.That(row("20 HRB400", 1000).Dgzl, [Is].EqualTo(2.47), "the project's value over the file's")
            Assert.That(row("16 CRB550", 1000).Dgzl, [Is].EqualTo(1.6), "a cold-rolled ribbed bar weighs by its own group")
            Assert.That(row("25 HRB400", 1000).Hjzl, [Is].EqualTo(0), "no standard for the diameter")
        Finally
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
