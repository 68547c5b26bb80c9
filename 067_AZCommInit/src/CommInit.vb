' Keeps a shared registry of CommShared entries, one per Revit document and keyed by the hash of
' the document's path, and tracks one of them as the current entry that nearly every accessor here
' delegates to. The init entry points check the active document, register it and make it current,
' and show the update prompt once. They then set the system path and hand the project path, system
' path and both databases back through ByRef arguments. Accessors that read mCurrCommShared need
' one of these inits to run first. Disposing a document removes its entry and picks another
' current one.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RaldaZa.NetExtension.Interface
Imports RaldaZa.NetExtension.NetExtension
Imports System.Xml
Imports AZExtendProperty
Imports RevitLibIxreVik
Imports AZPropertyOperation

Public Class CommInit
    ''' <summary>
    ''' Shared across the whole session, so the version update prompt appears only for the first
    ''' successful init and never again.
    ''' </summary>
    Private Shared mIsUpdateInfo As Boolean = True
    ''' <summary>
    ''' Each entry's ID is compared with doc.PathName.GetHashCode(), so documents with equal paths
    ''' resolve to the same entry.
    ''' </summary>
    Private Shared mListCommShared As New List(Of CommShared)


    ''' <summary>
    ''' One-shot flag: the .azdb deletion message is shown at most once per session, while
    ''' DeleteDbPrompt still returns True on later calls.
    ''' </summary>
    Private Shared mIsShowDBPrompt As Boolean = True

    ''' <summary>
    ''' Set by InitProperty and reassigned by ProjecDBDispose; Nothing until the first init.
    ''' </summary>
    Private Shared mCurrCommShared As CommShared = Nothing

    Private Shared _systemDb As ISqlDB
    Private Shared _azSysDataDBOperationClass As AzSysDataDBOperationClass

    Private Shared ReadOnly Property mSystemDb As ISqlDB
        Get
            ' Created on first read from whatever CurrSysPath holds at that moment, then cached
            ' and never rebuilt, so later changes to CurrSysPath do not reach it.
            If _systemDb Is Nothing Then _systemDb = CommDBOperation.GetSysDB(CurrSysPath)
            Return _systemDb
        End Get
    End Property

    Public Shared ReadOnly Property AzSysDataDBOperationClass As AzSysDataDBOperationClass
        Get
            ' Built lazily around the same cached system database, so reading it also forces
            ' mSystemDb to be created.
            If _azSysDataDBOperationClass Is Nothing Then _azSysDataDBOperationClass = New AzSysDataDBOperationClass(mSystemDb)
            Return _azSysDataDBOperationClass
        End Get
    End Property

    Public Shared ReadOnly Property IsExistShared() As Boolean
        Get
            Return mCurrCommShared IsNot Nothing
        End Get
    End Property

    Public Shared ReadOnly Property SystPath() As String
        Get
            Return CurrSysPath
        End Get
    End Property


    Private Shared IsExit As Boolean = False
    Private Shared CurrSysPath As String = ""

#Region "数据库释放，连接"
    Public Shared Sub ProjecDBDispose(ByVal doc As Document)
        Dim comShared As CommShared = mListCommShared.FirstOrDefault(Function(x) x.ID = doc.PathName.GetHashCode())
        ' Pending XML data is written to the project database and the database is released only
        ' when one exists and the entry's function is active.
        If comShared IsNot Nothing AndAlso comShared.IsExistProjetDB AndAlso comShared.IsActivationFunction Then
            ProjectDocment3DManager.SaveXmlDataToDb()
            CommDBOperation.ProjecDBDispose(comShared.mProjetDB)
            IsExit = True
        End If

        ' The entry is removed even when nothing was saved, and then any entries whose Revit
        ' document is no longer valid are pruned too.
        If comShared IsNot Nothing Then
            mListCommShared.Remove(comShared)
            Dim count As Integer = mListCommShared.Count
            ' Walks backwards so that removing an item does not shift the indices still to be
            ' visited.
            For i = count - 1 To 0 Step -1
                comShared = mListCommShared(i)
                If Not comShared.Docment.IsValidObject Then
                    mListCommShared.Remove(comShared)
                End If
            Next
            If mListCommShared.Count > 0 Then
                ' The current entry is kept if it survived the pruning; otherwise the first
                ' remaining entry becomes current.
                If mCurrCommShared Is Nothing OrElse Not mListCommShared.Contains(mCurrCommShared) Then mCurrCommShared = mListCommShared(0)
            Else
                mCurrCommShared = Nothing
            End If
        End If

    End Sub
    Public Shared Sub ProjecDBSave(ByVal doc As Document)
        Dim comShared As CommShared = mListCommShared.FirstOrDefault(Function(x) x.ID = doc.PathName.GetHashCode())
        ' Saves without releasing the database or touching the registry.
        If comShared IsNot Nothing AndAlso comShared.IsExistProjetDB Then
            ProjectDocment3DManager.SaveXmlDataToDb()
        End If
    End Sub
    ''' <summary>
    ''' Applies only to the current entry and does nothing when no init has run.
    ''' </summary>
    Public Shared Sub SetProjecDBD(ByVal db As ISqlDB)
        If mCurrCommShared IsNot Nothing Then
            mCurrCommShared.InitProjectDB(db)
        End If
    End Sub

    Public Shared Sub AfreshConnectionProjectDB(ByVal db As ISqlDB)
        If mCurrCommShared IsNot Nothing Then
            mCurrCommShared.AfreshConnectionProjectDB(db)
        End If
    End Sub

    Public Shared Function IsOpenProject() As Boolean
        ' Looks up by the current document's path, so it needs a current entry to exist.
        Dim commShared As CommShared = mListCommShared.FirstOrDefault(Function(x) x.ID = CurrDocument.PathName.GetHashCode())

        Return commShared IsNot Nothing
    End Function

    Public Shared Sub SystemDBDispose()
        ' Reading mSystemDb here creates the database if it was never opened, only to dispose it.
        CommDBOperation.SystemDBDispose(mSystemDb)
    End Sub

    Private Shared Function XmlPropertyFilePath() As String
        Return CurrSysPath & "\Excel\XMLSetting\属性设置.xml"
    End Function

    Public Shared Sub SaveXmlClassificationKeyConvert()
        Dim xmlDoc As System.Xml.XmlDocument

        ' Reads and decrypts the property settings file, replaces its CptTypeMatchKeyList node
        ' with the current config's list, then encrypts and writes it back to the same path.
        xmlDoc = PeltaTia.XmlHelp.GetDecryptContent(XmlPropertyFilePath)
        xmlDoc = PeltaTia.XmlHelp.RewriteXmlNode(xmlDoc, AzXmlConfig3D().CptTypeMatchKeyList, "CptTypeMatchKeyList")
        PeltaTia.XmlHelp.SaveEncryptContent(XmlPropertyFilePath(), xmlDoc)
    End Sub

