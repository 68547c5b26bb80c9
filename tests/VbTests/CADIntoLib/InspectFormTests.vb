Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 核查列表 (069 InspectForm): a conversion hands the list what it could not use (here, as the airport pavement
    ''' conversion does: InspectType 机场, kind 道面); the list shows one row per problem, named by kind and count, with
    ''' the problem's text, and counts the problems of the kind.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class InspectFormTests
        <Test>
        Public Sub AnUnusedEdgeOfThePavementIsListedAndCounted()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "inspect-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                 </Model>.Save(file)
            CADIntoLibIxreVik.PubModule.m_doc = New Application("2019").OpenDocumentFile(file)
            Dim edge As New PolyLineBlock With {.ps = {New PointDouble(0, 0), New PointDouble(5000, 0)}}
            Dim fails As New List(Of CADIntoLibIxreVik.InspectClass) From {CADIntoLibIxreVik.InspectClass.AddNonData(edge)}
            Using form As New CADIntoLibIxreVik.InspectForm()
                form.InspectType = "机场"
                form.Init(fails, "道面")
                Assert.That(form.IsExistErr(), [Is].True)
                form.Show()
                Dim grid = CType(form.Controls.Find("gvInspect", True)(0), DevExpress.XtraGrid.GridControl)
                Dim rows = CType(grid.DataSource, IEnumerable(Of CADIntoLibIxreVik.InspectForm.InspectRowClass)).ToList()
                Assert.That(rows.Select(Function(r) r.Name & "|" & r.Issue & "|" & r.Elem), [Is].EqualTo({"道面边线1|未使用边线|Line:0/0,5000/0"}))
                Assert.That(form.Controls.Find("Label12", True)(0).Text, [Is].EqualTo("端点无高程问题：0个；未使用边线问题：1个"))
            End Using
        End Sub

        <Test>
        Public Sub AnUnusedOutlineWithACircleListsEachOfItsParts()
            Dim circle As New EllipseBlock
            circle.DblMbr.XMin = 0 : circle.DblMbr.YMin = 0 : circle.DblMbr.XMax = 1000 : circle.DblMbr.YMax = 1000
            Dim outline As New UnionBlock
            outline.data.Add(circle)
            outline.data.Add(New PolyLineBlock With {.ps = {New PointDouble(0, 0), New PointDouble(5000, 0)}})
            Using form As New CADIntoLibIxreVik.InspectForm()
                form.InspectType = "机场"
                form.Init(New List(Of CADIntoLibIxreVik.InspectClass) From {CADIntoLibIxreVik.InspectClass.AddNonData(outline)}, "道面")
                form.Show()
                Dim grid = CType(form.Controls.Find("gvInspect", True)(0), DevExpress.XtraGrid.GridControl)
                Dim row = CType(grid.DataSource, IEnumerable(Of CADIntoLibIxreVik.InspectForm.InspectRowClass)).Single()
                Assert.That(row.Elem, Does.EndWith(";Line:0/0,5000/0;"))
            End Using
        End Sub

        ''' <summary>
        ''' 机场检查 (AirportInspectFormCmd, once its licence check has passed) opens the airport check list as the add-in's
        ''' open window, and the commands refuse to start while it is open; the user closes it, and they start again.
        ''' </summary>
        <Test>
        Public Sub TheAirportCheckListClosedByTheUserLetsTheCommandsStartAgain()
            Dim drawing As New MepDrawing({})
            Dim data = CADIntoLibIxreVik.PubModule.commandData
            ' what the command runs once its check has passed
            Assert.That(CADIntoLibIxreVik.RevitCPUClass.CheckViewPlan(data.Application, drawing.Doc), [Is].True)
            FuncIxreVik.RevitDwgClass.InitData(data)
            Dim form As New CADIntoLibIxreVik.InspectForm()
            form.InspectType = "机场"
            FuncIxreVik.PubModule.m_Handler.m_Form = form
            form.Show()
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.AirportInspectFormCmd(), data), [Is].Empty)

            form.Close()
            Assert.That(CommandStart.Boxes(New CADIntoLibIxreVik.AirportInspectFormCmd(), data), [Is].EqualTo({"没有检测到加密狗"}))
        End Sub
    End Class
End Namespace
