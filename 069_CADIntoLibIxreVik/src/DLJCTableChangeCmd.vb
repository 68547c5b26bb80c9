' Opens the independent-foundation table form. Unlike the drawing conversion commands,
' InitTableForm loads the drawing data and then empties the ZFCol, ZLCol and AllLayerCol
' collections, so those shared collections are left empty while the form is open. The form is
' stored on m_Handler under the same DoorAndWindowForm kind that the other table commands use.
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
Public Class DLJCTableChangeCmd
    Implements IExternalCommand

    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("独立基础表转化")
        ' The Boolean result of InitTableForm is discarded; it always returns True.
        InitTableForm()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    Private Function InitTableForm() As Boolean
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim FrmF As New CADIntoLibIxreVik.DLJCTableChangeFrm
        ' InitData fills these shared collections, and clearing them right away leaves nothing
        ' from the previous command behind.
        FuncIxreVik.RevitDwgClass.ZFCol.Clear()
        FuncIxreVik.RevitDwgClass.ZLCol.Clear()
        FuncIxreVik.RevitDwgClass.AllLayerCol.Clear()
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        FrmF.Show(Control.FromHandle(MainWindowHandle))

        m_Handler.m_FormType = FormType.DoorAndWindowForm
        m_Handler.m_Form = FrmF

        Return True
    End Function
End Class
