Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FENLALIO
Imports LicenceServer
Imports LockClass
Imports NUnit.Framework
Imports OnLineFamily

''' <summary>
''' 039's online family library (族加载): the command signs in first, through 002 LockClass against the licence-server
''' stand-in on 127.0.0.1 that UrlConfig.xml names (the online family service is that server); the sign-in is refused,
''' so the command fails and no family window opens. Behind the sign-in, the window hands the family it downloaded to
''' Revit through LoadFamilyEx ("LoadFamily": load it; "Set": load it and place its first type).
''' </summary>
<TestFixture>
Public Class OnLineFamilyLoginTests
    ' the lock's server for the whole class: the refusing stand-in
    Private licence As RefusedLicence
    Private ReadOnly lockDir As String = Path.GetDirectoryName(GetType(LockDAL).Assembly.Location)
    Private ReadOnly familyDir As String = Path.Combine(Path.GetDirectoryName(GetType(LoadFamilyEx).Assembly.Location), "OnLineFamily")

    <OneTimeSetUp>
    Public Sub StartServerAndWriteConfig()
        licence = New RefusedLicence(Function(prefix) <xml>
                             <UrlType url=<%= prefix %> typeId="1" ID="key-id" Key="key" Default="1"
                                 YunRuleAPIUrl=<%= prefix %> OnlineFamilyLibraryUrl=<%= prefix %>>
                                 <SortLock SortValue="硬件锁,云锁,会员账户锁"/>
                                 <Authorize><a name="土建" code="21601"/></Authorize>
                             </UrlType>
                         </xml>)
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        licence.Dispose()
        File.Delete(Path.Combine(lockDir, "TokenID.config"))
        If Directory.Exists(familyDir) Then Directory.Delete(familyDir, True)
    End Sub

    <Test>
    Public Sub TheSignInIsRefusedAndNoFamilyWindowOpens()
        Dim data = FamilyExportTests.Open(Path.GetTempPath())
        Dim result As Result
        Using boxes As New MessageBoxWatcher(), login As New ModalFormDriver(Of LoginForm)(AddressOf SignIn)
            result = New OnLineFamilyLogin().Execute(data, "", New ElementSet())
            Assert.That(login.Failure, [Is].Null)
            Assert.That(login.Seen, [Is].True)
            Assert.That(boxes.Texts, [Is].EqualTo({RefusingServer.Refusal}))
        End Using

        Assert.That(result, [Is].EqualTo(Result.Failed))
        Assert.That(OpenFormsNow().OfType(Of FamilyForm)(), [Is].Empty)
        Assert.That(CType(WELSAVIOLockClass.SysAPIObj(), UcSysAPI).IsTokenID, [Is].False)
    End Sub

    ''' <summary>Types an account into the login window and presses 登录 once (the window is closed after).</summary>
    Private Shared Sub SignIn(window As LoginForm)
        Dim boxes = window.Controls.OfType(Of TextBox)().ToList()
        boxes.First(Function(b) Not b.UseSystemPasswordChar).Text = "user"
        boxes.First(Function(b) b.UseSystemPasswordChar).Text = "password"
        window.Controls.OfType(Of Button)().First(Function(b) b.Text = "登录").PerformClick()
    End Sub

    ''' <summary>Raises the handler as FamilyForm does for a downloaded family (in the stand-in the event runs at once).</summary>
    Private Shared Sub Raise(funName As String, familyName As String)
        Dim handler As New LoadFamilyEx With {.funName = funName, .familyName = familyName}
        ExternalEvent.Create(handler).Raise()
    End Sub

    <Test>
    Public Sub ADownloadedFamilyIsLoadedAndItsFirstTypePlaced()
        Dim data = FamilyExportTests.Open(Path.GetTempPath())
        Dim doc = data.Application.ActiveUIDocument.Document
        Directory.CreateDirectory(familyDir)
        FamilyExportTests.FamilyFile(familyDir, FamilyExportTests.Families()(0))

        Raise("LoadFamily", "单扇门")
        Dim family = New FilteredElementCollector(doc).OfClass(GetType(Family)).Cast(Of Family)().Single()
        Assert.That(family.Name, [Is].EqualTo("单扇门"))
        Assert.That(data.Application.ActiveUIDocument.PostedPlacementType, [Is].Null)

        ' placing takes the family in the model, not a second copy
        Raise("Set", "单扇门")
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Family)).GetElementCount(), [Is].EqualTo(1))
        Assert.That(data.Application.ActiveUIDocument.PostedPlacementType.Name, [Is].EqualTo("900x2100"))
    End Sub

    <Test>
    Public Sub AFamilyFileThatFailsToLoadLeavesTheModelFreeForTheNextLoad()
        Dim data = FamilyExportTests.Open(Path.GetTempPath())
        Dim doc = data.Application.ActiveUIDocument.Document
        Directory.CreateDirectory(familyDir)
        Call <Model version="2019"/>.Save(Path.Combine(familyDir, "空族.rfa"))
        FamilyExportTests.FamilyFile(familyDir, FamilyExportTests.Families()(0))
        Using boxes As New MessageBoxWatcher()
            Raise("LoadFamily", "空族")
            Raise("LoadFamily", "单扇门")
            Assert.That(boxes.Texts.Count, [Is].EqualTo(1))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Family)).Cast(Of Family)().Single().Name, [Is].EqualTo("单扇门"))
    End Sub

    <Test>
    Public Sub PlacingAFamilyThatIsNeitherInTheModelNorDownloadedSaysSo()
        Dim data = FamilyExportTests.Open(Path.GetTempPath())
        Using boxes As New MessageBoxWatcher()
            Raise("Set", "无此族")
            Assert.That(boxes.Texts, [Is].EqualTo({"模型中没有该族:无此族.rfa", "此族参数不单一,不支持布置！"}))
        End Using
        Assert.That(data.Application.ActiveUIDocument.PostedPlacementType, [Is].Null)
    End Sub
End Class
