Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LicenceServer
Imports LockClass
Imports NUnit.Framework
Imports PeltaTia
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex: 删除支吊架 checks the licence (AssemblyNumber) and stops there while the lock refuses (the
''' licence-server stand-in on 127.0.0.1), before its window opens or the model changes. (支吊架布置's check, for
''' Support, is the same call; its windows hold WPF hosts, which Mono can't load, so that command doesn't start here.)
''' </summary>
<TestFixture>
Public Class WelreMexLicenceTests
    Private Shared Sub ForgetLock()
        GetType(WELSAVIOLockClass).GetField("_lockBLL", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        CommonBase.SharesysAPIObj = Nothing
        UrlType.UrlTypeList = Nothing
    End Sub

    <Test>
    Public Sub DeletingHangersStopsAtTheLicenceCheck()
        Dim configFile As String = Path.Combine(Path.GetDirectoryName(GetType(LockDAL).Assembly.Location), "Areaconfig", "UrlConfig.xml")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim p As New P(P.Pipe(10, "0,0,3000", "6000,0,3000"), P.GenericFamily(30, "U型吊架", "U型吊架"), P.Instance(40, 31, "3000,0,2850"))
        p.Pick(10)
        Using server As New RefusingServer("http://127.0.0.1:" & port & "/")
            server.Start()
            Directory.CreateDirectory(Path.GetDirectoryName(configFile))
            File.WriteAllText(configFile, DEncrypt.Encrypt(
                <xml><UrlType url=<%= server.Prefix %> typeId="1" ID="key-id" Key="key" Default="1"><SortLock SortValue="硬件锁,云锁,会员账户锁"/></UrlType></xml>.ToString()))
            ForgetLock()
            Try
                Using w As New MessageBoxWatcher()
                    For Each cmd As IExternalCommand In {New DeleteHanger()}
                        Assert.That(cmd.Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Failed), cmd.GetType().Name)
                    Next
                End Using
            Finally
                ForgetLock()
                File.Delete(configFile)
            End Try
        End Using
        Assert.That(Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Name), Has.None.EqualTo("DeleteHangerForm"))
        Assert.That(p.Element(40), [Is].Not.Null)
    End Sub
End Class
