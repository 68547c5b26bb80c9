' Builds a Revit add-in's ribbon from XML configuration at startup and ties a per-project data
' store to the Revit documents the user creates, opens and saves. OnStartup registers document and
' failure event handlers and element updaters, copies version-specific files next to the assembly,
' loads extra assemblies and reads the area config, whose keys decide which tab groups are built.
' It then walks TabConfiguration.xml through NodeLoadTab, AddRibbonItem and SetBtn before
' reordering and locking tabs. The document events keep the shared SysPath/SysName and
' DbPath/DbName in step with the current file and call DbConnection, which initialises the
' supporting libraries against that path. OnStartup stores the controlled application in a field
' that later callbacks rely on, and OnShutdown logs out, relocates add-in files and clears cached
' graphics data.
Imports System.IO
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports RevitLibIxreVik
Imports UserControlProjectGongJinag
Imports ProjectXmlAndImge
Imports System.Xml
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Partial Public Class RibbonAddClass
    Implements IExternalApplication
    Private m_cscs As Boolean = False

    Private application As UIControlledApplication '获取revit应用程序

    ''' <summary>
    ''' MoveAddin runs first, so add-in files are relocated even when the early return below is
    ''' taken. If a login object exists but holds no token, the method returns there and neither
    ''' starts the external program nor clears the graphics collection. Otherwise it logs out,
    ''' starts the program with a fixed argument when its executable is present, and replaces the
    ''' shared graphics collection with an empty one.
    ''' </summary>
    Public Function OnShutdown(application As UIControlledApplication) As Result Implements IExternalApplication.OnShutdown
        MoveAddin(application.ControlledApplication.VersionNumber)
        If SysAPIObj IsNot Nothing Then
            If Not SysAPIObj.IsTokenID Then Return Result.Succeeded
            SysAPIObj.UserLoginOut(SysAPIObj.TokenID)
        End If
        If System.IO.File.Exists("C:\Program Files (x86)\PelviNia\晨曦消息中心\晨曦消息中心.exe") Then
            System.Diagnostics.Process.Start("C:\Program Files (x86)\PelviNia\晨曦消息中心\晨曦消息中心.exe", "-r BB4DCB1E-7124-45B0-8477-6A7E387295E1")
        End If
        ElevationLib.MemoryProperDataClass.colComponentAreaGraphy = New Collection() '清理图形数据
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Flattens a TestAddin subfolder into its Revit version folder, first under ProgramData and
    ''' then under the current user's roaming profile. For version "2021" the machine-wide pass
    ''' reads ...\Addins\2021\TestAddin and moves each file to ...\Addins\2021. A file whose name
    ''' already exists at the destination is not overwritten; the subfolder copy is deleted instead.
    ''' Only top-level files move, and any exception shows a message box and stops the remaining
    ''' moves, including the per-user pass.
    ''' </summary>
    Private Sub MoveAddin(ByVal version As String)
        Try
            '移动Addin   以前放在C:\ProgramData\Autodesk\Revit\Addins\2021\TestAddin文件夹的，需要改放在C:\ProgramData\Autodesk\Revit\Addins\2021 根目录下
            Dim dstFolder As String = "C:\ProgramData\Autodesk\Revit\Addins\" & version
            Dim srcFolder As String = dstFolder & "\TestAddin"
            '移动
            If IO.Directory.Exists(srcFolder) Then
                Dim strFiles = Directory.GetFiles(srcFolder)
                For Each subfile In strFiles
                    Dim FileName As String = Path.GetFileName(subfile)
                    Dim dstFilepathstr As String = dstFolder & "\" & FileName
                    If Not File.Exists(dstFilepathstr) Then
                        System.IO.File.Move(subfile, dstFilepathstr)
                    Else
                        System.IO.File.Delete(subfile)
                    End If
                Next
            End If
            ' The per-user folder is built from the USERNAME environment variable under C:\Users,
            ' and then the same move-or-delete pass runs on it.
            Dim username = System.Environment.GetEnvironmentVariable("USERNAME")
            dstFolder = "C:\Users\" & username & "\AppData\Roaming\Autodesk\Revit\Addins\" & version
            srcFolder = dstFolder & "\TestAddin"
            '移动
            If IO.Directory.Exists(srcFolder) Then
                Dim strFiles = Directory.GetFiles(srcFolder)
                For Each subfile In strFiles
                    Dim FileName As String = Path.GetFileName(subfile)
                    Dim dstFilepathstr As String = dstFolder & "\" & FileName
                    If Not File.Exists(dstFilepathstr) Then
                        System.IO.File.Move(subfile, dstFilepathstr)
                    Else
                        System.IO.File.Delete(subfile)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCr & ex.Source)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every file from the subfolder named after the running Revit version into destpath,
    ''' overwriting existing copies. With destpath "C:\Add" and version "2021" the source is
    ''' "C:\Add\revit2021", and each file lands directly in "C:\Add". The source folder is not
    ''' checked before GetFiles, so it must be present when OnStartup calls this.
    ''' </summary>
    Private Sub Copydll(ByVal application As UIControlledApplication, ByVal destpath As String)
        Dim strversion As String = "revit" & application.ControlledApplication.VersionNumber
        Dim sourcepath As String = destpath & "\" & strversion
        Dim arrfile() As String = IO.Directory.GetFiles(sourcepath)
        If Not arrfile Is Nothing Then
            For i As Integer = 0 To arrfile.Length - 1
                If IO.File.Exists(arrfile(i)) Then
                    Dim strname As String = IO.Path.GetFileName(arrfile(i))
                    System.IO.File.Copy(arrfile(i), destpath & "\" & strname, True)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Points the shared data path at the data\dataDefault folder beside the assembly and connects
    ''' the database for doc there; MDBOpened calls this after property initialisation.
    ''' </summary>
    Public Sub InitSqlDb(doc As Document)
        Dim projectFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        PubModule.SysPath = projectFile & "\data\dataDefault\"
        ' SysName is the title of doc with a trailing ".rvt" removed.
        PubModule.SysName = GetFileName(doc.Title)
        DbConnection(PubModule.SysPath, PubModule.SysName, doc)
    End Sub
    '初始化加载所有dll
    Private Sub InitDll(ByVal path As String)
        ' Each file in path whose name contains ".dll" is loaded into the process with
        ' Assembly.LoadFrom; an absent folder makes the method return without loading anything.
        If Not System.IO.Directory.Exists(path) Then Exit Sub
        ' CreateDirectory on a folder that already exists just returns its DirectoryInfo, which is
        ' how the file list is obtained here.
        Dim dir As System.IO.DirectoryInfo = IO.Directory.CreateDirectory(path)
        Dim files() As System.IO.FileInfo = dir.GetFiles()
        For Each item In files
            If Not item.Name.Contains(".dll") Then Continue For
            Reflection.Assembly.LoadFrom(item.FullName)
        Next

    End Sub
#Region "加载数据库信息"
    Public Sub InitProjectEx(doc As Document)
        ' Initialises RevitDBOClass for doc and then applies the property settings XML beside the
        ' assembly. The path appends \..\ to the assembly file path itself, so
        ' "C:\Add\x.dll\..\PropertyConfig\..." resolves to "C:\Add\PropertyConfig\...". Any
        ' failure is reported in a task dialog and not rethrown, so callers go on with their own
        ' initialisation.
        Try
            RevitDBOClass.Init(doc)
            Dim strPath = Assembly.GetExecutingAssembly().Location & "\..\PropertyConfig\属性设置.xml"
            RevitDBOClass.NewInitProPerties(doc, strPath)
        Catch ex As Exception
            TaskDialog.Show("属性初始化", "属性初始化出错")
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Order matters here. Event handlers and updaters are registered before the ribbon is built,
    ''' and version files are copied and extra assemblies loaded before the area config and XML are
    ''' read. Template opening is deferred to ApplicationInitialized so it runs only after Revit has
    ''' finished starting.
    ''' </summary>
    Public Function OnStartup(application As UIControlledApplication) As Result Implements IExternalApplication.OnStartup
        '有主进程初始化加载的dll放到Dev文件夹里面
        Dim dllLoader As New DllInit(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\Dev\")
        ' Stored because OpenRvtByRte and HideDockablePaneByGuid read this field later; the
        ' parameter shadows it, hence Me.
        Me.application = application

#Region "注册数据库"
        ' SavingAs records the target database location before the save, SavedAs then reconnects
        ' the database at the new file path, and Created and Opened set up the database for new or
        ' opened project documents.
        AddHandler application.ControlledApplication.DocumentSavingAs, AddressOf MdbSaving
        AddHandler application.ControlledApplication.DocumentSavedAs, AddressOf MdbSavedAs
        AddHandler application.ControlledApplication.DocumentCreated, AddressOf MdbCreate
        AddHandler application.ControlledApplication.DocumentOpened, AddressOf MDBOpened
        ' DocumentChanged only raises a dirty flag, while FailuresProcessing discards warnings for
        ' every transaction in every document.
        AddHandler application.ControlledApplication.DocumentChanged, AddressOf MDBChanged
        AddHandler application.ControlledApplication.FailuresProcessing, AddressOf CheckWarnings
        '初始化排序UI
        AddHandler Autodesk.Windows.ComponentManager.PreviewExecute, AddressOf ComponentManager_PreviewExecuted
#End Region


        Dim uiBinding As AddInCommandBinding = application.CreateAddInCommandBinding(RevitCommandId.LookupPostableCommandId(PostableCommand.UnjoinElement))

        UpdaterCommand.ParamUpdaterStart(application.ActiveAddInId)

        UpdaterCommand.RoomUpdaterStart(application.ActiveAddInId)
        CADIntoLibIxreVik.LaneUpdate.AnnotationSymbolStart(application.ActiveAddInId)
        RoomUpdate.AnnotationSymbolStart(application.ActiveAddInId)
        UpdaterCommand.AutoUnJoinStart(application.ActiveAddInId)
        RevitLibIxreVik.ModelLineUpdater.RegisterUpdater(application.ActiveAddInId)
        LogoInfomation.ViewSectionUpdater.AnnotationSymbolStart(application.ActiveAddInId)
        LogoInfomation.DetailViewUpdater.RegisterUpdater(application.ActiveAddInId)
        PlaneDrawLib.AnnotationUpdater.RegisterUpdater(application.ActiveAddInId)

        '设置COPY的路径
        Dim destpath As String = Assembly.GetExecutingAssembly.Location & "\..\"
        Directory.SetCurrentDirectory(destpath)
        Copydll(application, destpath)
        ' Filled by ReadAreaConfig. Its keys decide which tab groups are built, and it must hold a
        ' "产品名称" entry, since indexing a Collection by a missing key throws.
        Dim Areainfocoll As New Collection
        InitDll((destpath & "\PelviNia"))

        '初始化Tab功能，按钮功能。需要从xml中读取
        Dim listNeedToEnable As List(Of String) = New List(Of String)
        Dim AllTabs As List(Of String) = New List(Of String)
        Dim AreaConfig As String = destpath & "Areaconfig\Areaconfig.ini"
        '读取模式功能
        FuncIxreVik.ReadFileClass.ReadAreaConfig(AreaConfig, Areainfocoll)

        CxFmRevitBase.Init.Init(application)

        cpname = Areainfocoll("产品名称").ToString()
        LockClass.WELSAVIOLockClass.InitValidate()
        dogcheck = True
        '将xml信息加载到ribbon中
        Dim configPath As String = destpath & "PropertyConfig\TabConfiguration.xml"
        Dim obj As New ProjectXmlAndImge.docConfigLib()
        Dim docConfig As XmlDocument = obj.loadXml(configPath)
        ' Tab groups keyed by their Name attribute; when two root children share a name, only the
        ' first is kept.
        Dim dictTab As New Dictionary(Of String, XmlElement)
        listNeedToEnable = New List(Of String)
        ' Rebuilt on every startup and filled by NodeLoadTab, mapping each jor value to the tabs
        ' that carry it.
        jorTableDic = New Dictionary(Of String, List(Of String))

        ' When loading gives Nothing or there is no /root node, dictTab stays empty and no tabs
        ' are created, though sorting and locking still run on the empty lists.
        If Not docConfig Is Nothing Then
            Dim rootNode As XmlNode = docConfig.SelectSingleNode("/root")
            If Not rootNode Is Nothing Then '名称查重和加入
                For Each item As Xml.XmlElement In rootNode.ChildNodes
                    Dim name As String = item.GetAttribute("Name")
                    If (Not dictTab.ContainsKey(name)) Then dictTab.Add(name, item)
                Next
            End If
        End If
        For Each kvp As KeyValuePair(Of String, XmlElement) In dictTab
            ' A tab group is built only when its Name is also a key in the area config collection;
            ' Collection.Contains checks keys, not values.
            If Not Areainfocoll.Contains(kvp.Key) Then Continue For '符合条件的tab才初始化
            NodeLoadTab(application, kvp.Value, Areainfocoll, listNeedToEnable, AllTabs, jorTableDic)
        Next
        ' Moves the tabs just created to a fixed ribbon position, in creation order.
        TabListSequencing(AllTabs) 'tab排序
        RevitClass.IsEnabledRibbonItem(False, listNeedToEnable) 'tab锁定
        AddHandler application.ControlledApplication.ApplicationInitialized, AddressOf OpenRvtByRte
        Return Result.Succeeded
    End Function
#Region "创建数据库"
    ''' <summary>
    ''' Ignores family documents and documents without an active project location. SysName is set
    ''' from the title before CreateSqlDb because the DbConnection call inside it reads SysName; a
    ''' title "Tower.rvt" becomes "Tower", and "Project1" stays as it is.
    ''' </summary>
    Public Sub MdbCreate(sender As Object, e As DocumentCreatedEventArgs)
        If e.Document.IsFamilyDocument Or e.Document.ActiveProjectLocation Is Nothing Then Return
        Dim projectFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        SysPath = projectFile & "\data\dataDefault\"
        SysName = GetFileName(e.Document.Title)
        InitProjectEx(e.Document)
        CreateSqlDb(e.Document)
    End Sub
    ''' <summary>
    ''' Recomputes the shared SysPath and SysName from the path the document was saved to, then
    ''' reconnects the database there. For "D:\Jobs\Tower.rvt" the last backslash gives SysPath
    ''' "D:\Jobs\", and the remaining "Tower.rvt" is cut at its last dot to "Tower". A file name
    ''' without a dot makes Substring throw, which the Catch reports in a message box.
    ''' </summary>
    Public Sub MdbSavedAs(sender As Object, e As DocumentSavedAsEventArgs)
        Try
            If e.Document.IsFamilyDocument Then Return
            If e.Document.PathName.Length = 0 Then
                DbPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\data\dataDefault\"
                DbName = GetFileName(DbName)
            End If

            SysPath = e.Document.PathName.Substring(0, e.Document.PathName.LastIndexOf("\") + 1)
            SysName = e.Document.PathName.Substring(e.Document.PathName.LastIndexOf("\") + 1, e.Document.PathName.Length - e.Document.PathName.LastIndexOf("\") - 1)
            SysName = SysName.Substring(0, SysName.LastIndexOf("."))
            DbConnection(SysPath, SysName, e.Document)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the save and only records where the database should go, in DbPath and DbName. An
    ''' unsaved document (empty PathName) uses the default data folder and its title. A saved one
    ''' uses its current folder and its file name without the extension, so "D:\Jobs\Tower.rvt"
    ''' gives "D:\Jobs\" and "Tower".
    ''' </summary>
    Public Sub MdbSaving(sender As Object, e As DocumentSavingAsEventArgs)
        Try
            If e.Document.IsFamilyDocument Then Return
            If e.Document.PathName.Length = 0 Then
                DbPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\data\dataDefault\"
                DbName = GetFileName(e.Document.Title)
            Else
                DbPath = e.Document.PathName.Substring(0, e.Document.PathName.LastIndexOf("\") + 1)
                DbName = e.Document.PathName.Substring(e.Document.PathName.LastIndexOf("\") + 1, e.Document.PathName.Length - e.Document.PathName.LastIndexOf("\") - 1)
                DbName = DbName.Substring(0, DbName.LastIndexOf("."))
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region
    Private Sub CreateSqlDb(ByVal doc As Document)
        ' Rebuilds the default data folder for a new document. Everything inside dataDefault is
        ' deleted, the blank database files are copied in from data\default, and the database is
        ' connected using SysName, which the caller must already have set.
        Dim projectFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        SysPath = projectFile & "\data\dataDefault\"
        DeleteDirectory(SysPath)
        CreateCopyProjInfo(projectFile & "\data\default\", SysPath, SysName, ".cxt") '拷贝空白的cxt文件，打开项目时会关联该文件
        CreateCopyProjInfo(projectFile & "\data\default\", SysPath, SysName, ".cxa") '拷贝空白的cxa文件，工程地点时调用
        DbConnection(SysPath, SysName, doc)
    End Sub

#Region "打开默认模板"
    Public Sub OpenRvtByRte(sender As Object, e As ApplicationInitializedEventArgs)
        ' Runs once Revit has initialised, and only when the marker text file exists. The
        ' UIApplication is obtained by invoking the non-public getUIApplication member on the
        ' controlled application stored in OnStartup. The Finally deletes the marker file on
        ' success or failure, so the sequence is attempted only once per marker.
        Dim strPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\PropertyConfig\打开样板.txt"
        If Not File.Exists(strPath) Then Exit Sub
        Try
            Dim templatePath As String = File.ReadAllText(strPath)
            ' The content is "target;template": for "C:\Out\A.rvt;C:\T\B.rte", arrpath(0) is the
            ' file to write and arrpath(1) the template. Content with no semicolon makes
            ' arrpath(1) throw, which is caught below.
            Dim arrpath = templatePath.Split(";"c)
            Dim bindings As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.InvokeMethod
            Dim _uiApp = CType(application.GetType().InvokeMember("getUIApplication", bindings, Type.DefaultBinder, application, Nothing), UIApplication)
            '模板的路径
            Dim m_Doc1 As Document = _uiApp.Application.NewProjectDocument(arrpath(1))
            Dim op As New SaveAsOptions()
            op.OverwriteExistingFile = True
            m_Doc1.SaveAs(arrpath(0), op)
            ' The created document is closed and then reopened from disk so it can be opened
            ' through the UI application and become the active document.
            m_Doc1.Close()
            Dim opts As New OpenOptions()
            '审计
            opts.Audit = True
            opts.AllowOpeningLocalByWrongUser = False
            ' ConvertUserVisiblePathToModelPath turns the plain file path into the ModelPath that
            ' OpenAndActivateDocument requires.
            Dim fileM As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(arrpath(0))
            Dim newflie As UIDocument = _uiApp.OpenAndActivateDocument(fileM, opts, False) '优化过的api
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        Finally
            File.Delete(strPath)
        End Try
    End Sub
#End Region

    ''' <param name="app"></param>
    ''' <param name="NodeTab">tab层级的Ribbon的xml数据</param>
    ''' <param name="tabnameCol">可用的tabname集合</param>
    ''' <param name="list">需要锁定Tab</param>
    ''' <param name="AllTabs">Tab列表</param>
    ''' <param name="jorDic">专业名称与对应Tab的关系字典</param>
    Private Sub NodeLoadTab(ByVal app As UIControlledApplication, ByVal NodeTab As XmlElement, ByVal tabnameCol As Collection, ByRef list As List(Of String),
                            ByRef AllTabs As List(Of String), ByRef jorDic As Dictionary(Of String, List(Of String)))
        ' Builds the tabs of one tab group element. Each child of NodeTab is a tab, each child of
        ' a tab is a panel, and each child of a panel is a control chosen by its Type attribute,
        ' compared case-insensitively; unknown types are ignored. Command paths are basePath plus
        ' AssemblyName plus the extension from GetAssemblyName, and the class is
        ' AssemblyName.ClassName, so AssemblyName "Foo" with ClassName "Cmd" gives "...\Foo.dll"
        ' and "Foo.Cmd".
        Dim basePath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\"
        If Not NodeTab Is Nothing Then
            ' A non-empty, comma-separated jor attribute marks every tab in the group for locking.
            ' With jor "A,B" and tab "T", jorDic("A") and jorDic("B") both gain "T".
            Dim jor As String = NodeTab.GetAttribute("jor")
            '遍历tab头
            For Each item As XmlElement In NodeTab.ChildNodes
                Dim tabname As String = item.GetAttribute("Name")
                ' Every created tab is recorded for TabListSequencing, whether or not it is
                ' locked.
                AllTabs.Add(tabname)
                app.CreateRibbonTab(tabname)
                If Not jor = "" Then
                    list.Add(tabname) '是专业就加入要锁定的
                    '并且在字典中映射对应的专业列表
                    For Each name As String In jor.Split(",").Tolist
                        If Not jorDic.ContainsKey(name) Then jorDic.Add(name, New List(Of String))
                        jorDic(name).Add(tabname)
                    Next
                End If
                '遍历Tab中的panels
                For Each element As XmlElement In item.ChildNodes
                    Dim panelname As String = element.GetAttribute("Name")
                    Dim btnpanel As RibbonPanel = app.CreateRibbonPanel(tabname, panelname)
                    '遍历Panels中的控件
                    For Each btnElement As Xml.XmlElement In element.ChildNodes
                        Dim Btntype As String = btnElement.GetAttribute("Type")
                        Dim name As String = btnElement.GetAttribute("Name")
                        Dim text As String = GetbtnText(btnElement.GetAttribute("Text"))
                        Dim assembly_name As String = btnElement.GetAttribute("AssemblyName")
                        Dim class_Name As String = btnElement.GetAttribute("ClassName")

                        If Btntype.ToLower = "button" Then
                            '异常处理后缀.ext的处理
                            Dim strtype As String = GetAssemblyName(assembly_name)
                            Dim btn As New PushButtonData(name, text, basePath & assembly_name & strtype, assembly_name & "." & class_Name)
                            SetBtn(basePath, btnElement, btn)
                            btnpanel.AddItem(btn)
                        ElseIf Btntype.ToLower = "splitbuttondata" Then
                            Dim Splitbtn As New SplitButtonData(name, text)
                            SetBtn(basePath, btnElement, Splitbtn)
                            Dim splitbutton As SplitButton = btnpanel.AddItem(Splitbtn)
                            ' With this set to False, the split button keeps showing its first
                            ' configured button instead of switching to the last one used.
                            splitbutton.IsSynchronizedWithCurrentItem = False

                            For Each btn As XmlElement In btnElement.ChildNodes
                                name = btn.GetAttribute("Name")
                                text = GetbtnText(btn.GetAttribute("Text"))
                                assembly_name = btn.GetAttribute("AssemblyName")
                                class_Name = btn.GetAttribute("ClassName")
                                Dim strtype As String = GetAssemblyName(assembly_name)
                                Dim pushbutton As PushButton = splitbutton.AddPushButton(New PushButtonData(name, text, basePath & assembly_name & strtype, assembly_name & "." & class_Name))
                                SetBtn(basePath, btn, pushbutton)
                            Next
                        ElseIf Btntype.ToLower = "pulldownbuttondata" Then
                            ' Pull-down buttons take only the LargeImage attribute here, not the
                            ' full SetBtn settings; their children still get SetBtn below.
                            Dim pullloadbtn As New PulldownButtonData(name, text)
                            Dim largeimage As String = btnElement.GetAttribute("LargeImage")
                            If Not largeimage = "" Then CType(pullloadbtn, ButtonData).LargeImage = DecryptClass.BitmapToBitmapImage(basePath & "Resources\" & largeimage & ".png")
                            Dim pulldown As PulldownButton = btnpanel.AddItem(pullloadbtn)


                            For Each btn As XmlElement In btnElement.ChildNodes
                                name = btn.GetAttribute("Name")
                                text = GetbtnText(btn.GetAttribute("Text"))
                                assembly_name = btn.GetAttribute("AssemblyName")
                                class_Name = btn.GetAttribute("ClassName")
                                Dim strtype As String = GetAssemblyName(assembly_name)
                                Dim pushbutton As PushButton = pulldown.AddPushButton(New PushButtonData(name, text, basePath & assembly_name & strtype, assembly_name & "." & class_Name))

                                SetBtn(basePath, btn, pushbutton)
                            Next
                        ElseIf Btntype.ToLower = "ribbonitem" Then '合并 panel
                            AddRibbonItem(basePath, btnElement, btnpanel)
                        End If
                    Next
                Next
            Next
        End If
    End Sub

#Region "Btn贴图与提示"
    Private Function GetbtnText(ByVal btnText As String) As String
        ' Each slash in the configured text becomes a line break, so "Wall/Tag" shows on two
        ' lines.
        btnText = btnText.Replace("/", vbCrLf)
        Return btnText
    End Function
    Private Function GetAssemblyName(ByVal btnAssemblyName As String) As String
        ' Returns ".exe" for the four listed names and ".dll" for anything else. The comparison is
        ' exact and case-sensitive, so "cxfmmain" still gets ".dll".
        Dim strtype As String = ".dll"
        Dim NotDllName = "WelCome/WelComeAZ/CxFmMainDM/CxFmMain".Split("/").ToList
        If NotDllName.Contains(btnAssemblyName) Then strtype = ".exe"
        Return strtype
    End Function
#End Region


    ''' <summary>
    ''' 加载合并的panel
    ''' </summary>
    Public Sub AddRibbonItem(ByVal path As String, ByVal node As XmlElement, ByRef btnpanel As RibbonPanel)
        ' Collects button and splitbuttondata children in order. Each splitbuttondata entry
        ' becomes a pull-down button whose XML is kept by name, so its child buttons can be added
        ' after stacking; a duplicate name among them makes dict.Add throw.
        Dim list As List(Of ButtonData) = New List(Of ButtonData)
        Dim dict As New Dictionary(Of String, XmlElement)
        For Each btnElement As Xml.XmlElement In node.ChildNodes
            Dim Btntype As String = btnElement.GetAttribute("Type")
            Dim name As String = btnElement.GetAttribute("Name")
            Dim text As String = GetbtnText(btnElement.GetAttribute("Text"))
            Dim assembly_name As String = btnElement.GetAttribute("AssemblyName")
            Dim class_Name As String = btnElement.GetAttribute("ClassName")
            Dim strtype As String = GetAssemblyName(assembly_name)
            If Btntype.ToLower = "button" Then
                Dim btn As New PushButtonData(name, text, path & assembly_name & strtype, assembly_name & "." & class_Name)
                SetBtn(path, btnElement, btn)

                list.Add(btn)
            ElseIf Btntype.ToLower = "splitbuttondata" Then
                Dim splitbtn As New PulldownButtonData(name, text)
                SetBtn(path, btnElement, splitbtn)
                dict.Add(name, btnElement)
                list.Add(splitbtn)
            End If
        Next
        Dim item As IList(Of RibbonItem) = Nothing
        ' Only two or three collected entries are stacked; for any other count nothing is added to
        ' the panel and item stays Nothing.
        If list.Count = 2 Then item = btnpanel.AddStackedItems(list(0), list(1))
        If list.Count = 3 Then item = btnpanel.AddStackedItems(list(0), list(1), list(2))

        ' AddStackedItems returns the items in the order given, so item(i) is the pull-down
        ' created from list(i).
        For i = 0 To list.Count - 1
            If Not dict.ContainsKey(list(i).Name) Then Continue For
            For Each element As XmlElement In dict(list(i).Name).ChildNodes
                Dim name As String = element.GetAttribute("Name")
                Dim text As String = GetbtnText(element.GetAttribute("Text"))
                Dim assembly_name As String = element.GetAttribute("AssemblyName")
                Dim class_Name As String = element.GetAttribute("ClassName")
                Dim strtype As String = GetAssemblyName(assembly_name)
                Dim pushbutton = DirectCast(item(i), PulldownButton).AddPushButton(New PushButtonData(name, text, path & assembly_name & strtype, assembly_name & "." & class_Name))
                ' A lock attribute of exactly "1" adds the child button disabled.
                Dim strallform = element.GetAttribute("lock")
                If strallform = "1" Then pushbutton.Enabled = False
                SetBtn(path, element, pushbutton)
            Next
        Next
    End Sub
    ''' <summary>
    ''' 添加按钮属性
    ''' </summary>
    ''' <param name="path">程序所在目录</param>
    ''' <param name="node">按钮的xml配置</param>
    ''' <param name="btn">配置按钮图片、图标提示，说明等</param>
    Public Sub SetBtn(path As [String], node As XmlElement, ByRef btn As RibbonButton)
        ' Applies the optional display attributes to a button that is already on the ribbon; it is
        ' used for children of split and pull-down buttons. Missing attributes read as empty and
        ' are skipped. Image names resolve to path\Resources\<name>.png through
        ' DecryptClass.BitmapToBitmapImage, so "Wall" means "Resources\Wall.png". Helpurl becomes
        ' URL contextual help.
        Dim LargeImage As [String] = node.GetAttribute("LargeImage")
        Dim Image As [String] = node.GetAttribute("Image")
        Dim ToolTip As [String] = node.GetAttribute("ToolTip")
        Dim ToolTipImage As [String] = node.GetAttribute("ToolTipImage")
        Dim LongDescription As [String] = node.GetAttribute("LongDescription")
        Dim Helpurl As [String] = node.GetAttribute("Helpurl")

        If LargeImage <> "" Then
            btn.LargeImage = DecryptClass.BitmapToBitmapImage(path + "Resources\" + LargeImage + ".png")
        End If
        If Image <> "" Then
            btn.Image = DecryptClass.BitmapToBitmapImage(path + "Resources\" + Image + ".png")
        End If
        If ToolTip <> "" Then
            btn.ToolTip = ToolTip
        End If
        If ToolTipImage <> "" Then
            btn.ToolTipImage = DecryptClass.BitmapToBitmapImage(path + "Resources\" + ToolTipImage + ".png")
        End If
        If LongDescription <> "" Then
            btn.LongDescription = LongDescription
        End If
        If Helpurl <> "" Then
            btn.SetContextualHelp(New ContextualHelp(ContextualHelpType.Url, Helpurl))
        End If
    End Sub
    Public Sub SetBtn(path As [String], node As XmlElement, ByRef btn As ButtonData)
        ' Same attribute handling as the RibbonButton overload, but it sets ButtonData before the
        ' item is added to a panel; plain buttons, split buttons and stacked entries go through
        ' here.
        Dim LargeImage As [String] = node.GetAttribute("LargeImage")
        Dim Image As [String] = node.GetAttribute("Image")
        Dim ToolTip As [String] = node.GetAttribute("ToolTip")
        Dim ToolTipImage As [String] = node.GetAttribute("ToolTipImage")
        Dim LongDescription As [String] = node.GetAttribute("LongDescription")
        Dim Helpurl As [String] = node.GetAttribute("Helpurl")

        If LargeImage <> "" Then
            btn.LargeImage = DecryptClass.BitmapToBitmapImage(path & "Resources\" & LargeImage & ".png")
        End If
        If Image <> "" Then
            btn.Image = DecryptClass.BitmapToBitmapImage(path + "Resources\" + Image + ".png")
        End If
        If ToolTip <> "" Then
            btn.ToolTip = ToolTip
        End If
        If ToolTipImage <> "" Then
            btn.ToolTipImage = DecryptClass.BitmapToBitmapImage(path + "Resources\" + ToolTipImage + ".png")
        End If
        If LongDescription <> "" Then
            btn.LongDescription = LongDescription
        End If
        If Helpurl <> "" Then
            btn.SetContextualHelp(New ContextualHelp(ContextualHelpType.Url, Helpurl))
        End If
    End Sub


    ''' <summary>
    ''' 安装版本改变目录重置后，数据清空。
    ''' </summary>
    Private Sub DeleteAddin()
        ' Deletes the named add-in manifest from the machine-wide Addins folder of each version
        ' from 2015 through 2023; versions without the file are skipped.
        Dim str As String = ""
        ' New String(8) declares upper bound 8, giving the nine version entries listed.
        Dim arryVersion() As String = New String(8) {"2015", "2016", "2017", "2018", "2019", "2020", "2021", "2022", "2023"}
        For i As Integer = 0 To arryVersion.Length - 1
            str = "C:\ProgramData\Autodesk\Revit\Addins\" & arryVersion(i)
            Dim addinFile As String = ""
            addinFile = str & "\RevitWELSAVIO(Ixrevik).addin"
            If System.IO.File.Exists(addinFile) Then
                System.IO.File.Delete(addinFile)
            Else
                Continue For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tab按顺序排列
    ''' </summary>
    Private Sub TabListSequencing(ByVal tabNameList As List(Of String), Optional ByVal tabIndx As Integer = 10)
        ' Pulls each named tab out of the ribbon and reinserts the tabs in list order, starting at
        ' tabIndx. With the default of 10 and names "A","B", they end up at positions 10 and 11.
        ' Names not found on the ribbon are skipped.
        Dim ribbon = Autodesk.Windows.ComponentManager.Ribbon
        Dim removeTabslist As List(Of Autodesk.Windows.RibbonTab) = New List(Of Autodesk.Windows.RibbonTab)
        For Each tabName In tabNameList
            For Each item In ribbon.Tabs
                If item.Name = tabName Then
                    removeTabslist.Add(item)
                    ' The removal from Tabs during enumeration is followed at once by Exit For, so
                    ' the loop never continues over the changed collection.
                    ribbon.Tabs.Remove(item)
                    Exit For
                End If
            Next
        Next
        For Each item In removeTabslist
            ribbon.Tabs.Insert(tabIndx, item)
            tabIndx += 1
        Next
    End Sub
#Region "获取专业属性设置/打开文件时初始化数据库"
    Public Sub MDBOpened(sender As Object, e As DocumentOpenedEventArgs)
        ' Skips family documents and documents without an active project location, then always
        ' initialises properties. When RevitClass.IsOpenDoc is set it stops there. Otherwise it
        ' sets the analysis switches on the application that raised the event and connects the
        ' database in the default data folder.
        If (e.Document.IsFamilyDocument <> 0) OrElse e.Document.ActiveProjectLocation Is Nothing Then Return
        InitProjectEx(e.Document)
        If RevitClass.IsOpenDoc Then
            Return
        Else
            EnableAnalysis(CType(sender, Autodesk.Revit.ApplicationServices.Application))
            InitSqlDb(e.Document)

            Using trans As New Transaction(e.Document, "deletePFSR")
                Dim elements = New FilteredElementCollector(e.Document).OfCategory(BuiltInCategory.OST_Rooms).ToElements().ToList()
            End Using
        End If
    End Sub
#End Region
    ''' <summary>
    ''' 创建数据库
    ''' </summary>
    Private Sub DbConnection(ByVal folderPath As String, ByVal name As String, ByVal doc As Document)
        ' Initialises the supporting libraries in a fixed order. First come the CAD core and
        ' graphics library from Data\Default beside the assembly, then the document for
        ' RevitClass, then the library init classes, and finally cadInit.dk with the database path
        ' folderPath\name, so "D:\Jobs" and "Tower" give "D:\Jobs\Tower". The first exception
        ' shows a task dialog and skips every later step.
        Try
            Dim cad = New CadLib.CadCore()

            Dim proPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\"
            Dim graghpsInit As New GraphicsMathLib.Init
            graghpsInit.Init(cad, proPath & "Data\Default\")
            graghpsInit.LoadForm(cad)

            RevitClass.InitDoc(doc)
            Dim item = New FuncIxreVik.Init()
            Dim cadInit = New CADIntoLibIxreVik.Init()
            Dim UserControlProjectGongJinag = New NewUserControlProjectGongJinag.InitClass()
            Dim initRevitLib As New RevitLibIxreVik.InitClass()

            initRevitLib.init(proPath, doc)
            UserControlProjectGongJinag.Init(proPath)
            item.Init(proPath, doc)
            Dim mxc = New MXCadDrawClass.InitClass()
            mxc.Init(Assembly.GetExecutingAssembly().Location)
            cadInit.dk(Nothing, Assembly.GetExecutingAssembly().Location & "\..\", folderPath & "\" & name, doc, doc.Application)
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message)
        End Try
    End Sub
    Public Sub MDBChanged(sender As Object, e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        ' Only ever set True here; nothing in this class clears it.
        RevitClass.m_docIsChanged = True
    End Sub
    Private Sub CheckWarnings(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.FailuresProcessingEventArgs)
        ' Deletes all warnings on each failures-processing pass for any document, so warnings are
        ' not shown to the user; errors are left to Revit's normal handling.
        Dim fa As FailuresAccessor = e.GetFailuresAccessor()
        fa.DeleteAllWarnings()
    End Sub
    Private Function GetFileName(ByVal sysName As String) As String
        ' Strips a trailing ".rvt": "Tower.rvt" gives "Tower", while "Tower.rvt.bak" is returned
        ' unchanged because the text after the last dot is ".bak". The check is case-sensitive, so
        ' "Tower.RVT" is kept whole.
        If sysName.LastIndexOf(".rvt") > -1 Then
            If sysName.Substring(sysName.LastIndexOf("."), 4) = ".rvt" Then
                sysName = sysName.Substring(0, sysName.Length - 4)
            End If
        End If
        Return sysName
    End Function
    Private Sub CreateCopyProjInfo(ByVal SysPath As String, ByVal ProjectPath As String, ByVal ProjName As String, ByVal suffix As String)
        ' SysPath here is the source folder of blank files, not the shared field it shadows. The
        ' four CadEmpty files are copied with overwrite into ProjectPath\MainDB and then into
        ' ProjectPath\MainDB\CAD; CreateDirectory does nothing for folders that already exist.
        ProjectPath = ProjectPath + "\MainDB"
        System.IO.Directory.CreateDirectory(ProjectPath)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAD"), (ProjectPath & "\CadEmpty.DAD"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAI"), (ProjectPath & "\CadEmpty.DAI"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAX"), (ProjectPath & "\CadEmpty.DAX"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAM"), (ProjectPath & "\CadEmpty.DAM"), True)
        ProjectPath = ProjectPath + "\CAD"
        System.IO.Directory.CreateDirectory(ProjectPath)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAD"), (ProjectPath & "\CadEmpty.DAD"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAI"), (ProjectPath & "\CadEmpty.DAI"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAX"), (ProjectPath & "\CadEmpty.DAX"), True)
        System.IO.File.Copy((SysPath & "\CadEmpty.DAM"), (ProjectPath & "\CadEmpty.DAM"), True)
    End Sub
    Private Sub DeleteDirectory(ByVal proPath As String)
        ' Empties proPath by deleting subfolders recursively and then files, leaving proPath
        ' itself in place. The first failure, including a missing folder, shows a message box and
        ' leaves the rest undeleted.
        Try
            Dim dires() As String = System.IO.Directory.GetDirectories(proPath)
            For i As Integer = 0 To dires.Length - 1
                System.IO.Directory.Delete(dires(i), True)
            Next
            Dim files() As String = System.IO.Directory.GetFiles(proPath)
            For j As Integer = 0 To files.Length - 1
                System.IO.File.Delete(files(j))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '按Guid隐藏停靠面板
    Public Sub HideDockablePaneByGuid(inputGuid As Guid)
        ' Relies on the application field stored in OnStartup. A pane that is missing or already
        ' hidden is left alone, and any exception from looking it up is swallowed.
        Dim dockablePaneId As New DockablePaneId(inputGuid)
        Try
            Dim dockablePane As DockablePane = application.GetDockablePane(dockablePaneId)
            If dockablePane Is Nothing Then Exit Sub
            If dockablePane.IsShown Then dockablePane.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EnableAnalysis(ByVal app As Autodesk.Revit.ApplicationServices.Application)
        ' Turns off electrical, energy, mechanical, piping and structural analysis while keeping
        ' electrical and mechanical features enabled.
        app.IsElectricalAnalysisEnabled = False
        app.IsElectricalEnabled = True
        app.IsEnergyAnalysisEnabled = False
        app.IsMechanicalAnalysisEnabled = False
        app.IsMechanicalEnabled = True
        app.IsPipingAnalysisEnabled = False
        app.IsStructuralAnalysisEnabled = False
    End Sub
    ''' <summary>
    ''' Set in OnStartup from the product-name entry of the area config.
    ''' </summary>
    Private cpname As String = ""
    Public s_commandToDisable As String = "梁原位标注"
    Public RibbonName As String = ""
    ''' <summary>
    ''' Checked in OnShutdown; when it exists but holds no token, shutdown returns before logout and
    ''' cleanup.
    ''' </summary>
    Dim SysAPIObj As FENLALIO.UcSysAPI
    ''' <summary>
    ''' Set to True in OnStartup right after lock validation.
    ''' </summary>
    Private dogcheck As Boolean = False
End Class
