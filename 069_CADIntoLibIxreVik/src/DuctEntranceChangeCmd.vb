' Opens the block conversion form for air terminals after the AZRevitInit and plan-view checks.
' The steps match the accessory command, but the owner passed to Show is a PeltaTia.WindowsHandler
' instead of Revit's main window handle.
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class DuctEntranceChangeCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AZRevitInit(commandData) = False Then Return Result.Failed
        Dim m_app = commandData.Application
        If RevitCPUClass.CheckViewPlan(m_app, m_doc) = False Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("风口转化")
        RevitDwgClass.InitData(commandData)
        Dim m_Form = New BlockChangeMainForm()
        Cache.SetCacheData("风口")
        ' The same BlockChangeMainForm as the accessory command; only the title passed to Init and
        ' the cache label differ.
        m_Form.Init("风口转化", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        m_Form.Show(New PeltaTia.WindowsHandler)
        FuncIxreVik.PubModule.m_Handler.m_Form = m_Form
        Return Result.Succeeded
    End Function

End Class
