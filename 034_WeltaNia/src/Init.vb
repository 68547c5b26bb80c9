' Implements the IBaseInit entry point that puts the host's Revit document, a project database
' connection and the system path into the PubModule fields. Both ExeInit overloads store the
' active UI document and its document, open a DbClass with ToDB and record the path. They then
' pass that connection to ReportCommonLib's AfreshInitDB. InitAreaNum reads g_db, so it needs one
' of the ExeInit calls to have run first.
Imports System.IO
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface
Public Class Init
    Implements AZCommInit.IBaseInit


    ''' <summary>
    ''' Assigns PubModule.db, not g_db, so code that queries g_db does not see this connection.
    ''' </summary>
    Public Sub ac(sysdb As SqlDB.DbClass, syspath As String, doc As Autodesk.Revit.DB.Document)
        db = sysdb
        PubModule.sysPath = syspath
        m_doc = doc
    End Sub

    Public Shared Sub InitAreaNum()
        Dim strSql As String = "select rulename from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, "")
        ' Only the first row's rulename is used, and an empty prj_project table makes Rows(0)
        ' throw.
        Dim strArea As String = ds.Tables(0).Rows(0).Item(0).ToString
        LockClass.WELSAVIOLockClass.InitArea(strArea)
    End Sub

    Public Sub ExeInit(uiApp As Autodesk.Revit.UI.UIApplication, projerDb As ISqlDB, systemDb As ISqlDB, sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
        m_uidoc = uiApp.ActiveUIDocument
        m_doc = uiApp.ActiveUIDocument.Document
        g_db = ToDB(projerDb)
        PubModule.sysPath = sysPath
        Dim _init = New ReportCommonLib.Init()
        _init.AfreshInitDB(g_db)
    End Sub

    Public Sub ExeInit(comData As Autodesk.Revit.UI.ExternalCommandData, projerDb As ISqlDB, systemDb As ISqlDB, sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
        m_uidoc = comData.Application.ActiveUIDocument
        m_doc = m_uidoc.Document
        PubModule.sysPath = sysPath
        g_db = ToDB(projerDb)
        Dim _init = New ReportCommonLib.Init()
        _init.AfreshInitDB(g_db)
    End Sub

    ''' <summary>
    ''' Each call logs a new DbClass in against the file at the project database's DataSourcePath.
    ''' </summary>
    Private Function ToDB(projerDb As SdfDB) As SqlDB.DbClass
        Dim path As String = projerDb.DataSourcePath
        Dim db = New SqlDB.DbClass
        db.DbLogin(path, "<db-password>")
        Return db
    End Function
End Class
