' Holds shared state: a path, the active Revit document, the host window handle, and two
' handler/ExternalEvent pairs created when the module first initializes.
Imports System.IO
Imports Autodesk.Revit.UI
Imports CadLib.CADDealer
Imports GraphicsMathLib.VectorMath

Public Module PubModule
    Public SysPath As String = ""
    Public doc As Autodesk.Revit.DB.Document
    Public pub_handle As IntPtr = Process.GetCurrentProcess().MainWindowHandle  '获取当前进程主窗口句柄
    ''' <summary>
    ''' 启动CAD任务事件
    ''' </summary>
    Public m_Handler As New CADConvertEventHandler
    ''' <summary>
    ''' Module initializers run in declaration order, so each handler must be declared before its
    ''' event.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)

    ''' <summary>
    ''' 通过外部事件调用Revit Api
    ''' </summary>
    Public m_RevitHandler As New ComRevitEventHandler
    Public m_RevitExEvent As ExternalEvent = ExternalEvent.Create(m_RevitHandler)
End Module
