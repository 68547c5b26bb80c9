' Opens the shared table-conversion form preset to the column table. Like the other table
' commands, InitTableForm loads the drawing data and empties the shared collections. It then
' rebuilds the type combo box with the handler detached, listing the column table first so that
' index 0 selects it. The form is shown modelessly and recorded on m_Handler as DoorAndWindowForm.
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
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class PoleTableChangeCmd
    Implements IExternalCommand

    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("柱表转化")
        InitTableForm()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    Private Function InitTableForm() As Boolean
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim FrmF As New CADIntoLibIxreVik.TableChangeForm
        ' InitData has just filled these shared collections. Clearing them means the table form
        ' works with no preloaded layers.
        FuncIxreVik.RevitDwgClass.ZFCol.Clear()
        FuncIxreVik.RevitDwgClass.ZLCol.Clear()
        FuncIxreVik.RevitDwgClass.AllLayerCol.Clear()
        Dim Selindex As Integer = 0

        ' The detach, refill and reattach sequence keeps the item edits from calling the handler
        ' on a half-built list.
        RemoveHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged
        FrmF.ComboBoxLX.Items.Clear()
        ' The column table goes first because Selindex is 0. For example, index 1 would open on
        ' the door/window/opening table instead.
        FrmF.ComboBoxLX.Items.Add("柱表")
        FrmF.ComboBoxLX.Items.Add("门窗洞表")
        FrmF.ComboBoxLX.Items.Add("梁表")

        AddHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged

        ' The index moves from -1 to 0, so the handler fires once and loads the column table.
        FrmF.ComboBoxLX.SelectedIndex = Selindex
        FrmF.btnCopy.Visible = False
        FrmF.Text = "柱表转化"
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        FrmF.Show(Control.FromHandle(MainWindowHandle))

        m_Handler.m_FormType = FormType.DoorAndWindowForm
        m_Handler.m_Form = FrmF

        Return True
    End Function

End Class
