Imports System.Data.SqlServerCe
Imports System.IO
Imports CadLib
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' S1 (DALVONO) CAD tab, 导入CAD文件: the import form (074 InForm.BtnOpen) hands the chosen file to 072's
    ''' LoadCADClass.LoadCAD, after the program has given the library its project database (CADIntoLib.Init, with
    ''' Func.Init, in MainForm.InitProject). The test writes the DXF and the project database the import fills.
    ''' </summary>
    <TestFixture>
    Public Class LoadCadTests
        Private _folder As String
        Private _db As SqlDB.DbClass

        <SetUp>
        Public Sub CreateProjectDatabase()
            _folder = Path.Combine(Path.GetTempPath(), "cadinto-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
            Directory.CreateDirectory(_folder)
            Dim file As String = _folder & "MainDB.sdf"
            Using engine As New SqlCeEngine("Data Source=" & file)
                engine.CreateDatabase()
            End Using
            _db = New SqlDB.DbClass()
            _db.DbLogin(file, "")
            ' the two tables the import writes, with the columns the import form reads back (074 InForm.GetsrcFno)
            Exec("create table prj_layer_in_cad (id int, fileName nvarchar(255), layername nvarchar(50), fno int)")
            Exec("create table prj_layerCAD_in_pen (fno int, id int, penwidth int, pencolorr int, pencolorg int, pencolorb int)")
            Call New Func.Init().Init(_db, _folder)
            Call New CADIntoLib.Init().Init(_db, _folder)
        End Sub

        <TearDown>
        Public Sub RemoveProjectDatabase()
            _db.Dispose()
            Directory.Delete(_folder, True)
        End Sub

        Private Sub Exec(sql As String)
            Assert.That(_db.ExecSQLPara(sql, True, ""), [Is].True, sql)
        End Sub

        Private Function Rows(sql As String) As DataRowCollection
            Dim ds As DataSet = Nothing
            _db.SqlParameters.Clear()
            Assert.That(_db.QueryInterfacePara(sql, ds, ""), [Is].True, sql)
            Return ds.Tables(0).Rows
        End Function

        ''' <summary>
        ''' A drawing 6000 x 4000: an axis line on AXIS (red), a closed wall outline on WALL (green) and a line on
        ''' OFF, a layer switched off (negative colour).
        ''' </summary>
        Private Function WriteDxf(Optional cutAfter As String = Nothing, Optional extra As String() = Nothing) As String
            Dim pairs As String() = {
                "0", "SECTION", "2", "HEADER",
                "9", "$EXTMIN", "10", "0", "20", "0", "30", "0",
                "9", "$EXTMAX", "10", "6000", "20", "4000", "30", "0",
                "9", "$LIMMIN", "10", "0", "20", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "TABLES",
                "0", "TABLE", "2", "LAYER", "70", "3",
                "0", "LAYER", "2", "AXIS", "70", "0", "62", "1", "6", "CONTINUOUS",
                "0", "LAYER", "2", "WALL", "70", "0", "62", "3", "6", "CONTINUOUS",
                "0", "LAYER", "2", "OFF", "70", "0", "62", "-5", "6", "CONTINUOUS",
                "0", "ENDTAB", "0", "ENDSEC",
                "0", "SECTION", "2", "BLOCKS",
                "0", "BLOCK", "8", "0", "2", "*Model_Space", "70", "0", "10", "0", "20", "0",
                "0", "ENDBLK", "8", "0",
                "0", "ENDSEC",
                "0", "SECTION", "2", "ENTITIES",
                "0", "LINE", "8", "AXIS", "10", "0", "20", "0", "11", "6000", "21", "0",
                "0", "LWPOLYLINE", "8", "WALL", "90", "4", "70", "1",
                "10", "0", "20", "0", "10", "6000", "20", "0", "10", "6000", "20", "4000", "10", "0", "20", "4000",
                "0", "LINE", "8", "OFF", "10", "0", "20", "4000", "11", "6000", "21", "4000",
                "0", "ENDSEC", "0", "EOF"}
            If cutAfter IsNot Nothing Then pairs = pairs.Take(Array.LastIndexOf(pairs, cutAfter) + 1).ToArray()
            ' further entities go at the end of the ENTITIES section
            If extra IsNot Nothing Then pairs = pairs.Take(pairs.Length - 4).Concat(extra).Concat(pairs.Skip(pairs.Length - 4)).ToArray()
            Dim file As String = _folder & "plan.dxf"
            IO.File.WriteAllText(file, String.Join(vbCrLf, pairs) & vbCrLf)
            Return file
        End Function

        <Test>
        Public Sub ADxfIsImportedLayerByLayerIntoTheDrawingAndTheProjectDatabase()
            Dim dxf As String = WriteDxf()
            Using d As New CadLibTests.Drawing(), watcher As New MessageBoxWatcher()
                Call New CADIntoLib.LoadCADClass().LoadCAD(d.Cad, d.Folder, dxf, New TreeView(), True)

                Assert.That(watcher.Texts, [Is].Empty)
                ' the visible layers are numbered in file order; the switched-off one gets no number
                Dim layers = Rows("select id, fileName, layername, fno from prj_layer_in_cad order by fno")
                Assert.That(layers.Count, [Is].EqualTo(2))
                Assert.That({layers(0)("layername"), layers(0)("fno"), layers(1)("layername"), layers(1)("fno")}, [Is].EqualTo({"AXIS", 1, "WALL", 2}))
                Assert.That(layers(0)("fileName"), [Is].EqualTo(dxf))
                Assert.That(CInt(layers(1)("id")), [Is].EqualTo(CInt(layers(0)("id")) + 1))
                ' each layer's pen in the layer colour, and its grey selection pen
                Dim pens = Rows("select fno, id, pencolorr, pencolorg, pencolorb from prj_layerCAD_in_pen order by fno, id")
                Assert.That(pens.Count, [Is].EqualTo(4))
                Assert.That({pens(0)("fno"), pens(0)("id"), pens(0)("pencolorr"), pens(0)("pencolorg"), pens(0)("pencolorb")}, [Is].EqualTo({1, 1, 255, 0, 0}))
                Assert.That({pens(1)("id"), pens(1)("pencolorr"), pens(1)("pencolorg"), pens(1)("pencolorb")}, [Is].EqualTo({2, 192, 192, 192}))
                Assert.That({pens(2)("fno"), pens(2)("pencolorr"), pens(2)("pencolorg"), pens(2)("pencolorb")}, [Is].EqualTo({2, 0, 255, 0}))

                ' the drawing is moved so that its centre lies at (5000000, 5000000)
                Dim fids() As Integer = Nothing
                d.Cad.GetAllObjs(1, fids)
                Assert.That(fids, [Is].Not.Null.And.Length.EqualTo(1))
                Dim axis As PolyLineBlock = CType(d.Cad.GetObjValue(1, fids(0)), PolyLineBlock)
                Assert.That(axis.ps, [Is].EqualTo({New PointDouble(4997000, 4998000), New PointDouble(5003000, 4998000)}))
                fids = Nothing
                d.Cad.GetAllObjs(2, fids)
                Assert.That(fids, [Is].Not.Null, "the wall outline")
                Dim wallLength As Double = fids.Sum(Function(f) CType(d.Cad.GetObjValue(2, f), GraphicsBlock).CalcLen())
                Assert.That(wallLength, [Is].EqualTo(20000).Within(0.001))
                ' and it is saved in the layer files of the import folder
                Assert.That(IO.File.Exists(d.Folder & "1.DAM") AndAlso IO.File.Exists(d.Folder & "2.DAM"), [Is].True)
            End Using
        End Sub

        <Test>
        Public Sub ADxfCutShortIsImportedAsFarAsItGoes()
            ' the file ends inside the last line (on OFF, which is not imported anyway)
            Dim dxf As String = WriteDxf("OFF")
            Using d As New CadLibTests.Drawing(), watcher As New MessageBoxWatcher()
                Call New CADIntoLib.LoadCADClass().LoadCAD(d.Cad, d.Folder, dxf, New TreeView(), True)

                Assert.That(watcher.Texts, [Is].EqualTo({"加载数据出错"}))
                Assert.That(Rows("select fno from prj_layer_in_cad").Count, [Is].EqualTo(2))
                Assert.That(d.Cad.IsLayerEmpty(1) OrElse d.Cad.IsLayerEmpty(2), [Is].False)
            End Using
        End Sub

        <Test>
        Public Sub AnAmpersandInAMultiLineTextStaysInItsLine()
            Dim dxf As String = WriteDxf(extra:={"0", "MTEXT", "8", "AXIS", "10", "1000", "20", "1000", "40", "250", "71", "1", "1", "R&D\P2F"})
            Using d As New CadLibTests.Drawing(), watcher As New MessageBoxWatcher()
                Call New CADIntoLib.LoadCADClass().LoadCAD(d.Cad, d.Folder, dxf, New TreeView(), True)

                ' beside the axis line, one text per line of the multi-line text (\P), the ampersand kept
                Dim fids() As Integer = Nothing
                d.Cad.GetAllObjs(1, fids)
                Dim texts As New List(Of String)
                For Each fid As Integer In fids
                    Dim rec As New GraphyRec
                    If TypeOf d.Cad.GetObjValue(1, fid, rec) Is TextObjectBlock Then texts.Add(rec.caption)
                Next
                Assert.That(texts, [Is].EqualTo({"R&D", "2F"}))
            End Using
        End Sub

        <Test>
        Public Sub ADwgIsNotReadAndTheLastImportStays()
            Exec("insert into prj_layer_in_cad values (1, 'before.dxf', 'AXIS', 1)")
            Dim dwg As String = _folder & "plan.dwg"
            IO.File.WriteAllBytes(dwg, New Byte() {65, 67, 49, 48, 49, 56})
            Using d As New CadLibTests.Drawing(), watcher As New MessageBoxWatcher()
                Call New CADIntoLib.LoadCADClass().LoadCAD(d.Cad, d.Folder, dwg, New TreeView(), True)

                ' the conversion to DXF says why it failed, and nothing of the previous import is cleared
                Assert.That(watcher.Texts.Count, [Is].EqualTo(1))
                StringAssert.Contains("DXF", watcher.Texts(0))
                Assert.That(IO.File.Exists(_folder & "plan.dxf"), [Is].False)
                Assert.That(Rows("select layername from prj_layer_in_cad").Count, [Is].EqualTo(1))
            End Using
        End Sub
    End Class

End Namespace
