' Provides the shared startup for the commands. Each RevitInit-style function refuses to run while
' a form is registered in the shared handler, optionally checks the lock for one product, and
' stores the Revit application, active document and command data in module fields. It then
' initialises RebarChange with sysPath and makes sure the project has been saved. The three
' functions differ only in the product enum checked. The dk overloads instead set the database,
' system path, project path and document from caller-supplied values.
Imports Autodesk.Revit.UI

Public Class Init
    ''' <summary>
    ''' ProjectPath gets a trailing backslash so callers can append file names directly; db is ByRef
    ''' but only read here.
    ''' </summary>
    Public Sub dk(ByRef db As SqlDB.DbClass, Path As String, outProjectPath As String, outdoc As Autodesk.Revit.DB.Document, outapp As Autodesk.Revit.ApplicationServices.Application)
        SqlDbOperating.SqlPublicModule.g_db = db
        sysPath = Path
        ProjectPath = outProjectPath & "\"
        m_doc = outdoc
        m_app = outapp
    End Sub
    ''' <summary>
    ''' Same as the overload above but leaves the module-level m_app unchanged.
    ''' </summary>
    Public Sub dk(ByRef db As SqlDB.DbClass, Path As String, outProjectPath As String, outdoc As Autodesk.Revit.DB.Document)
        SqlDbOperating.SqlPublicModule.g_db = db
        sysPath = Path
        ProjectPath = outProjectPath & "\"
        m_doc = outdoc
    End Sub
    Public Shared Function RevitInit(commandData As Autodesk.Revit.UI.ExternalCommandData, Optional checkDog As Boolean = True) As Boolean
        ' While a form is registered in the shared handler, this returns False and the calling
        ' command fails with no message.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return False
        End If
        ' AndAlso skips the lock query entirely when checkDog is False; only Item1 of the returned
        ' tuple decides the outcome.
        If checkDog AndAlso LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.拆分与识别).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return False
        End If
        m_app = commandData.Application.Application
        '获得文档对象
        m_doc = commandData.Application.ActiveUIDocument.Document

        PubModule.commandData = commandData
        RebarChange.InitClass.Init(sysPath, Nothing, Nothing)
        ' An empty PathName means the project has no file yet: the user is told, SaveProject is
        ' called, and if the path is still empty init returns False. m_doc and commandData stay
        ' assigned even then.
        If m_doc.PathName = "" Then
            TaskDialog.Show("提示", "请保存您的项目工程,否则不能提取识别")
            RevitCPUClass.SaveProject(m_doc)
            m_app = commandData.Application.Application
            If m_doc.PathName = "" Then Return False
        Else
            ' For a project that already has a path, a failed Save only shows a message; init
            ' still returns True.
            Try
                m_doc.Save()
            Catch ex As Exception
                TaskDialog.Show("提示", "请保存您的项目工程,否则不能识别")
            End Try
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same steps as RevitInit but checks SpecialtyProductEnum.暖通; the pipe, duct, tray, spray and
    ''' block conversion commands call it.
    ''' </summary>
    Public Shared Function AZRevitInit(commandData As Autodesk.Revit.UI.ExternalCommandData, Optional checkDog As Boolean = True) As Boolean
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return False
        End If
        If checkDog AndAlso LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.暖通).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return False
        End If
        m_app = commandData.Application.Application
        '获得文档对象
        m_doc = commandData.Application.ActiveUIDocument.Document

        PubModule.commandData = commandData
        RebarChange.InitClass.Init(sysPath, Nothing, Nothing)
        If m_doc.PathName = "" Then
            TaskDialog.Show("提示", "请保存您的项目工程,否则不能提取识别")
            RevitCPUClass.SaveProject(m_doc)
            m_app = commandData.Application.Application
            If m_doc.PathName = "" Then Return False
        Else
            Try
                m_doc.Save()
            Catch ex As Exception
                TaskDialog.Show("提示", "请保存您的项目工程,否则不能识别")
            End Try
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same steps checking SpecialtyProductEnum.机场; the inspection, expansion joint and pavement
    ''' commands call it.
    ''' </summary>
    Public Shared Function AirportRevitInit(commandData As Autodesk.Revit.UI.ExternalCommandData, Optional checkDog As Boolean = True) As Boolean
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return False
        End If
        If checkDog AndAlso LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.机场).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return False
        End If
        m_app = commandData.Application.Application
        '获得文档对象
        m_doc = commandData.Application.ActiveUIDocument.Document

        PubModule.commandData = commandData
        RebarChange.InitClass.Init(sysPath, Nothing, Nothing)
        If m_doc.PathName = "" Then
            TaskDialog.Show("提示", "请保存您的项目工程,否则不能提取识别")
            RevitCPUClass.SaveProject(m_doc)
            m_app = commandData.Application.Application
            If m_doc.PathName = "" Then Return False
        Else
            Try
                m_doc.Save()
            Catch ex As Exception
                TaskDialog.Show("提示", "请保存您的项目工程,否则不能识别")
            End Try
        End If
        Return True
    End Function
End Class
