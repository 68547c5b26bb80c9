' Opens the shared table-conversion form preset to the door/window/opening table. Execute passes
' the usual init and plan-view checks. InitTableForm then loads the drawing data, clears the
' shared collections and rebuilds the form's type combo box with this command's table type first.
' Selecting index 0 therefore lands on that type. The form is titled, shown modelessly and stored
' on m_Handler.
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
Public Class DoorAndWindownTableChangeCmd
    Implements IExternalCommand

    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("门窗洞表转化")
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

        ' The handler is detached while the items are cleared and re-added, so these edits do not
        ' trigger it. It is reattached before SelectedIndex is set, so it runs exactly once for
        ' the initial choice.
        RemoveHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged
        FrmF.ComboBoxLX.Items.Clear()
        ' The order of the items matters: the first one added is the table this command opens on.
        FrmF.ComboBoxLX.Items.Add("门窗洞表")

        FrmF.ComboBoxLX.Items.Add("梁表")
        FrmF.ComboBoxLX.Items.Add("柱表")
        AddHandler FrmF.ComboBoxLX.SelectedIndexChanged, AddressOf FrmF.ComboBoxLX_SelectedIndexChanged

        ' After Items.Clear the index is -1, so setting it to 0 is a real change and raises
        ' SelectedIndexChanged. That selects the door/window/opening table added first.
        FrmF.ComboBoxLX.SelectedIndex = Selindex
        FrmF.btnCopy.Visible = False
        FrmF.Text = "门窗洞表转化"
        Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim MainWindowHandle As IntPtr = process.MainWindowHandle
        FrmF.Show(Control.FromHandle(MainWindowHandle))

        m_Handler.m_FormType = FormType.DoorAndWindowForm
        m_Handler.m_Form = FrmF

        Return True
    End Function

End Class
