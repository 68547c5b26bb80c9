' Declares the control fields and disposal logic of a Windows Forms window, which is a designer
' partial of FormulaForm, together with some working state for the form's other code. The public
' constructor calls InitializeComponent, which by the designer convention creates and lays out the
' tab pages, grids, combo boxes and buttons declared here. Dispose releases the components
' container before letting the base Form dispose itself. The remaining fields hold a path, a
' CadLib.CadCore reference, an editing control, an off-screen Graphics and some colour and string
' values.
Imports System.ComponentModel
Imports System.Drawing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the components container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so the managed container
            ' is left alone. components can also be Nothing if no component needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on other members bind to these controls' events, and Friend
    ''' makes them reachable from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents TabCtr As System.Windows.Forms.TabControl
    Friend WithEvents tabfbfxgc As System.Windows.Forms.TabPage
    Friend WithEvents tabcsxmgc As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ComboZDY As System.Windows.Forms.ComboBox
    Friend WithEvents grdQD As System.Windows.Forms.DataGridView
    Friend WithEvents ForDown As System.Windows.Forms.Button
    Friend WithEvents ForUp As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SplitQdDe As System.Windows.Forms.SplitContainer
    Friend WithEvents TabDE As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents grdde As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Listpubsysxmtz As System.Windows.Forms.ListBox
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dy_id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents s As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dy_orderid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnCopy As System.Windows.Forms.Button
    Friend WithEvents BtnEntersg As System.Windows.Forms.Button
    Friend WithEvents btnAddChild As System.Windows.Forms.Button
    Friend WithEvents btnAddParent As System.Windows.Forms.Button
    Friend WithEvents cboxDw As System.Windows.Forms.ComboBox
    Friend WithEvents cboxCS As System.Windows.Forms.ComboBox
    Friend WithEvents TableId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents parent_id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qd_no As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qd_name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsCs As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qd_dw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents result As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents formula As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIsInsert As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' path starts as an empty string rather than Nothing, so string calls on it do not fail before
    ''' it is assigned.
    ''' </summary>
    Public path As String = ""

    Public Cadobj As CadLib.CadCore
    Dim num As Integer = 0
    Public CellEdit As New DataGridViewTextBoxEditingControl()

    Private fon As Font


    ''' <summary>
    ''' A 100 by 100 bitmap backs graphy, giving a Graphics object that needs no visible control. As
    ''' field initializers, both exist before the constructor body runs.
    ''' </summary>
    Private bmp As New Bitmap(100, 100)
    Private graphy As Graphics = Graphics.FromImage(bmp)
    Private stringSize As New SizeF

    Private CalcModeFlag As Integer = 0

    ''' <summary>
    ''' Three colour defaults are kept as fields: Silver, AliceBlue and White.
    ''' </summary>
    Dim qd_bak_color As Color = Color.Silver
    Dim cs_bak_color As Color = Color.AliceBlue
    Dim De_bak_color As Color = Color.White

    ''' <summary>
    ''' These three strings start empty rather than Nothing.
    ''' </summary>
    Dim Prename As String = ""
    Dim BH As String = ""
    Dim MC As String = ""

    ''' <summary>
    ''' Field initializers have already run when InitializeComponent is called, so bmp, graphy and
    ''' CellEdit exist before the controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
