' Opens the inspection list form for the airport inspect type once Init.AirportRevitInit and the
' plan-view check succeed. Unlike the conversion commands, this one sets no cache data, and it
' registers the form in the shared handler before showing it.
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AirportInspectFormCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AirportRevitInit(commandData) = False Then Return Result.Failed
        Dim m_app = commandData.Application
        If RevitCPUClass.CheckViewPlan(m_app, m_doc) = False Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("核查列表")
        RevitDwgClass.InitData(commandData)
        Dim m_Form = New InspectForm()
        ' InspectType is set before Show.
        m_Form.InspectType = "机场"
        FuncIxreVik.PubModule.m_Handler.m_Form = m_Form
        ' Wrapping Revit's main window handle as the owner keeps the form above Revit.
        Dim P = Process.GetCurrentProcess().MainWindowHandle
        m_Form.Show(Forms.Control.FromHandle(P))
        Return Result.Succeeded
    End Function

End Class
