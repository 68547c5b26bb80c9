Imports System.IO
Imports Autodesk.Revit.UI
Imports NUnit.Framework

''' <summary>
''' The add-in's start and its database link (038 UpdateConnectionClass), as a user meets them: the example
''' host starts the add-in from its manifest (RibbonAddClass.OnStartup reads the shipped Areaconfig.ini and
''' TabConfiguration.xml), makes a new project, and shows the ribbon in its window, where a click runs the command.
''' The licence stand-ins refuse, so the tabs of the licensed disciplines stay locked, as the start leaves them.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AddInStartTests
    Private host As RevitHost.Host
    Private window As RevitHost.HostWindow
    Private addInFolder As String
    Private ReadOnly startMessages As New List(Of String)
    Private linkedDocument As Autodesk.Revit.DB.Document

    ''' <summary>Writes the manifest the installer writes (050 CopyApp), for the add-in of this folder.</summary>
    Friend Shared Function WriteManifest(addInFolder As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "AddInStart" & Guid.NewGuid().ToString("N"), "Addins", "2019")
        Directory.CreateDirectory(folder)
        Dim manifest = Path.Combine(folder, "Ixrevik.addin")
        File.WriteAllText(manifest,
            <RevitAddIns>
                <AddIn Type="Application">
                    <Name>External Tool</Name>
                    <Assembly><%= Path.Combine(addInFolder, "UIClassIxrevik.dll") %></Assembly>
                    <AddInId>e0a2d7a5-030b-4d4e-8689-8406903ea988</AddInId>
                    <FullClassName>UIClassIxrevik.RibbonAddClass</FullClassName>
                </AddIn>
            </RevitAddIns>.ToString())
        Return manifest
    End Function

    <OneTimeSetUp>
    Public Sub StartTheAddIn()
        addInFolder = Path.GetDirectoryName(GetType(UIClassIxrevik.RibbonAddClass).Assembly.Location)
        ' 038 ships its data folder beside itself (data\dataDefault, and 081's blank drawing in data\default); the
        ' test folder drops that folder, as 081's databases in it collide with 067's Data\Default under MONO_IOMAP,
        ' so it is put back for this fixture
        Dim shipped = Path.Combine(addInFolder, "..", "..", "..", "..", "..", "081_DALVONO", "src", "data", "default")
        Directory.CreateDirectory(Path.Combine(addInFolder, "data", "dataDefault"))
        Directory.CreateDirectory(Path.Combine(addInFolder, "data", "default"))
        For Each blank In Directory.GetFiles(shipped, "CadEmpty.*")
            File.Copy(blank, Path.Combine(addInFolder, "data", "default", Path.GetFileName(blank)), True)
        Next
        Using watcher As New MessageBoxWatcher()
            host = New RevitHost.Host("2019")
            For Each addIn In RevitHost.Host.ReadManifest(WriteManifest(addInFolder))
                Assert.That(host.StartAddIn(addIn), [Is].Null)
            Next
            host.RaiseApplicationInitialized()
            host.Open(Nothing)
            ' the drawing that the new project's database link made starts the dongle timer (073)
            GraphicsMathLib.PubModule.CadObj.Lock()
            linkedDocument = FuncIxreVik.PubModule.doc
            window = New RevitHost.HostWindow(host)
            window.Show()
            Application.DoEvents()
            startMessages.AddRange(watcher.Texts)
        End Using
    End Sub

    <OneTimeTearDown>
    Public Sub CloseTheHost()
        window?.Close()
        Directory.Delete(Path.Combine(addInFolder, "data"), True)
    End Sub

    Private Function Page(name As String) As TabPage
        Return window.Ribbon.TabPages.Cast(Of TabPage)().Single(Function(p) p.Text = name)
    End Function

    Private Function Items(tab As String, panel As String) As List(Of ToolStripItem)
        Dim box = Page(tab).Controls(0).Controls.Cast(Of GroupBox)().Single(Function(b) b.Text = panel)
        Return CType(box.Controls(0), ToolStrip).Items.Cast(Of ToolStripItem)().ToList()
    End Function

    <Test>
    Public Sub StartBuildsTheShippedRibbonLockedByLicenceAndLinksTheNewProject()
        Assert.That(startMessages, [Is].Empty)
        ' the add-in's tabs stand together from the 11th place on, between the host's own
        Dim tabs = Autodesk.Windows.ComponentManager.Ribbon.Tabs.Select(Function(t) t.Name).ToList()
        Assert.That(tabs.Skip(9).Take(8), [Is].EqualTo({"View", "项目", "土建建模", "安装建模", "钢筋", "图纸", "道路桥梁", "Manage"}))
        Assert.That(window.Ribbon.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text),
                    [Is].EqualTo({"项目", "土建建模", "安装建模", "钢筋", "图纸", "道路桥梁"}))
        Assert.That(Page("项目").Controls(0).Controls.Cast(Of GroupBox)().Select(Function(b) b.Text),
                    [Is].EqualTo({"项目数据", "工程设置", "构件属性", "族库", "帮助", "其他"}))
        ' a button runs <AssemblyName>.<ClassName> from the add-in's folder; "/" in a text breaks the line
        Dim update = CType(Items("项目", "项目数据")(0).Tag, PushButton)
        Assert.That(update.ItemText, [Is].EqualTo("数据库" & vbCrLf & "重新连接"))
        Assert.That(update.ClassName, [Is].EqualTo("UIClassIxrevik.UpdateConnectionClass"))
        Assert.That(update.AssemblyName, [Is].EqualTo(addInFolder & "\UIClassIxrevik.dll"))
        ' stacked items, pull-down and split buttons
        Assert.That(Items("项目", "工程设置").Select(Function(i) i.Name), [Is].EqualTo({"NewFormProj", "NewFormProj2", "NewGDFormProj", "AZSetSectionProject", "SetSectionProject", "TJSetSectionProject"}))
        Dim manuals = CType(Items("项目", "帮助")(0), ToolStripDropDownButton)
        Assert.That(manuals.DropDownItems.Count, [Is].EqualTo(6))
        Assert.That(CType(Items("图纸", "尺寸标注")(0), ToolStripSplitButton).DropDownItems.Count, [Is].EqualTo(6))
        ' without a licence the disciplines' tabs are locked; the general one is not
        Assert.That(Page("项目").Enabled, [Is].True)
        For Each locked In {"土建建模", "安装建模", "钢筋", "图纸", "道路桥梁"}
            Assert.That(Page(locked).Enabled, [Is].False, locked)
        Next
        ' the model watchers are registered, and the host's unjoin command is bound
        Dim addInId As New Autodesk.Revit.DB.AddInId(New Guid("e0a2d7a5-030b-4d4e-8689-8406903ea988"))
        Assert.That(Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(New RevitLibIxreVik.ElementParameterUpdater(addInId).GetUpdaterId()))
        Assert.That(Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(New RevitLibIxreVik.ElementUpdater(addInId).GetUpdaterId()))
        Assert.That(RevitCommandId.LookupPostableCommandId(PostableCommand.UnjoinElement).HasBinding)
        ' the new project's data starts from the blank drawing, in the add-in's data\dataDefault\MainDB
        For Each ext In {"DAD", "DAI", "DAX", "DAM"}
            Assert.That(File.Exists(Path.Combine(addInFolder, "data", "dataDefault", "MainDB", "CadEmpty." & ext)), ext)
            Assert.That(File.Exists(Path.Combine(addInFolder, "data", "dataDefault", "MainDB", "CAD", "CadEmpty." & ext)), ext)
        Next
        Assert.That(linkedDocument, [Is].SameAs(host.ActiveDocument))
    End Sub

    <Test>
    Public Sub ClickOnUpdateConnectionRelinksTheProjectDatabase()
        FuncIxreVik.PubModule.doc = Nothing
        CADIntoLibIxreVik.PubModule.ProjectPath = ""
        Using watcher As New MessageBoxWatcher()
            Items("项目", "项目数据")(0).PerformClick()
            GraphicsMathLib.PubModule.CadObj.Lock()
            Application.DoEvents()
            Assert.That(watcher.Texts, [Is].EqualTo({"数据库重新连接成功！"}))
        End Using
        Assert.That(FuncIxreVik.PubModule.doc, [Is].SameAs(host.ActiveDocument))
        Assert.That(CADIntoLibIxreVik.PubModule.m_doc, [Is].SameAs(host.ActiveDocument))
        Assert.That(CADIntoLibIxreVik.PubModule.ProjectPath.Replace("\", "/"), Does.EndWith("/data/dataDefault//项目1/"))
        ' the click went past PreviewExecute: with no licence the locked tabs stay locked
        Assert.That(Page("土建建模").Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub AProjectOpenedAfterTheNewOneIsLinkedToItsOwnDatabase()
        Dim model = Path.Combine(Path.GetTempPath(), "AddInStart" & Guid.NewGuid().ToString("N"), "二号楼.rvt")
        Directory.CreateDirectory(Path.GetDirectoryName(model))
        Call <Model version="2019"><Level id="1" name="F1" elevation="0"/></Model>.Save(model)
        Dim opened As Autodesk.Revit.DB.Document = Nothing
        Try
            Using watcher As New MessageBoxWatcher()
                opened = host.Open(model)
                GraphicsMathLib.PubModule.CadObj.Lock()
            End Using
            Assert.That(CADIntoLibIxreVik.PubModule.ProjectPath.Replace("\", "/"), Does.EndWith("/data/dataDefault//二号楼/"))
        Finally
            ' the new project is the active one again, linked as the 项目数据 click links it
            opened?.Close(False)
            Call New UIClassIxrevik.RibbonAddClass().InitSqlDb(host.ActiveDocument)
        End Try
    End Sub

    ''' <summary>尺寸标注 (068) 线性 then 角度, run by the host from the (locked) 图纸 tab's buttons: each posts its tool of
    ''' the host, which the host takes when the command returns, so the second post is taken too.</summary>
    <Test>
    Public Sub TwoDimensionCommandsInARowEachPostTheirToolOfTheHost()
        Dim tools = CType(Items("图纸", "尺寸标注")(0), ToolStripSplitButton).DropDownItems
        For Each name In {"LinearDimensionClass", "AngularDimensionClass"}
            Dim message As String = Nothing
            Assert.That(host.RunCommand(CType(tools(name).Tag, PushButton), message), [Is].EqualTo(Result.Succeeded), message)
        Next
    End Sub

    ''' <summary>钢筋线查看 (040 ViewRebarCurveExecute, from the locked 钢筋 tab's button) with nothing picked: the user's
    ''' cancel leaves the command, and the host counts it as cancelled.</summary>
    <Test>
    Public Sub RebarCurveViewWithNothingPickedIsCancelled()
        Dim button = CType(Items("钢筋", "钢筋查看").Single(Function(i) i.Name = "ViewRebarCurveExecute").Tag, PushButton)
        Dim message As String = Nothing
        Assert.That(host.RunCommand(button, message), [Is].EqualTo(Result.Cancelled), message)
    End Sub
End Class
