' Declares the fields of a Windows Forms dialog that implements RebarEngine.IBExcutePro, as the
' designer-generated part of a partial class whose other parts can use every field here. Input
' comes through DevExpress combo boxes, a grid whose columns use shared repository combo editors,
' a tree view with a search box, and button edits with panels. Public fields carry the Revit
' element, its document and five XmlRebarData.TrussRebar records, so any code holding the form can
' read or replace them.
Imports RebarEngine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements RebarEngine.IBExcutePro

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control below is declared WithEvents, so methods in other parts of this class can
    ''' attach to its events with Handles clauses. Assigning a different instance to one of these
    ''' fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents ComboBoxEdit_CZJLX As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_LJDS As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1_LJDS As Label
    ''' <summary>
    ''' The GridControl only hosts views. Rows, cells and the four columns below are reached through
    ''' GridView_LJ, and a column shows nothing unless it is added to a view.
    ''' </summary>
    Friend WithEvents GridControl_LJ As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView_LJ As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Visual Basic accepts non-ASCII identifiers, so these column fields are referenced by their
    ''' names as written.
    ''' </summary>
    Friend WithEvents 段数_LJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 布置范围_LJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 配筋信息_LJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 布置方式 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label_Explain As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents SplitContainer5 As SplitContainer
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Label_SBQBJL As Label
    Friend WithEvents Label_XBQBJL As Label
    Friend WithEvents ComboBoxEdit_SBQBJL As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ComboBoxEdit_XBQBJL As DevExpress.XtraEditors.ComboBoxEdit
    ''' <summary>
    ''' Each repository combo box is one editor setting shared by every cell of its column, so
    ''' changing its items changes the choices offered in all rows at once.
    ''' </summary>
    Friend WithEvents ComboBox_SPFBJ_BZFW As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    ''' <summary>
    ''' These repository items take effect only when a column's ColumnEdit or a cell editor points
    ''' at them. Declaring the item alone does not place it in any cell.
    ''' </summary>
    Friend WithEvents ComboBox_SPFBJ_PJXX As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_CZFBJ_JSCD As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_CZFBJ_QBJL As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_CZFBJ_PJXX As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_LJ_BZFW As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_LJ_PJXX As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ComboBox_LJ_BZFS As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Button_Help As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents 布置位置_CZFBJ As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ComboBox_CZFBJ_BZWZ As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents Button_Reduction As Button
    Friend WithEvents Button_Search As Button
    Friend WithEvents TextBox_Search As TextBox
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents SplitContainer6 As SplitContainer
    Friend WithEvents Label10 As Label
    ''' <summary>
    ''' A ButtonEdit is a text editor with embedded buttons. A click on one of those buttons raises
    ''' ButtonClick rather than a plain Click event.
    ''' </summary>
    Friend WithEvents ButtonEdit1 As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents Label11 As Label
    Friend WithEvents ComboBoxEdit_BHC As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ButtonEditLeftConnector As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEditRightCatheterRebar As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEditLeftCatheterRebar As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents ImagePanelRightConnector As Panel
    Friend WithEvents ImagePanelRightCatheterRebar As Panel
    Friend WithEvents ImagePanelLeftConnector As Panel
    Friend WithEvents ImagePanelLeftCatheterRebar As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButtonEditRightConnector As DevExpress.XtraEditors.ButtonEdit

    '是否是新载入

    Public Instance As Autodesk.Revit.DB.Element ''' revit中的实例
    ''' <summary>
    ''' Any change to the model through this document must run inside an open Revit transaction, or
    ''' the Revit API throws.
    ''' </summary>
    Public doc As Autodesk.Revit.DB.Document '''文档
    ''' <summary>
    ''' This enum field starts at the enum's zero value until it is assigned, and that value need
    ''' not match any named member.
    ''' </summary>
    Private NewUndergroundDiaphragmWallEnum As UndergroundDiaphragmWallEnum

    ''' <summary>
    ''' A tree node removed from its tree, or left behind when the tree is cleared, keeps its
    ''' TreeView property as Nothing, so a stored node can outlive the tree it came from.
    ''' </summary>
    Private LastNode As TreeNode
    ''' <summary>
    ''' 主筋信息
    ''' </summary>
    Public mTrussRebar As XmlRebarData.TrussRebar
    ''' <summary>
    ''' 左连接筋信息
    ''' </summary>
    Public mLeftConnector As XmlRebarData.TrussRebar
    ''' <summary>
    ''' 左插筋信息
    ''' </summary>
    Public mLeftCatheterRebar As XmlRebarData.TrussRebar
    ''' <summary>
    ''' 右插筋信息
    ''' </summary>
    Public mRightCatheterRebar As XmlRebarData.TrussRebar
    ''' <summary>
    ''' 右连接筋信息
    ''' </summary>
    Public mRightConnector As XmlRebarData.TrussRebar
    ''' <summary>
    ''' The form only holds this reference. The field stays Nothing until some other part of the
    ''' class assigns it, so code reading it earlier must handle Nothing.
    ''' </summary>
    Private wallCtrl As UndergroundDiaphragmWallControl
End Class
