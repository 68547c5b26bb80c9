Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports LicenceServer
Imports LockClass
Imports PeltaTia

''' <summary>
''' Runs a test's body with the lock's server the licence-server stand-in on 127.0.0.1, which refuses everything:
''' UrlConfig.xml (written with the lock's own DEncrypt) names it while the body runs, and the lock is made anew from
''' it; after, the file that was there (the shipped one, or none) is put back and the lock forgotten again.
''' </summary>
Friend Module RefusedLicence
    Friend Sub Run(body As Action)
        Dim configFile As String = Path.Combine(Path.GetDirectoryName(GetType(LockDAL).Assembly.Location), "Areaconfig", "UrlConfig.xml")
        Dim before As String = If(File.Exists(configFile), File.ReadAllText(configFile), Nothing)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using server As New RefusingServer("http://127.0.0.1:" & port & "/")
            server.Start()
            Directory.CreateDirectory(Path.GetDirectoryName(configFile))
            File.WriteAllText(configFile, DEncrypt.Encrypt(
                <xml><UrlType url=<%= server.Prefix %> typeId="1" ID="key-id" Key="key" Default="1"><SortLock SortValue="硬件锁,云锁,会员账户锁"/></UrlType></xml>.ToString()))
            ForgetLock()
            Try
                body()
            Finally
                ForgetLock()
                If before Is Nothing Then File.Delete(configFile) Else File.WriteAllText(configFile, before)
            End Try
        End Using
    End Sub

    ''' <summary>The lock and its server client are made once per process from UrlConfig.xml: let the next use make
    ''' them anew.</summary>
    Private Sub ForgetLock()
        GetType(WELSAVIOLockClass).GetField("_lockBLL", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        CommonBase.SharesysAPIObj = Nothing
        UrlType.UrlTypeList = Nothing
    End Sub
End Module
