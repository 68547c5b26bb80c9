Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' 013's 路灯转化 (StreetLampChangeCmd) on a model of the Revit stand-in (millimetres): once the licence check has
''' passed, the command opens StreerLampChangeMainForm with the drawing's layers and registers it as the open tool
''' window; the window offers the model's 路灯 families, their types and the placement rules, and 设置角度 turns picked
''' lamps along a picked line of the linked drawing.
''' </summary>
<TestFixture>
Public Class StreetLampTests
    Private _doc As Document
    Private _data As ExternalCommandData
    Private _form As DigitalModelingLib.StreerLampChangeMainForm
    Private _files As New List(Of String)

    <SetUp>
    Public Sub OpenModel()
        Dim file As String = Temp(".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><ViewPlan id="3" name="F1" level="2"/>
                 <Family id="5" name="路灯A" category="OST_GenericModel">
                     <Symbol id="6" name="单臂"/><Symbol id="7" name="双臂"/>
                 </Family>
                 <Family id="8" name="井盖" category="OST_GenericModel"><Symbol id="9" name="圆"/></Family>
                 <FamilyInstance id="10" symbol="6" level="2" point="3000,5000,0"/>
             </Model>.Save(file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        _doc = app.OpenDocumentFile(file)
        _data = New ExternalCommandData(ui)
        ' the plan's view type (floor plan), which model files can't name
        Using t As New Transaction(_doc, "view type")
            t.Start()
            Dim planType = _doc.Add(New ViewFamilyType(ViewFamily.FloorPlan))
            _doc.GetElement(New ElementId(3)).LoadTypeId(planType.Id)
            t.Commit()
        End Using
        Call New FuncIxreVik.Init().Init(IO.Path.GetDirectoryName(file) & "\", _doc)
        ' the add-in's start registers its stored properties (the data set the window keeps its history in)
        RevitModels.ShippedPropertyClasses(_doc)
    End Sub

    <TearDown>
    Public Sub CloseAll()
        Using New MessageBoxWatcher()
            If _form IsNot Nothing AndAlso Not _form.IsDisposed Then _form.Close()
        End Using
        FuncIxreVik.PubModule.m_Handler.RestoreData()
        For Each f In _files
            If IO.File.Exists(f) Then IO.File.Delete(f)
        Next
    End Sub

    Private Function Temp(ext As String) As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "lamp-" & Guid.NewGuid().ToString("N") & ext)
        _files.Add(file)
        Return file
    End Function

    ''' <summary>What StreetLampChangeCmd.Execute does once IsCheckMajor has passed (in its order).</summary>
    Private Sub OpenWindow()
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
        Assert.That(ComponentFunctionLib.RevitCPUClass.CheckViewPlan(_data.Application, FuncIxreVik.PubModule.doc), [Is].True)
        FuncIxreVik.LogTextClass.WriteLogText(FuncIxreVik.CommandName.STREETLAMPCHANGE)
        FuncIxreVik.RevitDwgClass.InitData(_data)
        _form = New DigitalModelingLib.StreerLampChangeMainForm()
        FuncIxreVik.Cache.SetCacheData(FuncIxreVik.CommandName.STREETLAMPCHANGE)
        _form.Init(FuncIxreVik.CommandName.STREETLAMPCHANGE, _data.Application, FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
        Using boxes As New MessageBoxWatcher()
            _form.Show()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        FuncIxreVik.PubModule.m_Handler.m_Form = _form
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        Return CType(_form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' The window lists only the 路灯 families (category:family, the first chosen), that family's types, and the three
    ''' placement rules; closing it (which clears the history's model lines) shows nothing and ends its registration, so
    ''' the tool commands may start again.
    ''' </summary>
    <Test>
    Public Sub Window_OffersTheLampFamiliesTypesAndRules_AndClosingFreesTheCommands()
        OpenWindow()
        Dim family = Find(Of RebarChange.ComBoxTree)("cbtFamily")
        Dim categoryName = CType(_doc.GetElement(New ElementId(5)), Family).FamilyCategory.Name
        Assert.That(family.Text, [Is].EqualTo(categoryName & ":路灯A"))
        Assert.That(family.TreeView.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text), [Is].EqualTo({"路灯A"}))
        Dim types = Find(Of ComboBox)("cmbType")
        Assert.That(types.Items.Cast(Of KeyValuePair(Of String, FamilySymbol))().Select(Function(p) p.Key), [Is].EquivalentTo({"单臂", "双臂"}))
        Assert.That(Find(Of ComboBox)("cmbDependOn").Items.Cast(Of String)(), [Is].EqualTo({"按与路灯表面的垂线", "按与路灯表面的垂线延长", "按路灯插入点找房间"}))
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].SameAs(_form))

        Using boxes As New MessageBoxWatcher()
            _form.Close()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using

        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
    End Sub

    ''' <summary>
    ''' 设置角度: the user picks a line of the linked drawing (a road edge along X), then the lamp; the lamp is turned to
    ''' stand along the line (its facing parallel to it); the next pick is cancelled and the loop ends.
    ''' </summary>
    <Test>
    Public Sub SetAngle_TurnsThePickedLampAlongThePickedDrawingLine()
        Dim dxf As String = Temp(".dxf")
        IO.File.WriteAllText(dxf, String.Join(vbLf, {"0", "SECTION", "2", "ENTITIES",
                                                     "0", "LINE", "8", "道路", "10", "0", "20", "0", "30", "0", "11", "20000", "21", "0", "31", "0",
                                                     "0", "ENDSEC", "0", "EOF"}) & vbLf)
        Dim drawingId As ElementId = Nothing
        Using t As New Transaction(_doc, "import")
            t.Start()
            _doc.Import(dxf, New DWGImportOptions(), Nothing, drawingId)
            t.Commit()
        End Using
        Dim lamp = CType(_doc.GetElement(New ElementId(10)), FamilyInstance)
        Using t As New Transaction(_doc, "turn")
            t.Start()
            ElementTransformUtils.RotateElement(_doc, lamp.Id, Line.CreateBound(New XYZ(3000, 5000, 0) / 304.8, New XYZ(3000, 5000, 1000) / 304.8), Math.PI / 3)
            t.Commit()
        End Using
        OpenWindow()
        _data.Application.ActiveUIDocument.Selection.QueuePicks(drawingId)
        _data.Application.ActiveUIDocument.Selection.SetElementIds({lamp.Id}.ToList())

        Find(Of Button)("BtnSetAngle").PerformClick()

        Assert.That(Math.Abs(lamp.FacingOrientation.Y), [Is].LessThan(0.000001))
        Assert.That(Math.Abs(lamp.FacingOrientation.X), [Is].EqualTo(1).Within(0.000001))
    End Sub

    ''' <summary>
    ''' The offset applies to the second and third placement rules only ("不可用" and locked for the first); an offset
    ''' that is not a whole number of at most five digits is put back to 0 when the box is left, with a message, and a
    ''' negative one is kept.
    ''' </summary>
    <Test>
    Public Sub Offset_OnlyForTheRulesThatUseIt_AndOnlyWholeNumbers()
        OpenWindow()
        Dim rule = Find(Of ComboBox)("cmbDependOn")
        Dim offset = Find(Of TextBox)("txbOffset")
        Dim leave = GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

        rule.SelectedIndex = 0
        Assert.That(offset.Enabled, [Is].False)
        Assert.That(offset.Text, [Is].EqualTo("不可用"))

        rule.SelectedIndex = 2
        Assert.That(offset.Enabled, [Is].True)
        Assert.That(offset.Text, [Is].EqualTo("0"))
        offset.Text = "-1200"
        leave.Invoke(offset, {EventArgs.Empty})
        Assert.That(offset.Text, [Is].EqualTo("-1200"))

        For Each wrong In {"12.5", "123456", "abc"}
            offset.Text = wrong
            Using boxes As New MessageBoxWatcher()
                leave.Invoke(offset, {EventArgs.Empty})
                Assert.That(boxes.Texts.Count, [Is].EqualTo(1), wrong)
            End Using
            Assert.That(offset.Text, [Is].EqualTo("0"), wrong)
        Next
    End Sub
End Class
