' Opens the block-conversion main form in its equipment mode. The initialisation uses AZRevitInit
' rather than RevitInit; the plan-view check, data loading and cache key follow.
' BlockChangeMainForm is shared with the switch-and-lighting command, and the mode is chosen only
' by the title string passed as the first Init argument. Only m_Form is set on m_Handler;
' m_FormType keeps whatever value it last held.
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
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class EquipmentChangeCmd
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.AZRevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("设备转化")
        RevitDwgClass.InitData(commandData)
        Dim BlockForm As New CADIntoLibIxreVik.BlockChangeMainForm
        Cache.SetCacheData("设备")
        ' The first argument selects the equipment mode of the shared block form. The other three
        ' are the collections just loaded by InitData.
        BlockForm.Init("设备转化", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        BlockForm.Show(Control.FromHandle(MainWindowHandle))
        ' m_FormType is not assigned here, so any code that reads it still sees the kind set by
        ' the previous command.
        m_Handler.m_Form = BlockForm

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function


End Class
