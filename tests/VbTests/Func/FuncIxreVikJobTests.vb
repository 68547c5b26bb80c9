Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' The jobs of 024 FuncIxreVik: its two external-event handlers, which the add-in's modeless dialogs raise
''' (CADConvertEventHandler for the CAD-drawing conversion dialogs, ComRevitEventHandler for model changes), on a
''' model opened in the Revit stand-in after the add-in's per-document start (FuncIxreVik.Init).
''' </summary>
<TestFixture>
Public Class FuncIxreVikJobTests
    Private _doc As Document

    ''' <summary>A conversion dialog as the handler sees it: it names itself and reloads its lists when told.</summary>
    Private Class ConversionDialog
        Inherits Form
        Implements FuncIxreVik.BaseFormInterFace
        Public Reloads As Integer
        Public ReadOnly Property ClassName As String Implements FuncIxreVik.BaseFormInterFace.ClassName
            Get
                Return "墙转化"
            End Get
        End Property
        Public Sub FormReLoad() Implements FuncIxreVik.BaseFormInterFace.FormReLoad
            Reloads += 1
        End Sub
        Public Function ChangZD() As Boolean Implements FuncIxreVik.BaseFormInterFace.ChangZD
            Return False
        End Function
        Public Sub PickPointChange(pickPoint As XYZ) Implements FuncIxreVik.BaseFormInterFace.PickPointChange
        End Sub
        Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements FuncIxreVik.BaseFormInterFace.PickBoxChange
        End Sub
    End Class

    ''' <summary>A dialog that changes the model: it moves the level to the elevation it is given (millimetres).</summary>
    Private Class LevelDialog
        Implements FuncIxreVik.IModelChangeUpdata
        Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
            Dim doc = FuncIxreVik.PubModule.doc
            Dim level = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().First()
            Using t As New Transaction(doc, "标高")
                t.Start()
                level.Elevation = CDbl(obj) / 304.8
                t.Commit()
            End Using
        End Sub
    End Class

    <SetUp>
    Public Sub OpenModel()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "func-model-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019"><Level id="2" name="F1" elevation="0"/><ViewPlan id="3" name="F1" level="2"/></Model>.Save(file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        _doc = app.OpenDocumentFile(file)
        ' the add-in's per-document start (RibbonAddClass.DbConnection): the add-in folder and the document
        Call New FuncIxreVik.Init().Init(IO.Path.GetDirectoryName(file) & "\", _doc)
    End Sub

    <Test>
    Public Sub ConversionDialogDropsTheChosenLayer()
        Dim handler = FuncIxreVik.PubModule.m_Handler
        Using dialog As New ConversionDialog()
            Dim list As New ListBox()
            list.Items.AddRange({"2-WALL", "2-COLU"})
            list.SelectedIndex = 1
            Dim layers As New Collection
            layers.Add("2-WALL", "2-WALL")
            layers.Add("2-COLU", "2-COLU")
            FuncIxreVik.RevitDwgClass.AllLayerCol.Add("2-COLU", "2-COLU")
            FuncIxreVik.RevitDwgClass.m_AllLayerName.Add("2-COLU")

            handler.m_Form = dialog
            handler.m_ButtonType = FuncIxreVik.EnumButtonType.DelOne
            handler.DelBtn = New FuncIxreVik.DelButton With {.ListBox = list, .objCol = layers}
            ' the dialog's button raises the event; the host runs the handler
            Assert.That(FuncIxreVik.PubModule.m_ExEvent.Raise(), [Is].EqualTo(ExternalEventRequest.Accepted))

            Assert.That(list.Items.Cast(Of String)(), [Is].EqualTo({"2-WALL"}))
            Assert.That(layers.Contains("2-COLU"), [Is].False)
            Assert.That(layers.Contains("2-WALL"), [Is].True)
            Assert.That(FuncIxreVik.RevitDwgClass.AllLayerCol.Contains("2-COLU"), [Is].False)
            Assert.That(FuncIxreVik.RevitDwgClass.m_AllLayerName.Contains("2-COLU"), [Is].False)
            Assert.That(dialog.Reloads, [Is].EqualTo(1))

            ' with nothing chosen the lists stay as they are, and a closed dialog (RestoreData) runs nothing
            list.SelectedIndex = -1
            FuncIxreVik.PubModule.m_ExEvent.Raise()
            Assert.That(list.Items.Count, [Is].EqualTo(1))
            handler.RestoreData()
            list.SelectedIndex = 0
            FuncIxreVik.PubModule.m_ExEvent.Raise()
            Assert.That(list.Items.Count, [Is].EqualTo(1))
            Assert.That(dialog.Reloads, [Is].EqualTo(2))
        End Using
    End Sub

    <Test>
    Public Sub DeletingAllLayersOfTheOnlyFilledListForgetsTheDrawingsLayers()
        ' the dialog's "delete all" on the column list, while the beam and component lists are empty: no layer is
        ' chosen any more, so the drawing's extracted layers go too
        Dim handler = FuncIxreVik.PubModule.m_Handler
        Using dialog As New ConversionDialog()
            Dim list As New ListBox()
            list.Items.AddRange({"2-WALL", "2-COLU"})
            FuncIxreVik.RevitDwgClass.ZFCol = New Collection
            FuncIxreVik.RevitDwgClass.ZLCol = New Collection
            FuncIxreVik.RevitDwgClass.GJCol = New Collection
            FuncIxreVik.RevitDwgClass.AllLayerCol = New Collection
            FuncIxreVik.RevitDwgClass.m_AllLayerName.Clear()
            For Each name As String In {"2-WALL", "2-COLU"}
                FuncIxreVik.RevitDwgClass.ZFCol.Add(name, name)
                FuncIxreVik.RevitDwgClass.AllLayerCol.Add(name, name)
                FuncIxreVik.RevitDwgClass.m_AllLayerName.Add(name)
            Next

            handler.m_Form = dialog
            handler.m_ButtonType = FuncIxreVik.EnumButtonType.DelAll
            handler.DelBtn = New FuncIxreVik.DelButton With {.ListBox = list, .objCol = FuncIxreVik.RevitDwgClass.ZFCol}
            FuncIxreVik.PubModule.m_ExEvent.Raise()

            Assert.That(list.Items.Count, [Is].EqualTo(0))
            Assert.That(FuncIxreVik.RevitDwgClass.ZFCol.Count, [Is].EqualTo(0))
            Assert.That(FuncIxreVik.RevitDwgClass.AllLayerCol.Count, [Is].EqualTo(0))
            Assert.That(FuncIxreVik.RevitDwgClass.m_AllLayerName, [Is].Empty)
            handler.RestoreData()
        End Using
    End Sub

    <Test>
    Public Sub ARoundOutlineOfOneCurveBecomesOneRevitCurve()
        ' CADConvertClass.GraphicsBlockToCurveA, as the column conversion (069 ComPoleChangeClass) hands it an outline:
        ' a round column drawn as one closed circle of radius 300
        Dim outline As New CadLib.UnionBlock
        outline.data.Add(New CadLib.ArcBlock With {.StartAng = 0, .EndAng = 360, .DblMbr = New CadLib.MBRDoubleVar With {.XMin = -300, .YMin = -300, .XMax = 300, .YMax = 300}})
        Dim curves As CurveArray = FuncIxreVik.CADConvertClass.GraphicsBlockToCurveA(outline, New CadLib.PointDouble(0, 0))
        Assert.That(curves.Size, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ModelChangeRunsInTheHostWithTheDialogsValue()
        Dim handler = FuncIxreVik.PubModule.m_RevitHandler
        handler.mIObj = New LevelDialog()
        handler.EventRaise(3000.0)
        Dim level = New FilteredElementCollector(_doc).OfClass(GetType(Level)).Cast(Of Level)().First()
        Assert.That(level.Elevation * 304.8, [Is].EqualTo(3000).Within(0.001))

        ' an object that changes no model is left alone
        handler.mIObj = "不是对话框"
        handler.EventRaise(6000.0)
        Assert.That(level.Elevation * 304.8, [Is].EqualTo(3000).Within(0.001))
    End Sub

    ''' <summary>A drawing linked into the plan: a turned axis label, a two-line note and a hatched area, by layer.</summary>
    Private Const Drawing As String = "0\nSECTION\n2\nENTITIES\n" &
        "0\nTEXT\n8\nAXIS\n10\n1000\n20\n2000\n30\n0\n40\n300\n1\nA1\n50\n90\n" &
        "0\nMTEXT\n8\nNOTE\n10\n0\n20\n5000\n30\n0\n40\n250\n71\n1\n1\nKL1\P300x600\n" &
        "0\nHATCH\n8\nFILL\n2\nANSI31\n70\n0\n75\n1\n91\n1\n92\n2\n72\n0\n73\n1\n93\n4\n" &
        "10\n0\n20\n0\n10\n1000\n20\n0\n10\n1000\n20\n500\n10\n0\n20\n500\n97\n0\n" &
        "0\nENDSEC\n0\nEOF\n"

    <Test>
    Public Sub LinkedDrawingTextsAndHatchesAreReadByLayer()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "func-cad-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "plan.dxf"), Drawing.Replace("\n", vbCrLf))
        Dim plan As View = New FilteredElementCollector(_doc).OfClass(GetType(ViewPlan)).Cast(Of ViewPlan)().First()
        Dim importId As ElementId = Nothing
        Using t As New Transaction(_doc, "链接CAD")
            t.Start()
            ' the user links the drawing (a Windows path, as the host keeps it)
            Assert.That(_doc.Import(folder & "\plan.dxf", New DWGImportOptions(), plan, importId), [Is].True)
            t.Commit()
        End Using
        Dim link As ImportInstance = CType(_doc.GetElement(importId), ImportInstance)

        FuncIxreVik.RevitDwgClass.m_doc = _doc
        Dim layers As Collection
        Using box As New MessageBoxWatcher()
            layers = FuncIxreVik.RevitDwgClass.GetDwgLayerData(_doc, link, True, False, True, True)
            ' the link's file is found: no "file lost, reload it" message
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim axis As Collection = layers(link.Id.ToString() & "-AXIS")
        Assert.That(axis.Count, [Is].EqualTo(1))
        Dim label As FuncIxreVik.CADTextData = axis(1)
        Assert.That(label.Text, [Is].EqualTo("A1"))
        Assert.That(label.Angle, [Is].EqualTo(90).Within(0.000001))
        ' the text stands at its insertion point, reading upwards: its top left lies a text height to the left
        Assert.That({label.Point.X * 304.8, label.Point.Y * 304.8}, [Is].EqualTo({1000.0, 2000.0}).Within(0.001))
        Assert.That({label.TopLeftPt.X * 304.8, label.TopLeftPt.Y * 304.8}, [Is].EqualTo({700.0, 2000.0}).Within(0.001))
        Assert.That(label.Height * 304.8, [Is].EqualTo(300).Within(0.001))
        Assert.That(label.Width * 304.8, [Is].GreaterThan(0))

        Dim note As Collection = layers(link.Id.ToString() & "-NOTE")
        Assert.That(note.Cast(Of FuncIxreVik.CADTextData)().Select(Function(n) n.Text), [Is].EqualTo({"KL1", "300x600"}))

        Dim fill As FuncIxreVik.CADHatchData = CType(layers(link.Id.ToString() & "-FILL"), Collection)(1)
        Assert.That(fill.PatternName, [Is].EqualTo("ANSI31"))
        Assert.That(fill.HatchStyle, [Is].EqualTo(1))
        Dim outline As CadLib.UnionBlock = CType(fill.CADGra, CadLib.UnionBlock)
        Assert.That(outline.data.Count, [Is].EqualTo(4))
        Assert.That({outline.DblMbr.XMin, outline.DblMbr.YMin, outline.DblMbr.XMax, outline.DblMbr.YMax}, [Is].EqualTo({0.0, 0.0, 1000.0, 500.0}).Within(0.001))
    End Sub

    <Test>
    Public Sub TableFloorsOfOnlyAFoundationAreNumberedBelowTheModelsLevel()
        ' PiPeiClass.GetFloorNumCol (the table conversion's 层号 column): the data's one label "基础" and the model's
        ' level at 0 are numbered -1 and 1
        Dim floorNums As Collection = Nothing
        Call New FuncIxreVik.PiPeiClass().GetFloorNumCol({"基础"}, floorNums)
        Assert.That(floorNums.Count, [Is].EqualTo(2))
        Assert.That(floorNums("基础"), [Is].EqualTo(-1))
    End Sub
End Class
