' Declares the controls and shared state of a designer-generated Windows Forms dialog that runs
' inside Revit. It holds check boxes, a context menu with three items, two combo boxes, an error
' label, a button and many grid text columns. All of these are WithEvents fields, so any part of
' this partial class can attach handlers with Handles clauses. The last four fields are shared by
' the class's methods: a bitmap, a cell value, an AxesOrderClass instance and a
' DataSaveInDataStorage instance.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI

Imports System.Drawing.Drawing2D
Imports System.Drawing

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports RevitLibIxreVik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because the field is WithEvents, VB wraps it in a property: assigning another CheckBox
    ''' detaches the Handles-bound handlers from the old control and attaches them to the new one,
    ''' so replace a control by assigning the field rather than through a copied reference.
    ''' </summary>
    Friend WithEvents CheckBoxLength As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAngle As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Inside this class the bare name OpenFileDialog means this field, not the type, so creating a
    ''' new dialog here needs the fully qualified type name.
    ''' </summary>
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Each WithEvents control field is Nothing until an instance is assigned to it, so handlers
    ''' and other members must not use these fields before the controls are created.
    ''' </summary>
    Friend WithEvents LineAutoOrder As System.Windows.Forms.CheckBox
    Friend WithEvents PopMune As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' These three menu-item field names contain non-ASCII characters, so any Handles clause or
    ''' code that refers to them must spell them exactly as they stand.
    ''' </summary>
    Friend WithEvents 添加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 插入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboDefValue As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDefValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents LaberrorMsg As System.Windows.Forms.Label
    Friend WithEvents BtnSameParam As System.Windows.Forms.Button
    ''' <summary>
    ''' The grid column fields run without gaps from Column6 to Column30, apart from the separate
    ''' DataGridViewTextBoxColumn1 to 5 set; renaming one breaks every Handles clause and designer
    ''' reference that uses it.
    ''' </summary>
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
    ''' Like every reference-type field, bmp is Nothing until assigned, so code that draws on it
    ''' must create the Bitmap first.
    ''' </summary>
    Private bmp As Bitmap '定义一个绘图板
    ''' <summary>
    ''' Starts as Nothing rather than an empty string until a value is stored.
    ''' </summary>
    Private CellValue As String '定义数据表格控件的值

    ''' <summary>
    ''' This field is public like m_data, so callers can read or replace the AxesOrderClass instance
    ''' directly, and it is Nothing until some code assigns one.
    ''' </summary>
    Public AxesOrder As AxesOrderClass '定义轴线类

    ''' <summary>
    ''' This field is public, so any code holding the form can replace the storage object the form
    ''' works with.
    ''' </summary>
    Public m_data As DataSaveInDataStorage '定义一个数据存储类

End Class
