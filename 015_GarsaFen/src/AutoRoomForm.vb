' Holds the designer-declared controls and the shared working state of a Windows Forms dialog that
' runs inside Revit for setting up rooms and their finish layers. The controls are WithEvents
' fields, so handlers in other parts of this partial class can attach to them with Handles
' clauses. The state fields carry the active Revit document, the finish categories, the selected
' family type, flags for tracking grid edits, the chosen levels and room names, and an
' ExternalEvent pair for reaching the Revit API from the form. Dispose releases the designer
' container before the base form.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GarsaFen.RevitClass
Imports GarsaFen.RoomZSClass
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles clauses bind to these controls, and assigning
    ''' a new control to a field moves those bindings to it.
    ''' </summary>
    Friend WithEvents zsTypeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TypeCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TypeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTypeCopy As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PropertyGrid As System.Windows.Forms.DataGridView
    Friend WithEvents pName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnCopy As System.Windows.Forms.Button
    Friend WithEvents BtnPick As System.Windows.Forms.Button
    Friend WithEvents ComboBoxCol As System.Windows.Forms.ComboBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents TypeGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Column0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 高度 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Btn_CopyLevel As System.Windows.Forms.Button
    Friend WithEvents Btn_CreateRoom As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LevelComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TreeViewRoom As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnCopyRoomSet As System.Windows.Forms.Button
    Friend WithEvents TreeViewRoomZS As System.Windows.Forms.TreeView
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Unlike the other controls, this combo box comes from the DevExpress editor library rather
    ''' than System.Windows.Forms.
    ''' </summary>
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Shared, so this flag is one value for every instance of the form and keeps its value between
    ''' openings within the same process.
    ''' </summary>
    Public Shared lookRule As Boolean = False
    ''' <summary>
    ''' Starts as Nothing, so any code that reads it must run only after it has been assigned.
    ''' </summary>
    Private doc As Autodesk.Revit.DB.Document = Nothing
    Public m_roomTypes As List(Of String)  ''天棚、地面等
    ''' <summary>
    ''' The five finish categories, in order: ceiling, floor, skirting, interior wall and dado.
    ''' </summary>
    Public m_roomZsArray() As String = {"天棚", "楼地面", "踢脚线", "内墙面", "墙裙"}
    Public m_selectZsClassName As String = "" ''选择的面层类型
    Public m_SelectTypeId As ElementId = Nothing ''当前选择的族类型ID
    Public m_oldValue As String = "" ''DateGrid修改之前的值

    Public m_clickCheck As Boolean = False ''是否可以触发单元格数据变化事件

    Public m_Mats As List(Of String) ''房间材料
    ''' <summary>
    ''' This is a VB Collection, so keys compare case-insensitively and adding an existing key
    ''' throws, which allows one entry per family-and-type name.
    ''' </summary>
    Public m_TypeIdColl As Collection ''房间族类型设置，键为族名+族类型


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is still disposed if releasing the components
        ' throws. When disposing is False, only the base call runs.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public m_GridIndex As Integer = 1 '' 当前列序号
    Public m_Cell As DataGridViewCellEventArgs = Nothing

    Private oldValue As String = ""
    Public m_bCellValueChangedMsg As Boolean = False ''是否提示修改某房间，所有房间都会联动更新

    Public m_bCellValueChangedMsg_ As Boolean = False ''是否正在显示信息

    Public m_bPickObject As Boolean = False '' 是否在选择构件
    ''' <summary>
    ''' Not initialized here, unlike m_selectLevels and m_selectRoomName, which start as empty lists
    ''' and so are never Nothing after construction.
    ''' </summary>
    Public m_levels As IList(Of Level) ''楼层信息集合
    Public m_selectLevels As New List(Of Level)
    ''房间名称选择集合，对应房间布置，主要涉及到阳台

    Public m_selectRoomName As New List(Of String)

    Public m_Handler As RoomAutoEx ''关联对象
    ''' <summary>
    ''' Raising a Revit ExternalEvent asks Revit to run its handler at a point where API calls are
    ''' allowed. That is how a modeless form gets work done on the document.
    ''' </summary>
    Public m_ExEvent As ExternalEvent '' 外部事件，触发API
End Class
