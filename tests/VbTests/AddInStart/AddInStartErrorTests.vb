Imports System.IO
Imports NUnit.Framework

''' <summary>
''' What the start checks of its configuration: without the ribbon's configuration (PropertyConfig\TabConfiguration.xml)
''' the add-in still starts and builds no tab (a class of its own, whose host session ends before the next starts).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AddInStartErrorTests
    <Test>
    Public Sub WithoutTheRibbonConfigurationTheStartBuildsNoTab()
        Dim addInFolder = Path.GetDirectoryName(GetType(UIClassIxrevik.RibbonAddClass).Assembly.Location)
        Dim config = Path.Combine(addInFolder, "PropertyConfig", "TabConfiguration.xml")
        Dim aside = config & ".aside"
        File.Move(config, aside)
        Try
            Dim host As New RevitHost.Host("2019")
            Using watcher As New MessageBoxWatcher()
                Assert.That(host.StartAddIn(RevitHost.Host.ReadManifest(AddInStartTests.WriteManifest(addInFolder)).Single()), [Is].Null)
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(Autodesk.Windows.ComponentManager.Ribbon.Tabs.Select(Function(t) t.Name), [Is].EqualTo(RevitHost.Host.OwnTabs))
            ' the session ends, and with it what the add-in registered, so the add-in can start again in this process
            Assert.That(host.Shutdown(), [Is].Empty)
        Finally
            File.Move(aside, config)
        End Try
    End Sub
End Class
