' Opens the vertical pipe conversion form non-modally after the AZRevitInit and plan-view checks.
' The sequence matches the horizontal pipe command, with a different log text, cache label and
' form class, and the form is registered in the shared handler last.
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class VerticaPipeChangeCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AZRevitInit(commandData) = False Then Return Result.Failed
        Dim m_app = commandData.Application
        If RevitCPUClass.CheckViewPlan(m_app, m_doc) = False Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("立管转化")
        RevitDwgClass.InitData(commandData)
        Dim m_Form = New VerticaPipeChangeFrm()
        Cache.SetCacheData("立管")
        m_Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        m_Form.Show(New PeltaTia.WindowsHandler)
        ' While this form stays registered, any later command's init returns False.
        FuncIxreVik.PubModule.m_Handler.m_Form = m_Form
        Return Result.Succeeded
    End Function

End Class
