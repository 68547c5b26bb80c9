' Gives the host framework two ExeInit entry points that store the project and system databases,
' the system path and the Revit application and document in PubModule's shared fields. One
' overload takes command data and the other takes a UIApplication.
Imports AZCommInit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Public Class Init
    Implements IBaseInit

    Public Sub ExeInit(ByVal comData As Autodesk.Revit.UI.ExternalCommandData, ByVal projerDb As RaldaZa.NetExtension.Interface.ISqlDB, ByVal systemDb As RaldaZa.NetExtension.Interface.ISqlDB, ByVal sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
        g_db = projerDb
        g_SysDb = systemDb
        m_SysPath = sysPath
        ' Only this overload records the command data; the UIApplication overload leaves
        ' m_commandData as it was.
        m_commandData = comData
        m_app = comData.Application.Application
        m_doc = comData.Application.ActiveUIDocument.Document
    End Sub

    Public Sub ExeInit(ByVal uiApp As Autodesk.Revit.UI.UIApplication, ByVal projerDb As RaldaZa.NetExtension.Interface.ISqlDB, ByVal systemDb As RaldaZa.NetExtension.Interface.ISqlDB, ByVal sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
        g_db = projerDb
        g_SysDb = systemDb
        m_SysPath = sysPath
        m_app = uiApp.Application
        m_doc = uiApp.ActiveUIDocument.Document
    End Sub
End Class
