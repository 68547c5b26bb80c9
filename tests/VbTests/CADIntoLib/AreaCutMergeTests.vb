Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 分割区域 (069 LaneCut, opened by LaneCutCmd) and 合并区域 (069 AreaMerge, opened by AreaMergeCmd), once their
    ''' licence check (AZRevitInit) has passed: the picked filled regions are cut into pieces of the length (Y) and
    ''' width (X) typed, or merged per type into one region on their joint outline; the picked regions are deleted.
    ''' Both work on the regions' outlines in the drawing that the add-in's start gives the overlay calls.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class AreaCutMergeTests
        Private _doc As Document

        <SetUp>
        Public Sub OpenModel()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "area-cut-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                     <FilledRegionType id="4" name="道面"/>
                     <FilledRegionType id="5" name="绿地"/>
                 </Model>.Save(file)
            _doc = New Application("2019").OpenDocumentFile(file)
            ' what the command's start (AZRevitInit) hands the form
            CADIntoLibIxreVik.PubModule.m_doc = _doc
            ' the drawing that the add-in's start (GraphicsMathLib.Init) gives the overlay calls, held behind the
            ' licence check
            Dim cad As New CadLib.CadCore
            Dim start As New GraphicsMathLib.Init()
            start.Init(cad, IO.Path.GetTempPath())
            start.LoadForm(cad)
            cad.Lock()
            ' and the project database (Func.Init), with the overlay's scratch layer (临时图层, layer 99) and the blank
            ' layer files as a new project has them; the overlay takes the project folder from the connection string
            ' up to its last "\"
            Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "area-cut-" & Guid.NewGuid().ToString("N"))).FullName
            For Each ext As String In {".DAM", ".DAD", ".DAI", ".DAX"}
                IO.File.WriteAllBytes(IO.Path.Combine(folder, "CadEmpty" & ext), New Byte() {})
            Next
            Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & folder & "\MainDB.sdf")
                engine.CreateDatabase()
            End Using
            Dim db As New SqlDB.DbClass()
            db.DbLogin(folder & "\MainDB.sdf", "")
            For Each statement As String In {"create table prj_layer_set (paperid int, layername nvarchar(50), layershow int, layerfilter nvarchar(50))",
                             "create table prj_layer3D_set (paperid int, layername nvarchar(50), layershow int, layerfilter nvarchar(50))",
                             "create table prj_layer_fno (id int, fno int, name nvarchar(50))",
                             "create table prj_layer_style (fno int, selected int, usestyle int, penwidth int, pencolor int, brushpattern int, brushforecolor int, brushbackcolor int, GraphySize int, GraphyFontColor int, labelneed int, LabelColor int, LabelFont nvarchar(50), LabelSize int)",
                             "insert into prj_layer_fno values (1, 99, '临时图层')",
                             "insert into prj_layer_style values (99, 1, 1, 1, 0, 0, 0, 0, 1, 0, 0, 0, '', 0)"}
                db.SqlParameters.Clear()
                Assert.That(db.ExecSQLPara(statement, True, ""), [Is].True, statement)
            Next
            Call New Func.Init().Init(db, folder)
        End Sub

        ''' <summary>A region of the type (道面 at first) on the rectangle (mm) in the plan view.</summary>
        Private Function Region(x0 As Double, y0 As Double, x1 As Double, y1 As Double, Optional type As Integer = 4) As FilledRegion
            Using t As New Transaction(_doc, "填充区域")
                t.Start()
                Dim outline As New CurveLoop()
                Dim pts = {New XYZ(x0, y0, 0), New XYZ(x1, y0, 0), New XYZ(x1, y1, 0), New XYZ(x0, y1, 0)}.Select(Function(p) p / 304.8).ToArray()
                For i As Integer = 0 To 3
                    outline.Append(Line.CreateBound(pts(i), pts((i + 1) Mod 4)))
                Next
                Dim made = FilledRegion.Create(_doc, New ElementId(type), New ElementId(3), {outline})
                t.Commit()
                Return made
            End Using
        End Function

        ''' <summary>The regions of the type in the model, each as its outline's box in mm (x0, y0, x1, y1), from the
        ''' bottom left.</summary>
        Private Function Boxes(Optional type As Integer = 4) As List(Of Double())
            Return New FilteredElementCollector(_doc).OfClass(GetType(FilledRegion)).Cast(Of FilledRegion)().
                Where(Function(r) r.GetTypeId() = New ElementId(type)).
                Select(Function(r) r.GetBoundaries()(0).SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()).
                Select(Function(p) {p.Min(Function(q) q.X), p.Min(Function(q) q.Y), p.Max(Function(q) q.X), p.Max(Function(q) q.Y)}.Select(Function(v) Math.Round(v * 304.8)).ToArray()).
                OrderBy(Function(b) b(1)).ThenBy(Function(b) b(0)).ToList()
        End Function

        <Test>
        Public Sub ARegionIsCutIntoPiecesOfTheTypedSize()
            Dim picked = Region(0, 0, 10000, 6000)
            Using watcher As New MessageBoxWatcher(), form As New CADIntoLibIxreVik.LaneCut()
                form.LaneCutting(New List(Of Element) From {picked}, 3000, 5000)
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(_doc.GetElement(picked.Id), [Is].Null)
            Assert.That(Boxes(), [Is].EqualTo({New Double() {0, 0, 5000, 3000}, New Double() {5000, 0, 10000, 3000},
                                               New Double() {0, 3000, 5000, 6000}, New Double() {5000, 3000, 10000, 6000}}))
            Assert.That(New FilteredElementCollector(_doc).OfClass(GetType(FilledRegion)).GetElementCount(), [Is].EqualTo(4))
        End Sub

        <Test>
        Public Sub NeighbouringRegionsOfOneTypeBecomeOne()
            Dim picked = {Region(0, 0, 5000, 3000), Region(5000, 0, 10000, 3000)}
            Using watcher As New MessageBoxWatcher(), form As New CADIntoLibIxreVik.AreaMerge()
                form.AreaMerging(picked.Cast(Of Element)().ToList())
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(picked.All(Function(r) _doc.GetElement(r.Id) Is Nothing), [Is].True)
            Assert.That(Boxes(), [Is].EqualTo({New Double() {0, 0, 10000, 3000}}))
        End Sub
        ''' <summary>
        ''' 按类型 (the cut's list of the region types in the view, LaneCutConfirmation): the regions of the ticked types in
        ''' the view are cut, the others are left.
        ''' </summary>
        <Test>
        Public Sub OnlyRegionsOfTheTickedTypesAreCut()
            Region(0, 0, 10000, 6000)
            Region(20000, 0, 30000, 6000, 5)
            Dim ui As New Autodesk.Revit.UI.UIApplication(_doc.Application)
            Using watcher As New MessageBoxWatcher(), cut As New CADIntoLibIxreVik.LaneCut(), confirm As New CADIntoLibIxreVik.LaneCutConfirmation()
                cut.Controls.Find("ComboBoxEdit1", True)(0).Text = "3000"
                cut.Controls.Find("ComboBoxEdit2", True)(0).Text = "5000"
                ' what the cut's 按类型 button hands the list: the types of the regions in the view, 道面 ticked
                confirm.form = cut
                confirm.DataList.Add(New CADIntoLibIxreVik.LaneCut.ParkingArea("道面", True))
                confirm.DataList.Add(New CADIntoLibIxreVik.LaneCut.ParkingArea("绿地"))
                CType(confirm.Controls.Find("GridControl1", True)(0), DevExpress.XtraGrid.GridControl).DataSource = confirm.DataList
                confirm.Show()
                Dim start = CType(confirm.Controls.Find("Button2", True)(0), Button)
                start.Text = "区域分割"
                start.PerformClick()
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(Boxes(), [Is].EqualTo({New Double() {0, 0, 5000, 3000}, New Double() {5000, 0, 10000, 3000},
                                               New Double() {0, 3000, 5000, 6000}, New Double() {5000, 3000, 10000, 6000}}))
            Assert.That(Boxes(5), [Is].EqualTo({New Double() {20000, 0, 30000, 6000}}))
        End Sub
    End Class
End Namespace
