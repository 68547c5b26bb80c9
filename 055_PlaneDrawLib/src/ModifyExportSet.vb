' Declares, in one part of a designer-generated partial Windows Forms class, the DevExpress grids,
' tree list, tab page, combo and color editors that make up the form, together with the Revit
' document, the string-keyed settings and definition dictionaries, and the selected-node name that
' the class's code shares. The control fields use WithEvents, so any method with a matching
' Handles clause is attached to a control's events whenever an instance is assigned to that field.
Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports GJCADPlanDrawLib
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils.Drawing
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ModifyExportSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for non-control components, which by the designer convention are disposed together
    ''' with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Repository items are editor templates that grid and tree-list columns reference, so one item
    ''' can serve several columns at once.
    ''' </summary>
    Friend WithEvents MajorCom As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemCheckedComboBoxEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
    Friend WithEvents 结构 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents StructControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView3 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn13 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn14 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn15 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn16 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PrefixControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView4 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn17 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn18 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents GridColumn20 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemColorPickEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Modify As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RepositoryItemColorPickEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn

    ''' <summary>
    ''' Revit document the form works with; it has no initializer, so it stays Nothing until
    ''' assigned.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Settings looked up by string key; like doc it is not created here and remains Nothing until
    ''' a caller assigns a dictionary.
    ''' </summary>
    Public AllSetting As Dictionary(Of String, SettingClass)

    ''' <summary>
    ''' Created with the form, so it starts empty rather than Nothing; Dictionary.Add throws on a
    ''' repeated key, while indexer assignment replaces that key's list.
    ''' </summary>
    Private defaultpackage As New Dictionary(Of String, List(Of DefinitionClass))

    ''' <summary>
    ''' Name of the chosen tree node kept as plain text; Nothing until set.
    ''' </summary>
    Public selectedNode As String
    ''' <summary>
    ''' As a Const it belongs to the type, is read as ModifyExportSet.CadVerSion without creating a
    ''' form, and its value is fixed at compile time and copied into every caller.
    ''' </summary>
    Public Const CadVerSion As String = "AutoCAD 2010 DWG"
End Class
