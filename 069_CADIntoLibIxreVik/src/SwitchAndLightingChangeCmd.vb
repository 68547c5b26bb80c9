' Opens the block-conversion main form in its switch-and-lighting mode. It uses AZRevitInit, the
' plan-view check, data loading and a cache key. The same BlockChangeMainForm serves the equipment
' command, and the title string passed to Init selects the mode. Only m_Form is updated on
' m_Handler.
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
Imports System.Windows
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.Exceptions
Imports System.Windows.Markup
Imports ComFunLib
Imports RevitLibIxreVik
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class SwitchAndLightingChangeCmd
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("开关照明转化")
        RevitDwgClass.InitData(commandData)
        Dim BlockForm As New CADIntoLibIxreVik.BlockChangeMainForm
        Cache.SetCacheData("开关照明")
        ' This string is the only difference from the equipment command's call. It selects the
        ' switch-and-lighting behaviour of the shared form.
        BlockForm.Init("开关照明转化", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        BlockForm.Show(Control.FromHandle(MainWindowHandle))
        ' m_FormType keeps whatever value it last held, because this command does not assign it.
        m_Handler.m_Form = BlockForm

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
