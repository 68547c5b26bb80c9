Imports System.IO
Imports System.Reflection
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 风管阀件 (041 AZDuctAccessory), which runs 012 DorsaTo's tools (AZCommTools): the window lists the
''' thumbnails of the family library's 风管阀件 folder; a double-click loads the family of that name into the model
''' through the external event ExecuteEventLoadFamily and asks the host to place it.
''' </summary>
<TestFixture>
Public Class DorsaToFamilyPlacementTests
    Private folder As String

    <OneTimeSetUp>
    Public Sub Library()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        folder = Path.Combine(Path.GetDirectoryName(GetType(DorsaTo.DuctAccessoryFrm).Assembly.Location), "RFA", "2019", "风管阀件")
        Directory.CreateDirectory(folder)
        For Each name In {"防火阀", "止回阀"}
            Using bmp As New Bitmap(8, 8)
                bmp.Save(Path.Combine(folder, name & ".png"), Imaging.ImageFormat.Png)
            End Using
            Dim model = <Model version="2019">
                            <Family id="2" name=<%= name %> category="OST_DuctAccessory"><Symbol id="3" name="默认"/></Family>
                        </Model>
            model.Save(Path.Combine(folder, name & ".rfa"))
        Next
    End Sub

    <OneTimeTearDown>
    Public Sub RemoveLibrary()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>A control of the window by its field name.</summary>
    Private Shared Function Field(frm As Form, name As String) As Object
        Return frm.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(frm)
    End Function

    <Test>
    Public Sub ADoubleClickedThumbnailLoadsItsFamily()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                       </Model>, "Ducts")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        ' the window is shown owned by the host's main window
        Dim host = ElteNexWindows.HostWindow()
        Dim listed As List(Of String) = Nothing
        Dim filtered As List(Of String) = Nothing
        DorsaToWiringTests.RunModeless(Of DorsaTo.DuctAccessoryFrm)(New AZAllExecuteCommand.AZDuctAccessory(), data,
            Sub(frm)
                Dim list = CType(Field(frm, "listView1"), ListView)
                listed = list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t).ToList()
                CType(Field(frm, "txtName"), TextBox).Text = "防火"
                CType(Field(frm, "btnFind"), Button).PerformClick()
                filtered = list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                Dim at = list.Items(0).Bounds
                frm.GetType().GetMethod("listView1_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
                    frm, {list, New MouseEventArgs(MouseButtons.Left, 2, at.X + at.Width \ 2, at.Y + at.Height \ 2, 0)})
            End Sub)
        host.Close()

        Assert.That(listed, [Is].EqualTo({"止回阀", "防火阀"}))
        Assert.That(filtered, [Is].EqualTo({"防火阀"}))
        Dim families = New FilteredElementCollector(doc).OfClass(GetType(Family)).Cast(Of Family)().Select(Function(f) f.Name).ToList()
        Assert.That(families, [Is].EqualTo({"防火阀"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>通用设备 (041 AZHVAC, the same window on the library's 通用设备 folder): without that folder the user is
    ''' told which folder is missing and nothing is listed.</summary>
    <Test>
    Public Sub AMissingLibraryFolderIsNamed()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                       </Model>, "Equipment")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim host = ElteNexWindows.HostWindow()
        Dim count As Integer = -1
        Dim texts As List(Of String)
        Using box As New MessageBoxWatcher()
            DorsaToWiringTests.RunModeless(Of DorsaTo.HVACFrm)(New AZAllExecuteCommand.AZHVAC(), data,
                Sub(frm) count = CType(Field(frm, "listView1"), ListView).Items.Count)
            texts = box.Texts.ToList()
        End Using
        host.Close()
        Assert.That(texts, [Is].EqualTo({"找不到文件夹路径：" & vbCr & Path.Combine(Path.GetDirectoryName(folder), "通用设备")}))
        Assert.That(count, [Is].EqualTo(0))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
