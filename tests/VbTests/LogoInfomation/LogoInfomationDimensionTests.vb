Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports LogoInfomation
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 068 LogoInfomation's dimension, view and tag jobs that need no licence: the host's own dimension tools
''' (对齐 … 坐标) posted to run after the command, hiding picked members (隐藏构件), detail views of picked members
''' (构件大样), sections (剖面), numbering members by level (板钢筋绘图) and the rebar tags' refusals (钢筋标记, 复合一), on small
''' models in the Revit stand-in.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LogoInfomationDimensionTests
    Private Shared ReadOnly Model As XElement =
        <Model version="2019">
            <Level id="2" name="F1" elevation="0"/>
            <ViewPlan id="22" name="一层结构平面" level="2"/>
            <ViewFamilyType id="25" name="三维视图" family="ThreeDimensional"/>
            <WallType id="4" name="墙200" width="200"/>
            <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,0,0" to="6000,0,0"/></Wall>
            <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="结构" type="Integer" value="1"/><Line from="0,4000,0" to="6000,4000,0"/></Wall>
        </Model>

    <TearDown>
    Public Sub CloseWindows()
        For Each f In OpenFormsNow()
            f.Close()
        Next
    End Sub

    ''' <summary>对齐, 线性, 角度, 半径, 直径, 弧长, 高程点, 坡度, 坐标: each command posts its own tool of the host, which the
    ''' user then places once the command has ended.</summary>
    <Test>
    Public Sub EachDimensionCommandPostsItsOwnToolOfTheHost()
        Dim doc As Document = Open(Model)
        Dim commands As New Dictionary(Of IExternalCommand, PostableCommand) From {
            {New AlignedDimensionClass(), PostableCommand.AlignedDimension}, {New LinearDimensionClass(), PostableCommand.LinearDimension},
            {New AngularDimensionClass(), PostableCommand.AngularDimension}, {New RadialDimensionClass(), PostableCommand.RadialDimension},
            {New DiameterDimensionClass(), PostableCommand.DiameterDimension}, {New ArcLengthDimensionClass(), PostableCommand.ArcLengthDimension},
            {New SpotElevationClass(), PostableCommand.SpotElevation}, {New SpotSlopeClass(), PostableCommand.SpotSlope},
            {New SpotCoordinateClass(), PostableCommand.SpotCoordinate}}
        For Each pair In commands
            Dim ui As New UIApplication(doc.Application)
            Assert.That(pair.Key.Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(ui.PostedCommands.Select(Function(c) c.Id), [Is].EqualTo({RevitCommandId.LookupPostableCommandId(pair.Value).Id}), pair.Key.GetType().Name)
        Next
    End Sub

    ''' <summary>隐藏构件: the picked members are hidden in the active view, round after round until the user presses Esc
    ''' (here: picks nothing); the others stay shown.</summary>
    <Test>
    Public Sub HideElementsHidesThePickedMembersInTheActiveView()
        Dim doc As Document = Open(Model)
        Dim ui As New UIApplication(doc.Application)
        Dim view As View = doc.ActiveView
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        ' the next round's pick: nothing (Esc)
        Dim rounds = 0
        Dim nextRound As EventHandler(Of Autodesk.Revit.DB.Events.DocumentChangedEventArgs) =
            Sub()
                rounds += 1
                ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId))
            End Sub
        AddHandler doc.Application.DocumentChanged, nextRound
        Try
            Assert.That(New HideElementsExecute().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Finally
            RemoveHandler doc.Application.DocumentChanged, nextRound
        End Try
        Assert.That(rounds, [Is].EqualTo(1))
        Assert.That(doc.GetElement(New ElementId(5)).IsHidden(view), [Is].True)
        Assert.That(doc.GetElement(New ElementId(6)).IsHidden(view), [Is].False)
    End Sub

    ''' <summary>复合一 refuses outside a 3D view, and when the user picks no member (the rebar hidden for the pick is
    ''' shown again first).</summary>
    <Test>
    Public Sub CompoundTagAsksForA3DViewAndAPickedMember()
        Dim doc As Document = Open(Model)
        Dim ui As New UIApplication(doc.Application)
        Using watcher As New MessageBoxWatcher()
            Assert.That(New TagCompoundClass1().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Failed))
            Assert.That(watcher.Texts, [Is].EqualTo({"请先转到三维视图"}))
        End Using
        Dim view3d As View3D = Nothing
        Change(doc, Sub() view3d = View3D.CreateIsometric(doc, New ElementId(25)))
        ui.ActiveUIDocument.ActiveView = view3d
        Using watcher As New MessageBoxWatcher()
            Assert.That(New TagCompoundClass1().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Failed))
            Assert.That(watcher.Texts, [Is].EqualTo({"请需要选择标注的构件"}))
        End Using
    End Sub
    ''' <summary>板钢筋绘图 (LogoFloorClass → TagFrm): the members of the kinds ticked for a level are numbered in their
    ''' 标记, a row at a time from left to right - rows from the top down with no project setting, from the bottom up
    ''' with the kind's prefix (墙1 …) as the project sets (Prj_TagInformation's 5th and 8th rows).</summary>
    <Test>
    Public Sub FloorLogoNumbersTheTickedMembersRowByRow()
        Dim folder = Path.Combine(Path.GetTempPath(), "logo-floor-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim dbFile = Path.Combine(folder, "MainDB.sdf")
        Using engine As New SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="22" name="一层结构平面" level="2"/>
                <%= From i In Enumerable.Range(0, 5) Let n = {"楼板编号标记", "柱编号标记", "墙编号标记", "梁编号标记", "其它族类型标记"}(i)
                    Select <Family id=<%= 30 + 2 * i %> name=<%= n %> category="OST_GenericAnnotation"><Symbol id=<%= 31 + 2 * i %> name=<%= n %>/></Family> %>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" value=""/><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" value=""/><Line from="0,4000,0" to="6000,4000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Param name="标记" value=""/><Line from="8000,0,0" to="12000,0,0"/></Wall>
            </Model>)
        Dim marks = Function() {5, 6, 7}.Select(Function(i) doc.GetElement(New ElementId(i)).LookupParameter("标记").AsString()).ToArray()
        Dim run = Sub()
                      Dim timer As New Timer With {.Interval = 50}
                      AddHandler timer.Tick, Sub()
                                                 Dim frm = OpenFormsNow().OfType(Of TagFrm)().FirstOrDefault()
                                                 If frm Is Nothing OrElse Not frm.Visible Then Return
                                                 timer.Stop()
                                                 frm.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "墙").Checked = True
                                                 frm.AcceptButton.PerformClick()
                                             End Sub
                      timer.Start()
                      Using watcher As New MessageBoxWatcher()
                          Assert.That(New LogoFloorClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                          Assert.That(watcher.Texts.Last(), Does.StartWith("标记生成成功"))
                      End Using
                      timer.Dispose()
                  End Sub
        Try
            Assert.That(db.ExecSQLPara("create table Prj_TagInformation (PrjName nvarchar(50), prjvalue nvarchar(50))", True, ""), [Is].True)
            Call New SqlDbOperating.InitClass().Init(db)
            run()
            Assert.That(marks(), [Is].EqualTo({"2", "1", "3"}))

            For Each v In {"0", "0", "0", "0", "1", "1", "0", "1"}
                db.SqlParameters.Clear()
                db.SqlParameters.Add(v)
                Assert.That(db.ExecSQLPara("insert into Prj_TagInformation (PrjName, prjvalue) values('x', ?)", True, ""), [Is].True)
            Next
            run()
            Assert.That(marks(), [Is].EqualTo({"墙1", "墙3", "墙2"}))
        Finally
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
            Directory.Delete(folder, True)
        End Try
    End Sub

    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>剖面 (CreateViewSectionClass → CreateSectionFrm): OK checks the far-clip length and the top and bottom
    ''' heights, then posts the host's section tool with the section's settings armed for the new section; one window
    ''' only.</summary>
    <Test>
    Public Sub ViewSectionPostsTheSectionToolWithTheEnteredRange()
        Dim doc As Document = Open(Model)
        Dim ui As New UIApplication(doc.Application)
        Dim data As New ExternalCommandData(ui)
        Assert.That(New CreateViewSectionClass().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(New CreateViewSectionClass().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of CreateSectionFrm)().Single()
        Dim ok = Find(Of Button)(frm, "BtnOk")
        Try
            Using watcher As New MessageBoxWatcher()
                Find(Of TextBox)(frm, "TextBox1").Text = ""
                ok.PerformClick()
                Find(Of TextBox)(frm, "TextBox1").Text = "800"
                Find(Of ComboBox)(frm, "CmbUp").Text = "3000"
                Find(Of ComboBox)(frm, "cmbDown").Text = "3000"
                ok.PerformClick()
                Assert.That(watcher.Texts, [Is].EqualTo({"请输入远裁剪长度", "顶高度和底高度的值不能一样"}))
            End Using
            Assert.That(ui.PostedCommands, [Is].Empty)
            Find(Of ComboBox)(frm, "cmbDown").Text = "自动判断"
            ok.PerformClick()
            Assert.That(ui.PostedCommands.Select(Function(c) c.Id), [Is].EqualTo({RevitCommandId.LookupPostableCommandId(PostableCommand.CreateSectionType).Id}))
            Assert.That({ViewSectionUpdater.IsOpen, ViewSectionUpdater.length, ViewSectionUpdater.upValue, ViewSectionUpdater.downValue},
                        [Is].EqualTo({True, 800.0, "3000", "自动判断"}))
        Finally
            ViewSectionUpdater.IsOpen = False
            ViewSectionUpdater.length = 500
            ViewSectionUpdater.upValue = ""
            ViewSectionUpdater.downValue = ""
        End Try
    End Sub

    ''' <summary>剖面: top and bottom heights that are one number written two ways are refused as equal, as the same
    ''' text is, and no section is armed.</summary>
    <Test>
    Public Sub ViewSectionRefusesTheSameHeightWrittenTwoWays()
        Dim doc As Document = Open(Model)
        Dim ui As New UIApplication(doc.Application)
        Assert.That(New CreateViewSectionClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of CreateSectionFrm)().Single()
        Try
            Using watcher As New MessageBoxWatcher()
                Find(Of TextBox)(frm, "TextBox1").Text = "800"
                Find(Of ComboBox)(frm, "CmbUp").Text = "3000"
                Find(Of ComboBox)(frm, "cmbDown").Text = "3000.0"
                Find(Of Button)(frm, "BtnOk").PerformClick()
                Assert.That(watcher.Texts, [Is].EqualTo({"顶高度和底高度的值不能一样"}))
            End Using
            Assert.That(ui.PostedCommands, [Is].Empty)
        Finally
            ViewSectionUpdater.IsOpen = False
            ViewSectionUpdater.length = 500
            ViewSectionUpdater.upValue = ""
            ViewSectionUpdater.downValue = ""
        End Try
    End Sub

    ''' <summary>构件大样 (PartDetailViewExecute): each round's picked members get a callout of the plan over their box
    ''' (3 feet wider each way) at 1:10, which hides the other members there but shows the picked members' rebar, and
    ''' is named in the rename dialog; the rounds end when the user picks nothing (Esc).</summary>
    <Test>
    Public Sub PartDetailViewMakesACalloutShowingThePickedMemberAndItsRebar()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="22" name="一层结构平面" level="2"/>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,500,0" to="6000,500,0"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim bars As New List(Of ElementId)
        Change(doc, Sub()
                        Dim barType = RebarBarType.Create(doc)
                        For Each wallId In {5, 8}
                            Dim y = If(wallId = 5, 0, 500) * Mm
                            bars.Add(Rebar.CreateFromCurves(doc, RebarStyle.Standard, barType, Nothing, Nothing, doc.GetElement(New ElementId(wallId)), XYZ.BasisY,
                                {Line.CreateBound(New XYZ(100 * Mm, y, 1500 * Mm), New XYZ(5900 * Mm, y, 1500 * Mm))}, RebarHookOrientation.Left, RebarHookOrientation.Left, True, True).Id)
                        Next
                    End Sub)
        Dim viewsBefore = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElementIds().ToList()
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim rename = OpenFormsNow().OfType(Of ViewRenameForm)().FirstOrDefault()
                                   If rename Is Nothing OrElse Not rename.Visible Then Return
                                   timer.Stop()
                                   ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId))   ' the next round: Esc
                                   Find(Of TextBox)(rename, "txtNewName").Text = "Q1 大样"
                                   Find(Of Button)(rename, "btnOk").PerformClick()
                               End Sub
        timer.Start()
        Assert.That(New PartDetailViewExecute().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        timer.Dispose()

        Dim callout = New FilteredElementCollector(doc).OfClass(GetType(View)).Cast(Of View)().Single(Function(v) Not viewsBefore.Contains(v.Id))
        Assert.That({callout.Name, callout.Scale.ToString(), callout.DetailLevel.ToString()}, [Is].EqualTo({"Q1 大样", "10", "Medium"}))
        Dim box = callout.CropBox
        Assert.That({box.Min.X * 304.8, box.Min.Y * 304.8, box.Max.X * 304.8, box.Max.Y * 304.8},
                    [Is].EqualTo({-914.4, -1014.4, 6914.4, 1014.4}).Within(0.001))
        Assert.That({5, 6, 8}.Select(Function(i) doc.GetElement(New ElementId(i)).IsHidden(callout)), [Is].EqualTo({False, False, True}))
        Assert.That(bars.Select(Function(b) doc.GetElement(b).IsHidden(callout)), [Is].EqualTo({False, True}))
        Assert.That(CType(doc.GetElement(bars(0)), Rebar).IsUnobscuredInView(callout), [Is].True)
    End Sub

    ''' <summary>钢筋标记 (CreateRebarTagClass) locks the 3D view it tags in: a 3D view whose name holds a brace can't be
    ''' locked (the host's own {3D} view), so the command stops before the first pick.</summary>
    <Test>
    Public Sub RebarTagRefusesA3DViewWithABraceInItsName()
        Dim doc As Document = Open(Model)
        Dim ui As New UIApplication(doc.Application)
        Dim view3d As View3D = Nothing
        Change(doc, Sub() view3d = View3D.CreateIsometric(doc, New ElementId(25)))
        ui.ActiveUIDocument.ActiveView = view3d
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Using watcher As New MessageBoxWatcher()
            Assert.That(New CreateRebarTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(watcher.Texts, [Is].EqualTo({"当前视图包含特殊符号不能锁定！请切换视图"}))
        End Using
    End Sub

    ''' <summary>构件大样 from a view that is no plan: the floor dialog comes first and opens the chosen floor's plan, where
    ''' the callout is made; closing the dialog ends the command with nothing made.</summary>
    <Test>
    Public Sub PartDetailViewOutsideAPlanOpensTheChosenFloorsPlanFirst()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewPlan id="22" name="F1" level="2"/>
                <ViewPlan id="23" name="F2" level="3"/>
                <ViewFamilyType id="25" name="三维视图" family="ThreeDimensional"/>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="3" baseOffset="0" height="3000"><Line from="0,0,3000" to="6000,0,3000"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim view3d As View3D = Nothing
        Change(doc, Sub() view3d = View3D.CreateIsometric(doc, New ElementId(25)))
        Dim viewsBefore = New FilteredElementCollector(doc).OfClass(GetType(View)).ToElementIds().ToList()
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})
        Dim answer As Action(Of Form) = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f In OpenFormsNow().Where(Function(x) x.Visible AndAlso x.GetType().Name <> "MessageBoxForm").ToList()
                                       If TypeOf f Is ViewRenameForm Then
                                           ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId))   ' the next round: Esc
                                           Find(Of Button)(f, "btnOk").PerformClick()
                                       ElseIf TypeOf f Is FuncIxreVik.SelectFloorForm Then
                                           answer(f)
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            Using New MessageBoxWatcher()
                ' closed: nothing is made
                ui.ActiveUIDocument.ActiveView = view3d
                answer = Sub(f) Find(Of Button)(f, "BtnClose").PerformClick()
                Assert.That(New PartDetailViewExecute().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Assert.That(New FilteredElementCollector(doc).OfClass(GetType(View)).GetElementCount(), [Is].EqualTo(viewsBefore.Count))
                ' F2 chosen
                answer = Sub(f)
                             Dim grid = Find(Of DataGridView)(f, "DGVLevel")
                             grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(1).Value) = "F2").Selected = True
                             Find(Of Button)(f, "BtnOpen").PerformClick()
                         End Sub
                Assert.That(New PartDetailViewExecute().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            End Using
        Finally
            timer.Dispose()
        End Try
        Assert.That(ui.ActiveUIDocument.ActiveView.Id, [Is].EqualTo(New ElementId(23)))
        Dim callout = New FilteredElementCollector(doc).OfClass(GetType(View)).Cast(Of View)().Single(Function(v) Not viewsBefore.Contains(v.Id))
        Assert.That(CType(callout, ViewPlan).GenLevel.Name, [Is].EqualTo("F2"))
    End Sub
End Class
