' Holds the designer-side state of a Windows Forms dialog: its disposal logic, its combo box,
' label, button and grid-column fields, and the fields used when drawing to a bitmap. The drawing
' fields cover scale, margins, offsets, insertion indices and matching green and yellow pen/brush
' pairs. The constructor must run InitializeComponent before any control field is used, because
' until then those fields are Nothing.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), not on
            ' the finalizer path. The Nothing check covers a form that never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last, so the form's own window and child controls are torn down
            ' after its components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboDefValue As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDefValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents LaberrorMsg As System.Windows.Forms.Label
    Friend WithEvents BtnSameParam As System.Windows.Forms.Button
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' These public indices start at zero, so callers can read or set them before or after the form
    ''' is shown.
    ''' </summary>
    Public InsertPoint As Integer = 0
    Public InsertPointArc As Integer = 0

    Dim bmp As Bitmap
    '没有进行修改的数值
    Dim CellValue As String
    Dim IsOK As Boolean = True
    ''' <summary>
    ''' The X and Y insertion indices start at different values (0 and 1), so the first insertion
    ''' does not use the same pair of positions.
    ''' </summary>
    Dim InsertX As Integer = 0
    Dim InsertY As Integer = 1

    Dim InsertarcX As Integer = 0
    Dim InsertarcY As Integer = 0

    '绘图比例
    Dim XMax As Single = 0.0F ' 最大水平距离 
    ''' <summary>
    ''' The scale, margin and offset values all start at zero and hold no meaningful drawing size
    ''' until they are assigned.
    ''' </summary>
    Dim YMax As Single = 0.0F '最大垂直距离
    Dim Rate As Double = 0.0 ''绘图比例
    Dim XSpace As Single = 0.0F '图形到绘图边框水平边距
    Dim YSpace As Single = 0.0F ''图形到绘图边框垂直边距
    Dim OffsetValue As Single = 0.0F ''偏移量
    Dim OffsetRate As Double = 0.0 ''偏移百分比
    ''' <summary>
    ''' This stays Nothing until a caller assigns an ordering object to the public field.
    ''' </summary>
    Public AxesOrder As AxesOrderClass = Nothing
    ''' <summary>
    ''' Each pen is paired with a brush of the same color (green 0,255,0 and yellow 255,255,0), so
    ''' outlines and fills drawn for the same category match.
    ''' </summary>
    Dim LRpen As New Pen(Color.FromArgb(0, 255, 0))
    Dim LRBrush As New SolidBrush(Color.FromArgb(0, 255, 0))
    Dim UDPen As New Pen(Color.FromArgb(255, 255, 0))
    Dim UDBrush As New SolidBrush(Color.FromArgb(255, 255, 0))

    ''' <summary>
    ''' InitializeComponent creates and wires the controls, so any further setup belongs after this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
