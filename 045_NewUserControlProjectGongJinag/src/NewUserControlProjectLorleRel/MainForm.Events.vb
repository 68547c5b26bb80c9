Imports Autodesk.Revit.UI

Namespace NewUserControlProjectLorleRel
''' <summary>
''' Written for this build from MainForm's callers: the window's external event and its handler (RefreshDatas), which
''' the buttons fill with the order (Refresh, Select, CreateWallMaterial, ChangeWallMaterial) and raise. The window is
''' made by a command (PromptWindow.ComponentTip), inside the host's API context, so the event is made with it.
''' </summary>
Partial Public Class MainForm
    Private m_Userselect As New RefreshDatas
    Private m_UserEx1Event As ExternalEvent = ExternalEvent.Create(m_Userselect)
End Class
End Namespace
