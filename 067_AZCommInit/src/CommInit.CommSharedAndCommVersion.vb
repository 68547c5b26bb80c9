' Links a Revit document to a project database kept beside the model as an .sdf file, to an XML
' configuration read from the assembly folder, and to a ProjectDocument3D that is built on first
' use. Reading ProjectDocment3DManager starts a chain: mProjetDB creates the .sdf from the
' template database if it is missing and opens it, UpgradeDB updates it against the template, and
' InitProjectDocment3D may replace the fresh document with one loaded from XML stored in that
' database. CommVersion stores a version string as a dictionary property on a text note type and
' compares it with the assembly version or with a version read over HTTP.
' ExecuteAddPropertyHandler runs when an external event is raised and attaches property entities
' to element ids that callers first put in its shared static list, then resets that shared state.
Imports Autodesk.Revit.DB
Imports PeltaTia
Imports RaldaZa.Az3D
Imports RaldaZa.NetExtension.Interface
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.BaseData
Imports AZPropertyOperation
Imports AZExtendProperty
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.CommDBOperation
Imports RaldaZa.Az3D.Base.AzData

''' <summary>
''' 管理Revit共享参数等初始化信息
''' </summary>
Public Class CommShared
    Private tempDoc As Autodesk.Revit.DB.Document = Nothing
    Private tempApp As Autodesk.Revit.ApplicationServices.Application = Nothing
    Private tempProjetPath As String = ""
    ''' <summary>
    ''' Taken from the model path's string hash, so two instances created for the same path report
    ''' the same ID.
    ''' </summary>
    Private tempID As Integer = -1
    Private tempDocument3D As ProjectDocument3D = Nothing
    ''' <summary>
    ''' Stays Nothing until mProjetDB opens the project database or InitProjectDB supplies one;
    ''' IsExistProjetDB reports only whether it has been set.
    ''' </summary>
    Private tempDb As ISqlDB = Nothing
    Private tempPropertyOperate As PropertyOperate_Dictionary = Nothing
    Private tempBillQuotaDataManager As BillQuotaManager = Nothing
    ''' <summary>
    ''' Becomes True only at the end of InitProjectDocment3D, which runs inside the first read of
    ''' ProjectDocment3DManager.
    ''' </summary>
    Private tempIsActivationFunction As Boolean = False

    Private _sysExePath As String
    ''' <summary>
    ''' 启动时的程序集路径
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SysExePath As String
        Get
            ' Every read recomputes the folder and overwrites the backing field, so a value stored
            ' through the private setter does not last past the next read.
            _sysExePath = CurreSysPath()
            Return _sysExePath
        End Get
        Private Set(value As String)
            _sysExePath = value
        End Set
    End Property

    Private _baseProperty As AZPropertyOperation.BaseProperty
    ''' <summary>
    ''' 获取创建基本属性数据管理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BaseProperty As AZPropertyOperation.BaseProperty
        Get
            ' The first read pulls in the configuration and ProjectDocment3DManager, which can set
            ' up the whole database and document; the AnewInitProjectDocment3D overloads set
            ' _baseProperty to Nothing so the next read builds it against the new document.
            If _baseProperty Is Nothing Then _baseProperty = New AZPropertyOperation.BaseProperty(tempDoc, AzXmlConfig, ProjectDocment3DManager)
            Return _baseProperty
        End Get
        Set(value As AZPropertyOperation.BaseProperty)
            _baseProperty = value
        End Set
    End Property

    Private tempAzXmlConfig As AzXmlConfig3D = Nothing

    ''' <summary>
    ''' 获取配置文件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AzXmlConfig As AzXmlConfig3D
        Get
            ' The configuration is loaded once and cached in tempAzXmlConfig; later reads return
            ' the same object.
            If tempAzXmlConfig Is Nothing Then
                AzXmlConfigLoad()
            End If
            Return tempAzXmlConfig
        End Get
    End Property

    Private tempSysDb As ISqlDB = Nothing

    ''' <summary>
    ''' 获取项目管理数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProjectDocment3DManager As ProjectDocument3D
        Get
            If tempDocument3D Is Nothing Then
                Dim args As ProjectDocumentArgs = New ProjectDocumentArgs
                args.Pattern = RaldaZa.AzBase3D.ProjectDocumentPattern.Create
                ' The order matters: mProjetDB makes sure the project .sdf exists and is open, and
                ' UpgradeDB then brings it up to date against the template database in the
                ' assembly folder, all before any document reads from it.
                UpgradeDB(mProjetDB, OpenDB(CurreSysPath() + My.Resources.ResourceDBFileName))
                ' A Create-mode document is built first and assigned, because InitProjectDocment3D
                ' reads tempDocument3D (IsUpdateXml) and may then replace it.
                tempDocument3D = New ProjectDocument3D(args, BillQuotaData(), mProjetDB)
                InitProjectDocment3D()
                AzAzDataConfigLoad()
            End If
            Return tempDocument3D
        End Get
    End Property

    ''' <summary>
    ''' 数据库属性管理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PropertyOperate As PropertyOperate_Dictionary
        Get
            If tempPropertyOperate Is Nothing Then
                ' GetPropertyOperate also stores the new instance in tempPropertyOperate itself,
                ' so assigning its result here again leaves the same object.
                tempPropertyOperate = GetPropertyOperate()
            End If
            Return tempPropertyOperate
        End Get
    End Property

    Private Function GetPropertyOperate() As PropertyOperate_Dictionary
        ' Built from the configuration, which is loaded here if no earlier read has loaded it, and
        ' from the document given to the constructor.
        tempPropertyOperate = New PropertyOperate_Dictionary(AzXmlConfig, tempDoc)
        Return tempPropertyOperate
    End Function

    ''' <summary>
    ''' 当前管理文档
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Docment As Autodesk.Revit.DB.Document
        Get
            Return tempDoc
        End Get
    End Property


    ''' <summary>
    ''' 获取当前路径
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CurreSysPath() As String
        ' The folder of the assembly (its file name left out), e.g. "D:\Az\AZCommInit.dll" gives "D:\Az\".
        Dim sysPath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\"
        Return sysPath
    End Function


    ''' <summary>
    ''' 加载数据配置文件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function BillQuotaData() As BillQuotaManager
        ' Cached and bound to the database that mProjetDB returns at creation time; the
        ' AnewInitProjectDocment3D overloads clear the field so that a new manager with new bill
        ' and quota tags is built.
        If tempBillQuotaDataManager Is Nothing Then
            tempBillQuotaDataManager = New BillQuotaManager(mProjetDB)
        End If
        Return tempBillQuotaDataManager
    End Function

    ''' <summary>
    ''' 加载配置文件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AzXmlConfigLoad()
        Dim path As String = SysExePath + My.Resources.XmlConfigName
        If tempAzXmlConfig Is Nothing Then
            ' XmlHelp.GetDecryptContent turns the encrypted file into an XmlDocument that
            ' AzXmlConfig3D reads.
            Dim doc As Xml.XmlDocument = XmlHelp.GetDecryptContent(path)
            tempAzXmlConfig = New AzXmlConfig3D(doc)
            '无数据库加载补充配置代码
            Dim plusPath = $"{SysExePath}AzPlusConfig.xml"
            ' The extra AzPlusConfig.xml is optional; when it is in the assembly folder, its
            ' component types are added to the loaded configuration.
            If IO.File.Exists(plusPath) Then
                tempAzXmlConfig.AppendCommopentTypeByAZTZFile(plusPath)
            End If
        End If
    End Sub

#Region "AzDataXmlConfig数据加载"
    Private Sub AzAzDataConfigLoad()

    End Sub
#End Region

    ''' <summary>
    ''' 获取当前管理文档
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Application As Autodesk.Revit.ApplicationServices.Application
        Get
            Return tempApp
        End Get
    End Property

    ''' <summary>
    ''' 获取ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ID As Integer
        Get
            Return tempID
        End Get
    End Property

    ''' <summary>
    ''' 获取项目文件路径
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProjetPath As String
        Get
            Return tempProjetPath
        End Get
    End Property

    ''' <summary>
    ''' 数据库是否已存在
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsExistProjetDB As Boolean
        Get
            Return Not tempDb Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' 是否已激活功能
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsActivationFunction As Boolean
        Get
            Return tempIsActivationFunction
        End Get
    End Property

    ''' <summary>
    ''' 获取数据库
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property mProjetDB As ISqlDB
        Get
            If tempDb Is Nothing Then
                ExistDB(tempProjetPath)
                ' The database path is the model path with its extension swapped, e.g.
                ' "D:\p\Plant.rvt" gives "D:\p\Plant.sdf"; a path with no "." makes LastIndexOf
                ' return -1 and Substring throw, so the model must have a saved file name.
                Dim path As String = $"{tempProjetPath.Substring(0, tempProjetPath.LastIndexOf("."c))}.sdf"
                tempDb = GetProjectDB(path)
            End If
            ' DirectCast requires the cached database to be an SdfDB; a different ISqlDB passed to
            ' InitProjectDB throws InvalidCastException here.
            Dim sdf As SdfDB = DirectCast(tempDb, SdfDB)
            If sdf.IsNullConnection Then
                Dim path As String = $"{tempProjetPath.Substring(0, tempProjetPath.LastIndexOf("."c))}.sdf"
                tempDb = GetProjectDB(path)
                ' The reopened handle is passed to the project document as well, so the document
                ' does not keep using the database whose connection was lost.
                If ProjectDocment3DManager IsNot Nothing Then
                    ProjectDocment3DManager.ProjectDB = tempDb
                End If
            End If
            Return tempDb
        End Get

    End Property

    ''' <summary>
    ''' 创建管理
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal doc As Autodesk.Revit.DB.Document)
        tempDoc = doc
        ' With this constructor tempApp stays Nothing, so the Application property returns Nothing
        ' for such instances.
        tempProjetPath = doc.PathName
        tempID = tempProjetPath.GetHashCode()
    End Sub

    Public Sub New(ByVal comData As Autodesk.Revit.UI.ExternalCommandData)
        tempApp = comData.Application.Application
        ' Takes both the application and the document of the active view from the command data, so
        ' Application is available.
        tempDoc = comData.Application.ActiveUIDocument.Document
        tempProjetPath = tempDoc.PathName
        tempID = tempProjetPath.GetHashCode()
    End Sub


    ''' <summary>
    ''' 初始化项目数据库管理
    ''' </summary>
    ''' <param name="db"></param>
    ''' <remarks></remarks>
    Public Sub InitProjectDB(ByVal db As ISqlDB)
        ' Only the cached handle is replaced; a ProjectDocument3D or BillQuotaManager already
        ' built keeps the database it was given.
        tempDb = db
    End Sub

    ''' <summary>
    ''' 初始化文档管理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitProjectDocment3D()
        Dim xmlDoc As New Xml.XmlDocument
        Dim proDBOpera As New ProjDBOperation(mProjetDB)
        ' Looks in the project database for a stored file entry named "ProjectDocumentXml"; if
        ' there is none, the Create-mode document built by ProjectDocment3DManager stays in place.
        Dim prjFileStroage As ProjFileStorage = proDBOpera.GetProj_FileStorageModel("ProjectDocumentXml")
        If prjFileStroage IsNot Nothing Then
            Dim str As String = FileHelpClass.FileReadToString(prjFileStroage.FileByte)
            xmlDoc.LoadXml(str)
            ' When the stored XML needs updating, a fresh Create-mode document is built in place
            ' of loading it; otherwise the document is rebuilt from the stored XML.
            If tempDocument3D.IsUpdateXml(xmlDoc) Then
                Dim args As ProjectDocumentArgs = New ProjectDocumentArgs
                args.Pattern = RaldaZa.AzBase3D.ProjectDocumentPattern.Create
                tempDocument3D = New ProjectDocument3D(args, BillQuotaData(), mProjetDB)
            Else
                tempDocument3D = New ProjectDocument3D(xmlDoc, BillQuotaData(), mProjetDB)
            End If
        End If
        tempIsActivationFunction = True
    End Sub

    Private Sub UpgradeDB(ByVal proDb As SdfDB, ByVal mainDB As SdfDB)
        '创建版本更新
        Dim dbVers As ProjDBVersionUpdate = New ProjDBVersionUpdate(proDb, mainDB)
        '加载升级更新数据
        dbVers.CheckUpdate()
        Dim proVerNo As Version = dbVers.GetVersion()
    End Sub

    ''' <summary>
    ''' 重新连接工程数据库 并替换表管理器的ISqlDB
    ''' </summary>
    ''' <param name="tdb"></param>
    ''' <remarks></remarks>
    Public Sub AfreshConnectionProjectDB(ByVal tdb As ISqlDB)
        Dim sdf As SdfDB = DirectCast(tempDb, SdfDB)
        If sdf.IsNullConnection Then
            ' Reopens the database only when its connection is null; unlike mProjetDB, it does not
            ' pass the new handle to the project document.
            Dim path As String = $"{tempProjetPath.Substring(0, tempProjetPath.LastIndexOf("."c))}.sdf"
            tempDb = GetProjectDB(path)
        End If
    End Sub

    ''' <summary>
    ''' 重新对工程数据进行计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Function AnewInitProjectDocment3D() As Boolean
        ' tempDocument3D is used directly, so ProjectDocment3DManager must have been read before;
        ' otherwise this line throws NullReferenceException.
        Dim dicCptSingle As Dictionary(Of Integer, Model.Cpt_CalcSingle) = tempDocument3D.CptCalcSingleDic
        Dim lisHandMadeCalcDetail As List(Of Model.NodeHandCalculaModel) = tempDocument3D.NodeHandCalculaModelList
        Dim args As ProjectDocumentArgs = New ProjectDocumentArgs
        ' Bill name, quota name and ventilation setting are copied from the current project info,
        ' so the rebuilt document keeps these settings.
        args.BillTag = tempDocument3D.ProjectInfo.BillName
        args.Pattern = RaldaZa.AzBase3D.ProjectDocumentPattern.Create
        args.VentilationAccept = tempDocument3D.ProjectInfo.VentilAccept
        args.QuotaTag = tempDocument3D.ProjectInfo.QuotaName
        tempDocument3D.ClearQDAndDEData()
        ' Rule files are looked up by tag in the Config folder, e.g. a bill name "B1" gives
        ' "<assembly folder>Config\B1.bill".
        Dim billPath As String = $"{CurreSysPath()}Config\{args.BillTag}.bill"
        Dim quotaPath As String = $"{CurreSysPath()}Config\{args.QuotaTag}.quota"
        tempDocument3D.AnewLoadQDAndDeData(billPath, quotaPath)
        tempDocument3D.AnewLoadRuleQDData(billPath, quotaPath)

        tempBillQuotaDataManager = Nothing
        Dim bqm As BillQuotaManager = BillQuotaData()
        bqm.BillTag = args.BillTag
        bqm.QuotaTag = args.QuotaTag
        ' The system loop is exported before the document is replaced and read back into the new
        ' one, so loops survive the rebuild.
        Dim sysLoop As System.Xml.XmlElement = tempDocument3D.ExportSystemLoopToXmlElement
        tempDocument3D = New ProjectDocument3D(args, bqm, mProjetDB)
        tempDocument3D.ReadSystemLoopForXmlElement(sysLoop)
        _baseProperty = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Builds the new document from the given XML; bill and quota rules are reloaded only when
    ''' isLoadQDRule is True, and the system loop is not carried over.
    ''' </summary>
    Public Function AnewInitProjectDocment3D(ByVal xmlDoc As Xml.XmlDocument, ByVal isLoadQDRule As Boolean) As Boolean
        Dim dicCptSingle As Dictionary(Of Integer, Model.Cpt_CalcSingle) = tempDocument3D.CptCalcSingleDic
        Dim lisHandMadeCalcDetail As List(Of Model.NodeHandCalculaModel) = tempDocument3D.NodeHandCalculaModelList
        Try
            Dim args As ProjectDocumentArgs = New ProjectDocumentArgs
            args.BillTag = tempDocument3D.ProjectInfo.BillName
            args.Pattern = RaldaZa.AzBase3D.ProjectDocumentPattern.Create
            args.VentilationAccept = tempDocument3D.ProjectInfo.VentilAccept
            args.QuotaTag = tempDocument3D.ProjectInfo.QuotaName
            If isLoadQDRule Then
                Dim billPath As String = $"{CurreSysPath()}Config\{args.BillTag}.bill"
                Dim quotaPath As String = $"{CurreSysPath()}Config\{args.QuotaTag}.quota"
                tempDocument3D.AnewLoadQDAndDeData(billPath, quotaPath)
                tempDocument3D.AnewLoadRuleQDData(billPath, quotaPath)
            End If

            tempBillQuotaDataManager = Nothing
            Dim bqm As BillQuotaManager = BillQuotaData()
            bqm.BillTag = args.BillTag
            bqm.QuotaTag = args.QuotaTag
            tempDocument3D = New ProjectDocument3D(xmlDoc, bqm, mProjetDB)
            _baseProperty = Nothing
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 如果不存在则创建
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks></remarks>
    Private Sub ExistDB(ByVal path As String)
        ' The directory keeps its trailing backslash, e.g. "D:\p\Plant.rvt" gives "D:\p\".
        Dim directoryPath As String = path.Substring(0, path.LastIndexOf("\") + 1)
        Dim docName As String = GetDocName(path)
        Dim dbPath As String = $"{directoryPath}{docName}.sdf"
        ' The template is copied only when no database file exists, so an existing project
        ' database is never replaced; File.Copy throws if the template is absent.
        If Not IO.File.Exists(dbPath) Then
            Dim mainDbPath As String = CurreSysPath() + My.Resources.ResourceDBFileName
            IO.File.Copy(mainDbPath, dbPath)
        End If
    End Sub

    ''' <summary>
    ''' 获取文档的名称
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDocName(ByVal path As String) As String
        Dim docName As String = path.Substring(path.LastIndexOf("\") + 1)
        ' The extension is stripped, e.g. "D:\p\Plant.rvt" gives "Plant", so that ExistDB copies the template to the
        ' file that mProjetDB opens (the model path with its extension replaced by .sdf).
        If docName.LastIndexOf("."c) > -1 Then docName = docName.Substring(0, docName.LastIndexOf("."c))
        Return docName
    End Function

End Class

''' <summary>
''' 版本信息
''' </summary>
''' <remarks></remarks>
Public Class CommVersion
    ''' <summary>
    ''' Reading and writing of the version dictionary use this same GUID and the name "AZCommunity",
    ''' so both must stay the same to find the stored value.
    ''' </summary>
    Private ReadOnly tempGuid As Guid = New Guid("98D1A79E-6DE0-46cc-B711-4F1FA6A324B5")
    Private mPropertyOperate As PropertyOperate_Dictionary = Nothing
    Private mDoc As Autodesk.Revit.DB.Document = Nothing

    ''' <summary>
    ''' 获取当前软件版本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property CurrVersion As Version
        Get
            ' Each read asks the assembly for its version again; nothing is cached.
            Return GetCurrVersion()
        End Get
    End Property

    Public Sub New(ByVal doc As Autodesk.Revit.DB.Document, ByVal config As AzXmlConfig3D)
        mDoc = doc
        mPropertyOperate = New PropertyOperate_Dictionary(config, doc)
    End Sub


    ''' <summary>
    ''' 获取属性组版本号
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPropertyVersionNo() As String
        Dim str As String = "0.0.0.0"
        Dim textType As TextNoteType
        Dim timLins As List(Of Element) = mPropertyOperate.GetElementType("风管管件")
        If timLins.Count <> 0 Then
            ' Only the first matching type is read; it is assigned to a TextNoteType variable, so
            ' the returned element must be one.
            textType = timLins(0)
            Dim objDic As Object = mPropertyOperate.GetPropertyValue(Of Dictionary(Of String, String))(textType, tempGuid, "AZCommunity")
            If objDic IsNot Nothing Then
                Dim dicData As Dictionary(Of String, String) = objDic
                ' A stored dictionary without the "VersionNo" key makes this lookup throw
                ' KeyNotFoundException.
                str = dicData("VersionNo")
            End If
        End If
        Return str
    End Function

    ''' <summary>
    ''' 当前版本是否相同
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsEquallyVersion() As Boolean
        Dim proVer As Version = New Version(GetPropertyVersionNo)
        ' Version compares every component; a stored "1.2" has an undefined build number and does
        ' not equal an assembly version 1.2.0.0.
        Return proVer = CurrVersion()
    End Function

    ''' <summary>
    ''' 是否是更新的版本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsUpdateVersion() As Boolean
        Dim dllVer As Version = New Version(GetPropertyVersionNo)
        Return dllVer < CurrVersion()
    End Function

    ''' <summary>
    ''' 当前版本是否高于项目版本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsTallCurrVersion() As Boolean
        Dim dllVer As Version = New Version(GetPropertyVersionNo)
        Return dllVer > CurrVersion()
    End Function

    ''' <summary>
    ''' 添加或更新当前版本号
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddOrUpdateVersionNo()
        Dim textType As TextNoteType
        Dim timLins As List(Of Element) = mPropertyOperate.GetElementType("风管管件")
        Dim dicData As Dictionary(Of String, String) = New Dictionary(Of String, String)
        dicData.Add("VersionNo", CurrVersion.ToString)

        ' An existing type gets its property updated; otherwise FamilyClass returns a text note
        ' type by that name, and the final argument of AddOrUpdatePropertyDicStr differs between
        ' the two branches.
        If timLins.Count <> 0 Then
            textType = timLins(0)
            mPropertyOperate.AddOrUpdatePropertyDicStr(textType, tempGuid, "AZCommunity", dicData, False)
        Else
            textType = FamilyClass.GetTextNoteTypeElementType(mDoc, "风管管件")
            mPropertyOperate.AddOrUpdatePropertyDicStr(textType, tempGuid, "AZCommunity", dicData, True)
        End If
    End Sub

    ''' <summary>
    ''' 更新提示
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UpdateInfoPrompt() As Boolean
        Dim sel As Boolean = True
        Dim websiteVer As Version = GetWebsiteVersion()
        If websiteVer > CurrVersion Then
        End If
        Return sel
    End Function

    ''' <summary>
    ''' 获取网站版本
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetWebsiteVersion() As Version
        Dim jxver As String = "0.0.0.0"
        Try
            Dim jdata As String = GetBackJsonData()
            ' The response is parsed by splitting rather than by a JSON library: the leading "{"
            ' is trimmed, the text is split on commas, and each part is split on colons, so a
            ' value that contains a comma or colon is cut short.
            Dim jdats As String() = jdata.Trim(New Char() {"{"c}).Split(","c)
            For Each tm In jdats
                Dim tmar As String() = tm.Split(":"c)
                If tmar(0).Trim(New Char() {""""c}) = "Ver" Then
                    jxver = tmar(1).Trim(New Char() {""""c})
                    Exit For
                End If
            Next
            jxver = jxver.Replace("Ver", "").Replace("Vip", "")
            Dim netver As Version = New Version(jxver)
            Return netver

        Catch ex As Exception
            ' A failed request or an unparsable value returns the assembly version, so a
            ' comparison against CurrVersion then finds no newer version.
            Return GetCurrVersion()
        End Try
    End Function

    ''' <summary>
    ''' 获取当前软件版本
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCurrVersion() As Version
        ' My.Application.Info.Version is the version of the assembly this project builds, the
        ' value that AddOrUpdateVersionNo writes and that the comparisons use.
        Return My.Application.Info.Version
    End Function



    Private Function GetBackJsonData() As String
        Try
            ' Sends a request to a fixed update address and reads the whole body as UTF-8 text.
            Dim req As Net.HttpWebRequest = DirectCast(Net.HttpWebRequest.Create("https://update.example/updateversion.data"), Net.HttpWebRequest)
            req.ServicePoint.Expect100Continue = False '不发送Expect100Continue，不发送保存一个Ping数据包
            req.ServicePoint.UseNagleAlgorithm = False '禁止使用Nagle算法，立即发送数据包。保存连接开关
            req.AllowWriteStreamBuffering = False '禁用缓冲，默认为允许，如果不是从Web读取大量数据，并将其缓冲到内存中设置为False。
            req.Proxy = Nothing '禁用代理服务器重定向

            ' Get the response.
            Dim res As Net.WebResponse = req.GetResponse()
            Dim st = res.GetResponseStream
            Dim myStreamReader As IO.StreamReader = New IO.StreamReader(st, System.Text.Encoding.UTF8)
            Dim retString As String = myStreamReader.ReadToEnd()
            myStreamReader.Close()
            st.Close()
            res.Close()
            req.Abort()
            req = Nothing
            Return retString
        Catch ex As Exception
            ' On any failure the user sees a message box, and a built-in JSON-like string is
            ' returned so that GetWebsiteVersion still has text to parse.
            MsgBox("获取xml失败!", MsgBoxStyle.OkOnly, "提示")
            Return "{'Desc':'Ver1.0','Ver':'1.0.0.0','ApiVersion':'v1.0', " &
        "'Status':405,'Errcode':0,'Data':[{'UserName':'DemoUser','GW':'Admin'}]}"
        End Try
    End Function
End Class

''' <summary>
''' 执行添加属性
''' </summary>
''' <remarks></remarks>
Public Class ExecuteAddPropertyHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler


    ''' <summary>
    ''' Revit calls this when the matching external event is raised; all queued elements are changed
    ''' inside one transaction that is committed once.
    ''' </summary>
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        If doc IsNot Nothing Then
            Using trans As New Autodesk.Revit.DB.Transaction(doc, "开始添加新属性")
                trans.Start()
                For Each elmid In ElemIdList
                    Dim elem As Autodesk.Revit.DB.Element = doc.GetElement(elmid)
                    ' Missing ids, element types, elements whose type cannot be found and elements
                    ' without a Location are skipped without stopping the loop.
                    If elem IsNot Nothing AndAlso Not TypeOf elem Is ElementType Then
                        Dim elemtype As Autodesk.Revit.DB.Element = doc.GetElement(elem.GetTypeId)
                        If elemtype Is Nothing Then Continue For
                        If elem.Location Is Nothing Then Continue For
                        ' Outside system-loop drawing, the dictionary is emptied before each
                        ' element so no values are left over for ElemAddEntity; while
                        ' IsDrawSystemLoop is True, the dictionary that callers filled goes
                        ' unchanged to every element.
                        If Not IsDrawSystemLoop Then
                            If SystemLoopPropertyDic Is Nothing Then
                                SystemLoopPropertyDic = New Dictionary(Of String, String)
                            Else
                                SystemLoopPropertyDic.Clear()
                            End If
                        End If
                        ' Entities are added only when CommInit reports shared parameters and has
                        ' a PropertyOperate; otherwise elements pass through unchanged.
                        If CommInit.IsExistShared Then
                            If CommInit.PropertyOperate IsNot Nothing Then
                                CommInit.PropertyOperate.ElemAddEntity(elem, elemtype, ExecuteAddPropertyHandler.SystemLoopPropertyDic)
                            End If
                        End If
                    End If
                Next
                trans.Commit()
            End Using

            ' After the commit the shared state is reset, so the next event starts with an empty
            ' queue and outside system-loop mode.
            If SystemLoopPropertyDic IsNot Nothing Then SystemLoopPropertyDic.Clear()
            If ElemIdList IsNot Nothing Then ElemIdList.Clear()
            IsDrawSystemLoop = False
        End If
    End Sub
    ''' <summary>
    ''' The static fields are shared by every handler instance; callers set them before raising the
    ''' event, and Execute clears them.
    ''' </summary>
    Public Shared IsDrawSystemLoop As Boolean = False
    ''' <summary>
    ''' 加载属性项
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared SystemLoopPropertyDic As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' Ids queued for the next Execute; it may contain elements that are later skipped.
    ''' </summary>
    Public Shared ElemIdList As List(Of ElementId) = New List(Of Autodesk.Revit.DB.ElementId)

    ''' <summary>
    ''' Returns the same text that Execute uses as its transaction name.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "开始添加新属性"
    End Function


End Class
