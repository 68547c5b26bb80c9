' Part of a form class: it declares the form's buttons, checkbox, combo grid and grid columns,
' plus state fields for the current list and quota numbers, cut flags and row-lock collections.
' The constructor builds the controls before anything else runs, and Dispose releases the
' component container before the base form is torn down.
Imports ComponentLib
Imports SqlDB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles clauses attach to these controls
    ''' automatically.
    ''' </summary>
    Friend WithEvents CheckTz As System.Windows.Forms.CheckBox
    Friend WithEvents BtnSign As System.Windows.Forms.Button
    Friend WithEvents WGridTzrn As SolvoTixLib.WGridComboBox
    Friend WithEvents BtnDelQdDe As System.Windows.Forms.Button
    Friend WithEvents BtncsLoad As System.Windows.Forms.Button
    Friend WithEvents BtnfbLoad As System.Windows.Forms.Button
    Friend WithEvents BtnReset As System.Windows.Forms.Button
    Friend WithEvents Btnqdde As System.Windows.Forms.Button
    Friend WithEvents BtnResetde As System.Windows.Forms.Button
    Friend WithEvents Btnpasede As System.Windows.Forms.Button
    Friend WithEvents Btncutde As System.Windows.Forms.Button
    Friend WithEvents Btncopybde As System.Windows.Forms.Button
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Starting these as empty strings rather than Nothing lets them be compared or concatenated
    ''' before any row is selected.
    ''' </summary>
    Private Preqdno As String = ""      '当前清单编号
    Private Predeno As String = ""      '当前定额编号
    Private prefbNa As String = ""
    '-----------------------20091216
    Private CalcModeFlag As Integer     '计算依据查看方法是否修改过标志：0-未改过,1-改过.
    Private Const CumQdId As Integer = 10000        '系统自定义清单编号累加初值
    Private Const CumDeId As Integer = 10000        '系统自定义定额编号累加初值
    Private Const CumQdNo As String = "AB001"       '系统自定义清单序号累加初值
    Private Const CumDeNo As String = "B001"        '系统自定义定额序号累加初值
    ''' <summary>
    ''' Until assigned, these strings are Nothing and the Boolean cut flags are False.
    ''' </summary>
    Private cutQdNo As String
    Private cutdeNo As String
    Private isCut As Boolean
    Private isdeCut As Boolean
    Private sign As SignFrom
    Public CellEdit As DataGridViewTextBoxEditingControl
    ''' <summary>
    ''' Each collection is created with the form, so it is never Nothing, and it is indexed from 1
    ''' like any Visual Basic Collection.
    ''' </summary>
    Private jmqdkCol As New Collection        '记录表格行是否设置为锁定
    Private jmdekCol As New Collection
    Private pyczdekCol As New Collection

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws;
        ' components are only disposed on an explicit Dispose, not during finalization.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
