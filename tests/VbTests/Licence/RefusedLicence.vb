Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports LicenceServer
Imports LockClass
Imports PeltaTia

''' <summary>
''' While it lives, the lock's server is the licence-server stand-in on 127.0.0.1, which refuses everything:
''' UrlConfig.xml (written with the lock's own DEncrypt) names it, and the lock is made anew from it; disposed, the
''' file that was there (the shipped one, or none) is put back and the lock forgotten again.
''' </summary>
Friend NotInheritable Class RefusedLicence
    Implements IDisposable

    Friend Shared ReadOnly ConfigFile As String = Path.Combine(Path.GetDirectoryName(GetType(LockDAL).Assembly.Location), "Areaconfig", "UrlConfig.xml")
    Private ReadOnly _before As String
    Private ReadOnly _server As RefusingServer

    ''' <param name="config">the UrlConfig.xml to write, given the server's address (by default one naming only it)</param>
    Friend Sub New(Optional config As Func(Of String, XElement) = Nothing)
        _before = If(File.Exists(ConfigFile), File.ReadAllText(ConfigFile), Nothing)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _server = New RefusingServer("http://127.0.0.1:" & port & "/")
        _server.Start()
        If config Is Nothing Then
            config = Function(prefix) <xml><UrlType url=<%= prefix %> typeId="1" ID="key-id" Key="key" Default="1"><SortLock SortValue="硬件锁,云锁,会员账户锁"/></UrlType></xml>
        End If
        Directory.CreateDirectory(Path.GetDirectoryName(ConfigFile))
        File.WriteAllText(ConfigFile, DEncrypt.Encrypt(config(_server.Prefix).ToString()))
        ForgetLock()
    End Sub

    ''' <summary>Runs a test's body with the lock refused by the stand-in.</summary>
    Friend Shared Sub Run(body As Action)
        Using New RefusedLicence()
            body()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ForgetLock()
        If _before Is Nothing Then File.Delete(ConfigFile) Else File.WriteAllText(ConfigFile, _before)
        _server.Dispose()
    End Sub

    ''' <summary>The lock and its server client are made once per process from UrlConfig.xml: let the next use make
    ''' them anew.</summary>
    Private Shared Sub ForgetLock()
        GetType(WELSAVIOLockClass).GetField("_lockBLL", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        CommonBase.SharesysAPIObj = Nothing
        UrlType.UrlTypeList = Nothing
    End Sub
End Class
