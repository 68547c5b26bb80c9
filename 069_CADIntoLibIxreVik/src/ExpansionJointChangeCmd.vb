' Opens the expansion joint conversion form after Init.AirportRevitInit and the plan-view check
' pass. Cache data is set before the form is created, and the form gets the active document
' directly plus only two RevitDwgClass collections, not the ZL collection.
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ExpansionJointChangeCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AirportRevitInit(commandData) = False Then Return Result.Failed
        Dim m_app = commandData.Application
        If RevitCPUClass.CheckViewPlan(m_app, m_doc) = False Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("分隔缝")
        RevitDwgClass.InitData(commandData)
        Cache.SetCacheData("分隔缝")
        Dim m_Form = New ExpansionJointChangeFrm()
        ' This is the same document AirportRevitInit stored in the module-level m_doc.
        m_Form.m_doc = commandData.Application.ActiveUIDocument.Document
        m_Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.AllLayerCol)
        m_Form.Show(New PeltaTia.WindowsHandler)
        FuncIxreVik.PubModule.m_Handler.m_Form = m_Form
        Return Result.Succeeded
    End Function



End Class
