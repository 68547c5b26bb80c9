' Opens the tag-creation form after the usual init and plan-view checks, data loading and cache
' key. It passes no collections to the form. The form is shown modelessly, and only m_Form is set
' on m_Handler, so m_FormType keeps its previous value.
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
Public Class IndependentTagCreateCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("标记创建")
        ' The drawing data is loaded here even though no collection is passed to the form. The
        ' form may read RevitDwgClass itself.
        RevitDwgClass.InitData(commandData)

        Dim TCForm As New CADIntoLibIxreVik.IndependentTagCreateFrm
        Cache.SetCacheData("标记")
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        TCForm.Show(Control.FromHandle(MainWindowHandle))

        ' m_FormType is left unchanged, so it still holds whatever kind the last command stored.
        m_Handler.m_Form = TCForm

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
