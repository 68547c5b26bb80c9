' Opens the shared table-conversion form preset to the girder (beam) table. It follows the same
' steps as the other table commands: load the drawing data, clear the shared collections, then
' rebuild the type combo box with the girder table first. Selecting index 0 therefore lands on it.
' The form is titled, shown modelessly and recorded on m_Handler under the DoorAndWindowForm kind
' that all table commands share.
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
Public Class GirderTableChangeCmd
    Implements IExternalCommand
    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("梁表转化")

        ' InitTableForm always returns True, and the value is not checked.
        InitTableForm()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    Private Function InitTableForm() As Boolean
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim FrmF As New CADIntoLibIxreVik.TableChangeForm
        FuncIxreVik.RevitDwgClass.ZFCol.Clear()
        FuncIxreVik.RevitDwgClass.ZLCol.Clear()
        FuncIxreVik.RevitDwgClass.AllLayerCol.Clear()
        Dim Selindex As Integer = 0

        ' With the handler detached, Items.Clear and the three Add calls do not fire it. It is
        ' reattached before the index is set.
        RemoveHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged
        FrmF.ComboBoxLX.Items.Clear()
        ' This item is listed first because index 0 must be the girder table.
        FrmF.ComboBoxLX.Items.Add("梁表")
        FrmF.ComboBoxLX.Items.Add("柱表")
        FrmF.ComboBoxLX.Items.Add("门窗洞表")

        AddHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged

        ' After the clear the index was -1, so setting 0 raises SelectedIndexChanged once and the
        ' form switches to the girder table.
        FrmF.ComboBoxLX.SelectedIndex = Selindex
        FrmF.btnCopy.Visible = False
        FrmF.Text = "梁表转化"
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        FrmF.Show(Control.FromHandle(MainWindowHandle))

        ' The same kind is used by the door/window and column table commands, because all three
        ' open the same TableChangeForm.
        m_Handler.m_FormType = FormType.DoorAndWindowForm
        m_Handler.m_Form = FrmF

        Return True
    End Function
End Class
