' Opens the girder-name conversion form. After the init and plan-view checks, it loads the drawing
' data and passes ZFCol, ZLCol and AllLayerCol to the form. The form is shown modelessly and
' recorded on m_Handler as GirderForm. Unlike most sibling commands, it writes no log text and
' sets no cache key before opening the form.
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
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class GirderNameChangeCmd
    Implements IExternalCommand

    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        ' InitData must run before Init below, because Init reads the collections that InitData
        ' fills.
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim GirderForm As New CADIntoLibIxreVik.GirderNameChangeForm
        GirderForm.Init(FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        GirderForm.Show(Control.FromHandle(MainWindowHandle))

        ' The handler keeps the form and its kind after Execute has returned and the form is still
        ' open.
        m_Handler.m_FormType = FormType.GirderForm
        m_Handler.m_Form = GirderForm

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
