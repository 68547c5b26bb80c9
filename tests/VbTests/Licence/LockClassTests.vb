Imports System.IO
Imports FENLALIO
Imports LicenceServer
Imports LockClass
Imports NUnit.Framework

''' <summary>
''' 002 LockClass, as the commands and the add-in's start call it, with the dongle stand-in (no key) and the
''' licence-server stand-in on 127.0.0.1, which UrlConfig.xml (written with the lock's own DEncrypt) names: every
''' check refuses, signing in through the login window is refused and unlocks nothing, and without UrlConfig.xml
''' no lock can be made at all.
''' </summary>
<TestFixture>
Public Class LockClassTests
    ' the lock's server for the whole class: the refusing stand-in
    Private licence As RefusedLicence
    Private ReadOnly lockDir As String = Path.GetDirectoryName(GetType(LockDAL).Assembly.Location)

    <OneTimeSetUp>
    Public Sub StartServerAndWriteConfig()
        licence = New RefusedLicence(Function(prefix) <xml>
                             <UrlType url=<%= prefix %> typeId="1" ID="key-id" Key="key" Default="1"
                                 YunRuleAPIUrl=<%= prefix %> OnlineFamilyLibraryUrl=<%= prefix %>>
                                 <SortLock SortValue="硬件锁,云锁,会员账户锁"/>
                                 <Authorize>
                                     <a name="土建" code="21601"/><a name="钢筋" code="21602"/><a name="安装" code="21603"/>
                                     <a name="RevitGJ" code="21607"/>
                                 </Authorize>
                             </UrlType>
                         </xml>)
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        licence.Dispose()
        File.Delete(Path.Combine(lockDir, "TokenID.config"))
    End Sub

    <Test>
    Public Sub EveryCommandCheckRefusesAfterTheAddInStarts()
        WELSAVIOLockClass.InitValidate()
        WELSAVIOLockClass.InitArea("福建省2017定额")

        Dim major = WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.土建)
        Assert.That(major.Item1, [Is].False)
        Assert.That(major.Item2, [Is].EqualTo("验证失败"))
        Assert.That(WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.RevitGJ).Item1, [Is].False)
        Assert.That(WELSAVIOLockClass.IsCheckMajor(21).Item1, [Is].False)
        Assert.That(WELSAVIOLockClass.CheckDog(), [Is].False)
        Assert.That(WELSAVIOLockClass.GJCheckDog(), [Is].False)
        Assert.That(WELSAVIOLockClass.AZCheckDog(), [Is].False)
        ' 2: not licensed, the study version (1 would be the licence)
        Assert.That(WELSAVIOLockClass.CaclTJCheckDog(), [Is].EqualTo(2))
        Assert.That(WELSAVIOLockClass.CaclGJCheckDog(), [Is].EqualTo(2))
        Assert.That(WELSAVIOLockClass.PermissionMajorType(), [Is].Empty)
    End Sub

    <Test>
    Public Sub SignInThroughTheLoginWindowIsRefusedAndUnlocksNothing()
        Dim loggedIn As Boolean
        Using boxes As New MessageBoxWatcher(), login As New LoginWindowDriver("user", "password")
            loggedIn = AllLoginClass.IsLogin()
            Assert.That(login.Attempts, [Is].EqualTo(1))
            Assert.That(boxes.Texts, [Is].EqualTo({RefusingServer.Refusal}))
        End Using

        Assert.That(loggedIn, [Is].False)
        Assert.That(CType(WELSAVIOLockClass.SysAPIObj(), UcSysAPI).IsTokenID, [Is].False)
        ' the saved token is the empty one of the cloud lock the window belonged to
        Assert.That(File.ReadAllText(Path.Combine(lockDir, "TokenID.config")), [Is].EqualTo("|" & CInt(LockToolTypesEnum.云锁)))
        Assert.That(WELSAVIOLockClass.CheckDog(), [Is].False)
        Assert.That(WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.钢筋).Item1, [Is].False)
    End Sub

    <Test>
    Public Sub WithoutUrlConfigNoLockIsMade()
        Dim saved = File.ReadAllText(RefusedLicence.ConfigFile)
        Dim logFile = Path.Combine(lockDir, "LockClass.log")
        File.Delete(logFile)
        File.Delete(RefusedLicence.ConfigFile)
        UrlType.UrlTypeList = Nothing
        Try
            Assert.That(Function() New LockDAL(), Throws.Exception)
            Assert.That(File.ReadAllText(logFile), Does.Contain("UrlConfig.xml失败"))
        Finally
            File.WriteAllText(RefusedLicence.ConfigFile, saved)
            UrlType.UrlTypeList = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Signs in through FENLALIO's login window when it shows: types the account, presses 登录 once, and when the
    ''' window is still open after that (the sign-in refused), closes it.
    ''' </summary>
    Private NotInheritable Class LoginWindowDriver
        Implements IDisposable

        Public Attempts As Integer
        Private ReadOnly _user, _password As String
        Private WithEvents _timer As New Timer With {.Interval = 50}

        Public Sub New(user As String, password As String)
            _user = user
            _password = password
            _timer.Start()
        End Sub

        Private Sub Drive(sender As Object, e As EventArgs) Handles _timer.Tick
            Dim window = OpenFormsNow().OfType(Of LoginForm)().FirstOrDefault(Function(f) f.Visible)
            If window Is Nothing Then Return
            _timer.Stop()
            If Attempts = 0 Then
                Dim boxes = window.Controls.OfType(Of TextBox)().ToList()
                boxes.First(Function(b) Not b.UseSystemPasswordChar).Text = _user
                boxes.First(Function(b) b.UseSystemPasswordChar).Text = _password
                Attempts += 1
                window.Controls.OfType(Of Button)().First(Function(b) b.Text = "登录").PerformClick()
            Else
                window.Controls.OfType(Of Button)().First(Function(b) b.Text = "取消").PerformClick()
            End If
            _timer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class
End Class
