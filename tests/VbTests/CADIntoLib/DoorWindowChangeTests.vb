Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 门窗洞转化 (069 ChangleMCDForm, opened by DoorChangeCmd once its licence check has passed): 一键转化 (ChangZD) reads
    ''' the door/window labels and outlines of the drawing (MCDLogicServe finds each opening's centre line: a door by its
    ''' swing arc and leaf), matches each label to an opening line and the opening to a wall of the plan (MCDChangleClass),
    ''' and places a door or window of the label's type in that wall, the type sized by the label.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class DoorWindowChangeTests

        ''' <summary>Whether the last conversion left the check list (InspectForm) open.</summary>
        Private Shared CheckListOpened As Boolean

        ''' <summary>The plan with a 200 wall along X from (0,0) to (6000,0), the door family CX门 and the window family
        ''' CX窗 (one type each), the drawing linked (outlines on MCD, labels on MCD_NAME) and the form opened on those layers
        ''' as the command opens it, converting (一键转化, or 框选转化 in the box given, mm); gives each door/window as
        ''' "category type host (x,y,z) width x height" in mm.</summary>
        Private Shared Function Convert(expected As String, box As Double(), ParamArray entities As String()) As List(Of String)
            Dim drawing As New MepDrawing({
                <WallType id="30" name="常规 - 200mm" width="200"><Param name="厚度" type="Length" value="200"/></WallType>,
                <Wall id="40" type="30" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0" height="3600"><Line from="0,0,0" to="6000,0,0"/></Wall>,
                <Family id="50" name="CX门" category="OST_Doors">
                    <Symbol id="51" name="单扇门"><Param name="宽度" type="Length" value="900"/><Param name="高度" type="Length" value="2000"/></Symbol>
                </Family>,
                <Family id="60" name="CX窗" category="OST_Windows">
                    <Symbol id="61" name="普通窗"><Param name="宽度" type="Length" value="1200"/><Param name="高度" type="Length" value="1500"/></Symbol>
                </Family>})
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.ChangleMCDForm()
            form.Init(New Collection From {drawing.Layer("MCD_NAME")}, New Collection From {drawing.Layer("MCD")}, drawing.Layers)
            Call New CADIntoLibIxreVik.DoorChangeCmd().CreatDataSaveClass(form)
            Try
                form.Show()
                If box Is Nothing Then
                    Using boxes As New MessageBoxWatcher()
                        Assert.That(CType(form, FuncIxreVik.BaseFormInterFace).ChangZD(), [Is].True)
                        Assert.That(boxes.Texts.First(), Does.StartWith(expected))
                    End Using
                Else
                    form.PickBoxChange(New Autodesk.Revit.UI.Selection.PickedBox With {
                        .Min = New XYZ(box(0) / 304.8, box(1) / 304.8, 0), .Max = New XYZ(box(2) / 304.8, box(3) / 304.8, 0)})
                    Assert.That(FuncIxreVik.PubModule.m_Handler.statusPrompt, Does.StartWith(expected))
                End If
            Finally
                form.Dispose()
                ' the check list (InspectForm) that a run with failures opens
                CheckListOpened = False
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.InspectForm)().ToList()
                    CheckListOpened = True
                    f.Close()
                Next
            End Try
            Return drawing.Elements(Of FamilyInstance)().Select(
                Function(fi)
                    Dim p As XYZ = CType(fi.Location, LocationPoint).Point
                    Return fi.Category.Name & " " & fi.Symbol.Name & " " & fi.Host.Id.IntegerValue &
                        $" ({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)},{Math.Round(p.Z * 304.8)}) " &
                        Math.Round(fi.Symbol.LookupParameter("宽度").AsDouble() * 304.8) & "x" & Math.Round(fi.Symbol.LookupParameter("高度").AsDouble() * 304.8)
                End Function).ToList()
        End Function

        Private Shared Function DxfArc(layer As String, x As Double, y As Double, r As Double, startAngle As Double, endAngle As Double) As String
            Return String.Format("0\nARC\n8\n{0}\n10\n{1}\n20\n{2}\n30\n0\n40\n{3}\n50\n{4}\n51\n{5}\n", layer, x, y, r, startAngle, endAngle)
        End Function

        Private Shared Function DxfText(layer As String, x As Double, y As Double, text As String, angle As Double) As String
            Return String.Format("0\nTEXT\n8\n{0}\n10\n{1}\n20\n{2}\n30\n0\n40\n300\n1\n{3}\n50\n{4}\n", layer, x, y, text, angle)
        End Function

        <Test>
        Public Sub ADoorSwingInTheWallWithItsLabelBecomesADoorOfTheLabelsTypeAndSizeInThatWall()
            ' the opening from x=2000 to 3000 on the wall's centre line: the leaf from the hinge (2000,0) to (2000,1000) and
            ' its swing from (3000,0); the label M1021 (1000 wide, 2100 high) beside it
            Dim doors = Convert("成功识别1个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 2000, 0, 2000, 1000), DxfArc("MCD", 2000, 0, 1000, 0, 90),
                                MepDrawing.DxfText("MCD_NAME", 2200, 250, "M1021"))
            Assert.That(doors, [Is].EqualTo({"Doors M1021 40 (2500,0,0) 1000x2100"}))
            Assert.That(CheckListOpened, [Is].False)
        End Sub

        ''' <summary>A window is four parallel lines across the wall (MCDLogicServe pairs lines no more than 200 apart and
        ''' takes the centre line between the outermost two); it is placed 800 above the level.</summary>
        <Test>
        Public Sub FourParallelLinesAcrossTheWallBecomeAWindowOnTheWallCentreLine800AboveTheLevel()
            Dim windows = Convert("成功识别1个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 3500, 33, 4700, 33), MepDrawing.DxfLine("MCD", 3500, -100, 4700, -100),
                                  MepDrawing.DxfLine("MCD", 3500, 100, 4700, 100), MepDrawing.DxfLine("MCD", 3500, -33, 4700, -33),
                                  MepDrawing.DxfText("MCD_NAME", 3800, 250, "C1215"))
            Assert.That(windows, [Is].EqualTo({"Windows C1215 40 (4100,0,800) 1200x1500"}))
        End Sub

        ''' <summary>A label that writes its size out (width x height, with x, X, × or *) sizes the type by it; a label of
        ''' digits only (M1021) reads two digits of width and the rest of height, in hundreds.</summary>
        <Test>
        Public Sub ALabelWithItsSizeWrittenOutSizesTheTypeByIt()
            Dim doors = Convert("成功识别1个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 2000, 0, 2000, 1000), DxfArc("MCD", 2000, 0, 1000, 0, 90),
                                MepDrawing.DxfText("MCD_NAME", 2200, 250, "FM950×2050"))
            Assert.That(doors, [Is].EqualTo({"Doors FM950×2050 40 (2500,0,0) 950x2050"}))
        End Sub

        ''' <summary>A label that no opening runs along is tried again against the openings it stands across (within 2°).
        ''' </summary>
        <Test>
        Public Sub ALabelWrittenAcrossTheOpeningStillFindsIt()
            Dim doors = Convert("成功识别1个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 2000, 0, 2000, 1000), DxfArc("MCD", 2000, 0, 1000, 0, 90),
                                DxfText("MCD_NAME", 2500, 150, "M1021", 90))
            Assert.That(doors, [Is].EqualTo({"Doors M1021 40 (2500,0,0) 1000x2100"}))
        End Sub

        ''' <summary>An opening that lies in no wall of the plan makes nothing: it and its label go to the check list.</summary>
        <Test>
        Public Sub AnOpeningOutsideEveryWallMakesNoDoorAndGoesToTheCheckList()
            Dim doors = Convert("成功识别0个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 2000, 3000, 2000, 4000), DxfArc("MCD", 2000, 3000, 1000, 0, 90),
                                MepDrawing.DxfText("MCD_NAME", 2200, 3250, "M1021"))
            Assert.That(doors, [Is].Empty)
            Assert.That(CheckListOpened, [Is].True)
        End Sub

        ''' <summary>框选转化 takes only the labels and outlines that reach into the box picked.</summary>
        <Test>
        Public Sub ABoxPickedConvertsOnlyWhatReachesIntoIt()
            Dim made = Convert("成功识别1个门窗洞", {3300, -500, 5000, 600},
                               MepDrawing.DxfLine("MCD", 2000, 0, 2000, 1000), DxfArc("MCD", 2000, 0, 1000, 0, 90), MepDrawing.DxfText("MCD_NAME", 2200, 250, "M1021"),
                               MepDrawing.DxfLine("MCD", 3500, -100, 4700, -100), MepDrawing.DxfLine("MCD", 3500, 100, 4700, 100),
                               MepDrawing.DxfText("MCD_NAME", 3800, 250, "C1215"))
            Assert.That(made, [Is].EqualTo({"Windows C1215 40 (4100,0,800) 1200x1500"}))
        End Sub

        ''' <summary>A label that a text beside it would lengthen past ten characters keeps its own text.</summary>
        <Test>
        Public Sub ALabelThatATextBesideItWouldLengthenPastTenCharactersKeepsItsOwnText()
            Dim doors = Convert("成功识别1个门窗洞", Nothing, MepDrawing.DxfLine("MCD", 2000, 0, 2000, 1000), DxfArc("MCD", 2000, 0, 1000, 0, 90),
                                MepDrawing.DxfText("MCD_NAME", 1000, 250, "乙级防火门甲"), MepDrawing.DxfText("MCD_NAME", 2200, 250, "M1021"))
            Assert.That(doors, [Is].EqualTo({"Doors M1021 40 (2500,0,0) 1000x2100"}))
        End Sub
    End Class
End Namespace
