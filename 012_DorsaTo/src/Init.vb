' Copies the Revit application, the active document and the system path from either Revit entry
' object into fields, so later code can read them; one of the two ExeInit overloads must run
' before those fields are used.
Imports RaldaZa.NetExtension.Interface

Public Class Init
  Implements AZCommInit.IBaseInit

  Public Sub ExeInit(comData As Autodesk.Revit.UI.ExternalCommandData, projerDb As ISqlDB, systemDb As ISqlDB, sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
    m_SysPath = sysPath
    m_commandData = comData
    m_app = comData.Application.Application
    ' m_doc holds the document that is active at this call and does not follow later document
    ' switches.
    m_doc = comData.Application.ActiveUIDocument.Document
  End Sub

  ''' <summary>
  ''' This overload leaves m_commandData unchanged. Neither overload keeps the database arguments.
  ''' </summary>
  Public Sub ExeInit(uiApp As Autodesk.Revit.UI.UIApplication, projerDb As ISqlDB, systemDb As ISqlDB, sysPath As String) Implements AZCommInit.IBaseInit.ExeInit
    m_SysPath = sysPath
    m_app = uiApp.Application
    m_doc = uiApp.ActiveUIDocument.Document
  End Sub
End Class
