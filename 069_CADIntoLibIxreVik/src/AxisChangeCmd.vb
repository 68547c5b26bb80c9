' Opens the axis-grid conversion form from a Revit command. Execute runs the init check and then
' the plan-view check, loads the shared drawing data through RevitDwgClass and sets a cache key.
' It then passes the ZFCol, ZLCol and AllLayerCol collections to the form and shows it modelessly.
' The form and its kind are stored on m_Handler, and Execute returns Succeeded while the form
' stays open.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports FuncIxreVik
Imports AxisChangeLib
Imports Autodesk.Revit.DB.Architecture
Imports LibGraphGJ
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class AxisChangeCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' If either check fails, the command returns Failed before any logging, data loading or
        ' form creation.
        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("轴网转化")
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim AxisForm As New CADIntoLibIxreVik.AxisFrom

        Cache.SetCacheData("轴网")
        AxisForm.Init(FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        AxisForm.Show(Control.FromHandle(MainWindowHandle))

        m_Handler.m_FormType = FormType.AxisChangeForm
        m_Handler.m_Form = AxisForm
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
