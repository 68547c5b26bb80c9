Imports System.IO
Imports System.Threading
Imports Autodesk.Revit.DB
Imports BridgeModelChange
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NUnit.Framework

''' <summary>
''' 桥梁上部 (SuperstructureChangeCmd, SuperStructureChangeFrm), from behind its licence check (the window the command
''' opens once the check has passed): section families (curtain-panel families whose model lines draw the section)
''' swept along the picked route between stations, as a family of its own placed in the project.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class SuperstructureTests
    Private Const M As Double = 1000 / 304.8

    ''' <summary>A section family: a rectangle 2 m wide (X) and 1 m high (Y) drawn in its plane, one type "T1".</summary>
    Private Shared Sub LoadSectionFamily(project As BridgeProject)
        project.WriteModel("T梁轮廓.rft", <Model version="2019"><Family id="1" name="T梁轮廓" category="OST_CurtainWallPanels"/></Model>)
        Dim family = project.Doc.Application.NewFamilyDocument(Path.Combine(BridgeProject.AddInDir, "T梁轮廓.rft"))
        Using t As New Transaction(family, "section")
            t.Start()
            Dim sketch = SketchPlane.Create(family, Plane.CreateByNormalAndOrigin(XYZ.BasisZ, XYZ.Zero))
            Dim corners = {BridgeProject.Pt(-1000, 0, 0), BridgeProject.Pt(1000, 0, 0), BridgeProject.Pt(1000, 1000, 0), BridgeProject.Pt(-1000, 1000, 0)}
            Dim outline As New CurveArray()
            For i As Integer = 0 To 3
                outline.Append(Line.CreateBound(corners(i), corners((i + 1) Mod 4)))
            Next
            family.FamilyCreate.NewModelCurveArray(outline, sketch)
            family.FamilyManager.NewType("T1")
            t.Commit()
        End Using
        family.LoadFamily(project.Doc, New ProjectFamLoadOption())
    End Sub

    ''' <summary>The section table under .xls, both-section rows: an OOXML workbook, as the window exports it, unless book
    ''' gives another (a binary HSSFWorkbook).</summary>
    Private Shared Function SectionTable(rows As String()(), Optional book As IWorkbook = Nothing) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "bridge-sections-" & Guid.NewGuid().ToString("N") & ".xls")
        If book Is Nothing Then book = New XSSFWorkbook()
        Dim sheet As ISheet = book.CreateSheet("SectionData")
        Dim header = {"选择", "编号", "名称", "起点桩号", "起点轮廓", "终点桩号", "终点轮廓", "轮廓偏距(m)", "注释"}
        Dim all = {header}.Concat(rows).ToList()
        For r As Integer = 0 To all.Count - 1
            Dim row As IRow = sheet.CreateRow(r)
            For c As Integer = 0 To all(r).Length - 1
                row.CreateCell(c).SetCellValue(all(r)(c))
            Next
        Next
        Using fs As New FileStream(file, FileMode.Create)
            book.Write(fs)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' The route is a 3D polyline of an imported drawing, 100 m along +X; the section T1 from station 10 m to station
    ''' 90 m, no offset. The family "主梁" is the 2 m x 1 m section swept from x = 10 m to x = 90 m: 160 m³, across the
    ''' route from -1 m to 1 m and from the route up to 1 m.
    ''' </summary>
    <Test>
    Public Sub Superstructure_SectionTableSweptAlongTheRouteBecomesAFamily()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            PublicModule.doc = project.Doc
            PublicModule.commandData = project.CommandData
            Dim drawing = project.ImportDrawing(BridgeProject.Polyline3D("路线", XYZ.Zero, New XYZ(50000, 0, 0), New XYZ(100000, 0, 0)))
            LoadSectionFamily(project)
            Dim table = SectionTable({New String() {"True", "1", "主梁", "K0+010", "T1", "K0+090", "T1", "0", ""}})
            Try
                Using boxes As New MessageBoxWatcher()
                    ' what SuperstructureChangeCmd runs once its licence check has passed
                    Dim form As New SuperStructureChangeFrm()
                    form.Show()
                    Using New FileDialogDriver(table)
                        form.btnImportData.PerformClick()
                    End Using
                    ' 提取三维线: the route drawn in the imported drawing
                    project.CommandData.Application.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {drawing.Id})
                    form.Button1.PerformClick()
                    Assert.That(form.txteName.Text, [Is].EqualTo("路线"))
                    form.btnGenerateModel.PerformClick()
                    Assert.That(boxes.Texts, [Is].EqualTo({"生成完成"}))
                End Using
            Finally
                File.Delete(table)
            End Try

            Dim body = BridgeProject.SolidsOf(project.InstancesOf("主梁").Single()).Single()
            Assert.That(body.Volume, [Is].EqualTo(2 * M * 1 * M * 80 * M).Within(0.000001 * body.Volume))
            Dim box = body.GetBoundingBox()
            RouteCurveTests.AssertPoint(box.Min, New XYZ(10 * M, -1 * M, 0))
            RouteCurveTests.AssertPoint(box.Max, New XYZ(90 * M, 1 * M, 1 * M))
        End Using
    End Sub

    ''' <summary>A section table that Excel saved as a binary .xls workbook imports as the window's own export does.</summary>
    <Test>
    Public Sub Superstructure_SectionTableFromABinaryXlsWorkbookImports()
        Using project As New BridgeProject(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
            project.WriteTemplate()
            PublicModule.doc = project.Doc
            PublicModule.commandData = project.CommandData
            LoadSectionFamily(project)
            Dim table = SectionTable({New String() {"True", "1", "主梁", "K0+010", "T1", "K0+090", "T1", "0", ""}}, New HSSFWorkbook())
            Try
                Using boxes As New MessageBoxWatcher()
                    Dim form As New SuperStructureChangeFrm()
                    form.Show()
                    Using New FileDialogDriver(table)
                        form.btnImportData.PerformClick()
                    End Using
                    Assert.That(boxes.Texts, [Is].Empty)
                    Assert.That(CType(form.gcSectionDatas.DataSource, List(Of SectionSettingDataClass)).Single().Name, [Is].EqualTo("主梁"))
                End Using
            Finally
                File.Delete(table)
            End Try
        End Using
    End Sub
End Class
