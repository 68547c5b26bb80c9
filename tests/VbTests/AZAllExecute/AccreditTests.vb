Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZAllExecuteCommand
Imports AZCommInit
Imports FENLALIO
Imports LicenceServer
Imports LockClass
Imports NUnit.Framework

''' <summary>
''' 041 Accredit (授权管理): the command sets up the installation project of the model, then signs in through
''' 002 LockClass against the licence-server stand-in on 127.0.0.1 that UrlConfig.xml names. The sign-in is refused,
''' so the command fails, and nothing it does unlocks a check.
''' </summary>
<TestFixture>
Public Class AccreditTests
    ' the lock's server for the whole class: the refusing stand-in
    Private licence As RefusedLicence
    Private ReadOnly lockDir As String = Path.GetDirectoryName(GetType(LockDAL).Assembly.Location)

    <OneTimeSetUp>
    Public Sub StartServerAndWriteConfig()
        licence = New RefusedLicence(Function(prefix) <xml>
                             <UrlType url=<%= prefix %> typeId="1" ID="key-id" Key="key" Default="1"
                                 YunRuleAPIUrl=<%= prefix %> OnlineFamilyLibraryUrl=<%= prefix %>>
                                 <SortLock SortValue="硬件锁,云锁,会员账户锁"/>
                                 <Authorize><a name="安装" code="21603"/></Authorize>
                             </UrlType>
                         </xml>)
        ' The project set-up asks a fixed address named in the code for the newest version, once a session; no test
        ' calls it, so these run as a session where that has happened.
        GetType(CommInit).GetField("mIsUpdateInfo", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        AzProjects.UseShippedFiles()
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        licence.Dispose()
        File.Delete(Path.Combine(lockDir, "TokenID.config"))
    End Sub

    ''' <summary>Saves a one-level model as the given file in a folder of its own and opens it in a new host session;
    ''' the command data is that session's.</summary>
    Private Shared Function Open(fileName As String) As ExternalCommandData
        Dim folder As String = Path.Combine(Path.GetTempPath(), "az-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Call <Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>.Save(Path.Combine(folder, fileName))
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        app.OpenDocumentFile(Path.Combine(folder, fileName))
        Return New ExternalCommandData(ui)
    End Function

    ''' <summary>Types an account into the login window and presses 登录 once (the window is closed after).</summary>
    Private Shared Sub SignIn(window As LoginForm)
        Dim boxes = window.Controls.OfType(Of TextBox)().ToList()
        boxes.First(Function(b) Not b.UseSystemPasswordChar).Text = "user"
        boxes.First(Function(b) b.UseSystemPasswordChar).Text = "password"
        window.Controls.OfType(Of Button)().First(Function(b) b.Text = "登录").PerformClick()
    End Sub

    <Test>
    Public Sub TheProjectIsSetUpThenTheSignInIsRefusedAndTheCommandFails()
        Dim data = Open("Tower.rvt")
        Dim doc = data.Application.ActiveUIDocument.Document
        Dim result As Result
        Using boxes As New MessageBoxWatcher(), login As New ModalFormDriver(Of LoginForm)(AddressOf SignIn)
            result = New Accredit().Execute(data, "", New ElementSet())
            Assert.That(login.Failure, [Is].Null)
            Assert.That(login.Seen, [Is].True)
            Assert.That(boxes.Texts, [Is].EqualTo({RefusingServer.Refusal}))
        End Using

        Assert.That(result, [Is].EqualTo(Result.Failed))
        ' the set-up before the sign-in made the project database beside the model
        Assert.That(File.Exists(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf")), [Is].True)
        Assert.That(CType(WELSAVIOLockClass.SysAPIObj(), UcSysAPI).IsTokenID, [Is].False)
        Assert.That(WELSAVIOLockClass.AZCheckDog(), [Is].False)
        Assert.That(WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.安装).Item1, [Is].False)
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub ATemplateIsNotSetUpSoNoSignInIsAskedAndNothingUnlocks()
        Dim data = Open("样板.rte")
        Dim result As Result
        Using login As New ModalFormDriver(Of LoginForm)(AddressOf SignIn)
            result = New Accredit().Execute(data, "", New ElementSet())
            Assert.That(login.Seen, [Is].False)
        End Using

        ' the command ends quietly, and the lock still refuses
        Assert.That(result, [Is].EqualTo(Result.Succeeded))
        Assert.That(WELSAVIOLockClass.AZCheckDog(), [Is].False)
    End Sub
End Class
