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

Namespace CADIntoLibTests

    ''' <summary>
    ''' A 069 command started by the user (its start, RevitInit and its twins): while a window is registered as the
    ''' add-in's open window (FuncIxreVik's m_Handler.m_Form) it refuses with no word; else it goes on to its licence
    ''' check, which the lock refuses with its box (its server here is the refusing stand-in on 127.0.0.1, which
    ''' UrlConfig.xml names while the command runs; the shipped file is put back after). Gives back the boxes that the
    ''' start shows.
    ''' </summary>
    Friend Module CommandStart
        Friend Function Boxes(command As IExternalCommand, data As ExternalCommandData) As List(Of String)
            Dim configFile As String = Path.Combine(Path.GetDirectoryName(GetType(LockDAL).Assembly.Location), "Areaconfig", "UrlConfig.xml")
            Dim shipped As String = If(File.Exists(configFile), File.ReadAllText(configFile), Nothing)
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
                    Using watcher As New MessageBoxWatcher()
                        Assert.That(command.Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Failed))
                        Return watcher.Texts.ToList()
                    End Using
                Finally
                    ForgetLock()
                    If shipped Is Nothing Then File.Delete(configFile) Else File.WriteAllText(configFile, shipped)
                End Try
            End Using
        End Function

        Private Sub ForgetLock()
            GetType(WELSAVIOLockClass).GetField("_lockBLL", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
            CommonBase.SharesysAPIObj = Nothing
            UrlType.UrlTypeList = Nothing
        End Sub
    End Module
End Namespace