#End Region

#Region "非Addin初始化"
    Public Shared Sub InitProperty(ByVal doc As Document)
        Dim id As Integer = doc.PathName.GetHashCode
        Dim comShared As CommShared = mListCommShared.FirstOrDefault(Function(x) x.ID = id)
        If comShared Is Nothing Then
            comShared = New CommShared(doc)
            mListCommShared.Add(comShared)
        End If
        ' An entry that is already registered is still made current, which is how switching
        ' between open documents takes effect.
        mCurrCommShared = comShared
    End Sub
#End Region

#Region "Addin初始化"
    Public Shared Sub InitProperty(ByVal comData As Autodesk.Revit.UI.ExternalCommandData)
        Dim doc As Document = comData.Application.ActiveUIDocument.Document
        Dim id As Integer = doc.PathName.GetHashCode
        Dim comShared As CommShared = mListCommShared.FirstOrDefault(Function(x) x.ID = id)
        If comShared Is Nothing Then
            comShared = New CommShared(comData)
            mListCommShared.Add(comShared)
        End If
        mCurrCommShared = comShared
    End Sub

    Public Shared Function BaseInit(ByRef comData As Autodesk.Revit.UI.ExternalCommandData, Optional ByRef projetPath As String = "", Optional ByRef sysPath As String = "", Optional ByRef projetDB As ISqlDB = Nothing, Optional ByRef sysDB As ISqlDB = Nothing) As Boolean
        ' Forwards unchanged to the ExternalCommandData initializer.
        Return InitPropertyAndDataBaseAndCalculateXml(comData, projetPath, sysPath, projetDB, sysDB)
    End Function

    Private Shared Function InitPropertyAndDataBaseAndCalculateXml(ByRef comData As Autodesk.Revit.UI.ExternalCommandData, Optional ByRef projetPath As String = "", Optional ByRef sysPath As String = "", Optional ByRef projetDB As ISqlDB = Nothing, Optional ByRef sysDB As ISqlDB = Nothing) As Boolean
        Dim doc As Document = comData.Application.ActiveUIDocument.Document
        ' Family documents and documents without an active project location are rejected before
        ' anything is registered.
        If doc.IsFamilyDocument Or doc.ActiveProjectLocation Is Nothing Then Return False
        Dim path As String = doc.PathName
        ' Template paths are refused, using the same ".rte" test as IsRteType.
        If IsRteType(path) Then Return False
        ' An unsaved document has no path to key on, so the user is asked to save it; if it still
        ' has no path afterwards, init fails.
        If String.IsNullOrEmpty(path.Trim) Then
            comData.Application.ActiveUIDocument.SaveAs()
            path = doc.PathName
            If String.IsNullOrEmpty(path.Trim) Then Return False
        End If

        InitProperty(comData)


        Dim pd As ProjectDocument3D

        If mIsUpdateInfo Then
            ' Needs mCurrCommShared, which InitProperty has just set.
            Dim commVersion As New CommVersion(comData.Application.ActiveUIDocument.Document, mCurrCommShared.AzXmlConfig)
            commVersion.UpdateInfoPrompt()
            mIsUpdateInfo = False
        End If
        RevitClass.InitDoc(mCurrCommShared.Docment)
        ' Keeps the text before the last backslash, for example "D:\Work\A.rvt" gives "D:\Work".
        projetPath = mCurrCommShared.ProjetPath.Substring(0, mCurrCommShared.ProjetPath.LastIndexOf("\"c))
        ' CurrSysPath has to be set before mSystemDb is read two lines below, because that first
        ' read fixes the system database path.
        CurrSysPath = mCurrCommShared.SysExePath
        sysPath = mCurrCommShared.SysExePath
        projetDB = mCurrCommShared.mProjetDB
        sysDB = mSystemDb

        pd = mCurrCommShared.ProjectDocment3DManager
        ' Returns True only when the project database is reported as old, meaning the deletion
        ' prompt did not apply.
        Return Not DeleteDbPrompt(mCurrCommShared.ProjetPath)
    End Function

    ''' <summary>
    ''' Same sequence as the ExternalCommandData overload, but registers through the Document-based
    ''' InitProperty.
    ''' </summary>
    Private Shared Function InitPropertyAndDataBaseAndCalculateXml(ByVal uiApp As Autodesk.Revit.UI.UIApplication, Optional ByRef projetPath As String = "", Optional ByRef sysPath As String = "", Optional ByRef projetDB As ISqlDB = Nothing, Optional ByRef sysDB As ISqlDB = Nothing) As Boolean
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        If doc.IsFamilyDocument Or doc.ActiveProjectLocation Is Nothing Then Return False
        Dim path As String = doc.PathName
        If IsRteType(path) Then Return False
        If String.IsNullOrEmpty(path.Trim) Then
            uiApp.ActiveUIDocument.SaveAs()
            path = doc.PathName
            If String.IsNullOrEmpty(path.Trim) Then Return False
        End If

        InitProperty(doc)
        Dim pd As ProjectDocument3D

        If mIsUpdateInfo Then
            Dim commVersion As New CommVersion(doc, mCurrCommShared.AzXmlConfig)
            commVersion.UpdateInfoPrompt()
            mIsUpdateInfo = False
        End If

        RevitClass.InitDoc(mCurrCommShared.Docment)
        projetPath = mCurrCommShared.ProjetPath.Substring(0, mCurrCommShared.ProjetPath.LastIndexOf("\"c))
        CurrSysPath = mCurrCommShared.SysExePath
        sysPath = mCurrCommShared.SysExePath
        projetDB = mCurrCommShared.mProjetDB
        sysDB = mSystemDb
        pd = mCurrCommShared.ProjectDocment3DManager

        Return Not DeleteDbPrompt(mCurrCommShared.ProjetPath)
    End Function
#End Region

    Public Shared Function InitIncludeFuncAndProperty(ByVal comData As Autodesk.Revit.UI.ExternalCommandData, ByVal otherInit As IBaseInit) As Boolean
        Dim projetPath As String = ""
        Dim sysPath As String = ""
        Dim projetDB As ISqlDB = Nothing
        Dim sysDB As ISqlDB = Nothing

        Dim b As Boolean = InitPropertyAndDataBaseAndCalculateXml(comData, projetPath, sysPath, projetDB, sysDB)

        ' ExeInit runs even when init failed; after an early return it receives empty paths and
        ' Nothing databases.
        otherInit.ExeInit(comData, projetDB, sysDB, sysPath)
        Return b
    End Function
    Public Shared Function InitIncludeFuncAndProperty(ByVal uiApp As Autodesk.Revit.UI.UIApplication, ByVal otherInit As IBaseInit) As Boolean
        Dim projetPath As String = ""
        Dim sysPath As String = ""
        Dim projetDB As ISqlDB = Nothing
        Dim sysDB As ISqlDB = Nothing

        Dim b As Boolean = InitPropertyAndDataBaseAndCalculateXml(uiApp, projetPath, sysPath, projetDB, sysDB)

        otherInit.ExeInit(uiApp, projetDB, sysDB, sysPath)
        Return b
    End Function


    Public Shared Function InitIncludeFuncAndProperty(ByRef comData As Autodesk.Revit.UI.ExternalCommandData, Optional ByRef projetPath As String = "", Optional ByRef sysPath As String = "", Optional ByRef projetDB As ISqlDB = Nothing, Optional ByRef sysDB As ISqlDB = Nothing) As Boolean
        Return InitPropertyAndDataBaseAndCalculateXml(comData, projetPath, sysPath, projetDB, sysDB)
    End Function


    Public Shared Function InitIncludeFuncAndProperty(ByVal uiApp As Autodesk.Revit.UI.UIApplication, Optional ByRef projetPath As String = "", Optional ByRef sysPath As String = "", Optional ByRef projetDB As ISqlDB = Nothing, Optional ByRef sysDB As ISqlDB = Nothing) As Boolean
        Return InitPropertyAndDataBaseAndCalculateXml(uiApp, projetPath, sysPath, projetDB, sysDB)
    End Function
#Region "获取系统数据库 项目数据库"
    Public Shared Function GetSystemDB() As ISqlDB
        Return mSystemDb
    End Function

    Public Shared Function GetProjetDB() As ISqlDB
        ' Throws NullReferenceException when no init has set a current entry, as do the other
        ' accessors below.
        Return mCurrCommShared.mProjetDB
    End Function
#End Region

    Public Shared ReadOnly Property CurrDocument() As Document
        Get
            Return mCurrCommShared.Docment
        End Get
    End Property

    Public Shared ReadOnly Property CurrApplication() As Application
        Get
            Return mCurrCommShared.Application
        End Get
    End Property

    Public Shared ReadOnly Property BaseProperty() As AZPropertyOperation.BaseProperty
        Get
            Return mCurrCommShared.BaseProperty
        End Get
    End Property

    Public Shared ReadOnly Property PropertyOperate() As AZExtendProperty.PropertyOperate_Dictionary
        Get
            Return mCurrCommShared.PropertyOperate
        End Get
    End Property
    Public Shared Function AzXmlConfig3D() As AzXmlConfig3D
        Return mCurrCommShared.AzXmlConfig
    End Function

    Public Shared ReadOnly Property ProjectDocment3DManager() As ProjectDocument3D
        Get
            Return mCurrCommShared.ProjectDocment3DManager
        End Get
    End Property

    Public Shared Sub AnewInitProjectDocment3D()
        mCurrCommShared.AnewInitProjectDocment3D()
    End Sub

    Public Shared Sub AnewInitProjectDocment3D(ByVal xmlDoc As System.Xml.XmlDocument, ByVal isLoadQDRule As Boolean)
        mCurrCommShared.AnewInitProjectDocment3D(xmlDoc, isLoadQDRule)
    End Sub

    Private Shared Function IsRteType(ByVal path As String) As Boolean
        ' True whenever ".rte" occurs anywhere in the path, not only as the extension; for example
        ' "D:\a.rte\b.rvt" counts.
        Return path.Trim.ToLower.LastIndexOf(".rte") > -1
    End Function

#Region "删除数据库文件提示"

    ''' <summary>
    ''' Returns True when the project database is not the old kind, meaning the .azdb beside the
    ''' project must be deleted to pick up system setting changes.
    ''' </summary>
    Private Shared Function DeleteDbPrompt(ByVal path As String) As Boolean
        Dim b As Boolean = False
        If Not mCurrCommShared.ProjectDocment3DManager.IsOldDataBase() Then
            If mIsShowDBPrompt Then
                Dim docName As String = GetDocName(path)
                ' Argument {1} is a carriage return, so the document name sits on its own line
                ' between the two parts of the text.
                MsgBox(String.Format("项目{1}{0}{1}需要删除/同文件夹下的同名.azdb文件才可同步系统设置修改的内容，" & "请先备份.azdb文件，要不然会导致属性信息丢失，并重新打开项目文件！", docName, Chr(13)), MsgBoxStyle.OkOnly, "AZ消息")

                mIsShowDBPrompt = False
            End If
            b = True
        End If
        Return b
    End Function

    Private Shared Sub ExistDB(ByVal path As String)
        Dim directoryName As String = System.IO.Path.GetDirectoryName([System].Reflection.Assembly.GetExecutingAssembly().Location)

        ' Folder portion including the trailing backslash, for example "D:\Work\A.rvt" gives
        ' "D:\Work\".
        Dim _path As String = path.Substring(0, path.LastIndexOf("\") + 1)
        Dim docName As String = GetDocName(path)
        Dim _dbPath As String = _path & docName & ".azdb"

        ' Creates a missing .azdb by copying Property.sdf from the system folder; an existing file
        ' is left untouched.
        If Not IO.File.Exists(_dbPath) Then
            Dim _sysPath As String = CurrSysPath & "\Property.sdf"

            IO.File.Copy(_sysPath, _dbPath)
        End If
    End Sub

    Private Shared Function GetDocName(ByVal path As String) As String
        ' Takes the file name after the last backslash and strips the extension only when it is
        ' ".rte", so "D:\T\s.rte" gives "s" while "D:\W\a.rvt" stays "a.rvt".
        Dim docName As String = path.Substring(path.LastIndexOf("\") + 1)
        If path.ToLower.LastIndexOf(".rte") > -1 Then
            If docName.Substring(docName.LastIndexOf("."), 4).ToLower = ".rte" Then
                docName = docName.Substring(0, docName.LastIndexOf("."))
            End If
        End If
        Return docName
    End Function

#End Region

End Class
