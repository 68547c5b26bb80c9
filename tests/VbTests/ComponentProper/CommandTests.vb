Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentProper
Imports FENLALIO
Imports LicenceServer
Imports LockClass
Imports NUnit.Framework
Imports PeltaTia
Imports VbTests.RevitModels

''' <summary>
''' 014's commands as the ribbon starts them: each asks the lock first (CheckDog; NewFormProj2 GJCheckDog), here the
''' licence-server stand-in on 127.0.0.1 that UrlConfig.xml names, which refuses; so each fails before it opens a
''' window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ComponentProperCommandTests
    Private ReadOnly configFile As String = Path.Combine(Path.GetDirectoryName(GetType(LockDAL).Assembly.Location), "Areaconfig", "UrlConfig.xml")

    ''' <summary>The lock and its server client are made once per process from UrlConfig.xml: let the next use make
    ''' them anew.</summary>
    Private Shared Sub ForgetLock()
        GetType(WELSAVIOLockClass).GetField("_lockBLL", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        CommonBase.SharesysAPIObj = Nothing
        UrlType.UrlTypeList = Nothing
    End Sub

    <Test>
    Public Sub EveryCommandStopsAtItsLicenceCheck()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim commands As IExternalCommand() = {
            New NewFormProj(), New NewFormProj2(), New NewGDFormProj(), New BillRuleSetClass(), New TemplateClass(),
            New JzTemplateClass(), New NewProperty(), New JzNewProperty(), New PropertyClass(), New JzPropertyClass(),
            New VisibleCategories(), New dockableClass(), New BtnViewRane(), New ItemEditClass()}
        Using server As New RefusingServer("http://127.0.0.1:" & port & "/")
            server.Start()
            Directory.CreateDirectory(Path.GetDirectoryName(configFile))
            File.WriteAllText(configFile, DEncrypt.Encrypt(
                <xml><UrlType url=<%= server.Prefix %> typeId="1" ID="key-id" Key="key" Default="1"><SortLock SortValue="硬件锁,云锁,会员账户锁"/></UrlType></xml>.ToString()))
            ForgetLock()
            Try
                Using New MessageBoxWatcher()
                    For Each cmd In commands
                        Assert.That(cmd.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                    Next
                End Using
            Finally
                ForgetLock()
                File.Delete(configFile)
            End Try
        End Using
        ' the two modeless windows (the others are modal and would have held the test up)
        Assert.That(Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f Is CommonLib.ApplyBillRuleFrm OrElse TypeOf f Is CommonLib.ZdytemplateFrm), [Is].Empty)
    End Sub
End Class
