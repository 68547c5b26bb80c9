' Declares the designer half of a Windows Forms window: it owns a component container, disposes it
' along with the form, and holds the controls as WithEvents fields together with the result
' collections, lists and flags the form works with. The public constructor runs
' InitializeComponent before anything else, so whatever that call sets up exists before a caller
' touches the form. Result data lives in per-instance Collection and ArrayList fields, while three
' Shared fields are common to every instance. The Boolean fields start in fixed states: the load
' flags start False and the first-time flags start True, for other members to change.
Imports GraphicsMathLib
Imports CmptLibSnap
Imports CmptLibSnap.bim
Imports CmptLibSnap.dataopr
Imports CmptLibSnap.datachange
Imports System.Windows
Imports ReportCommonLib
Imports CmptLibSnap.table
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SomeComputeResultForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even when disposing the components throws, so
        ' the base Form cleanup still happens.
        Try
            ' Components are released only on the explicit Dispose path, where disposing is True;
            ' on the finalizer path disposing is False and they are left alone, and a Nothing
            ' container is skipped rather than dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes the same disposing flag through, so the base class makes the same
            ' explicit-versus-finalizer choice.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handler methods in other parts of this partial class can bind to
    ''' these controls with Handles clauses; each field is Nothing until it is assigned.
    ''' </summary>
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents btnError As Button
    Friend WithEvents btnExpendAll As Button
    Friend WithEvents btnReportView As Button
    Friend WithEvents btnCollapseAll As Button
    Friend WithEvents btnNodeCollapse As Button
    Friend WithEvents btnNodeExpend As Button
    Friend WithEvents TabQDItem As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents Label2 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents TreeGouJian As TreeView
    ''' <summary>
    ''' TreezdyFormula and TreeGJFormula are DevExpress TreeList controls and the TreeListColumn
    ''' fields are that library's column objects, while Treezdy and TreeGouJian are plain WinForms
    ''' TreeView controls.
    ''' </summary>
    Friend WithEvents TreezdyFormula As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn5 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeGJFormula As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn7 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn8 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn9 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn10 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn11 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Treezdy As TreeView
    Friend WithEvents TreeListColumn6 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn12 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn13 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn14 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TreeListColumn118 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn119 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn120 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn121 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn122 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn123 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn124 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn125 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn34 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn35 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn36 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn114 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn37 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn38 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn99 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn100 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents chkGirderCombine As CheckBox
    Friend WithEvents rbtnBmcph As RadioButton
    Friend WithEvents rbtnBmcpq As RadioButton
    Friend WithEvents rbtnQDRule As RadioButton
    Friend WithEvents rbtnDERule As RadioButton
    Friend WithEvents btnExpExcel As Button

    ''' <summary>
    ''' Unlike most collections further down, these six result fields have no New initializer, so
    ''' they hold Nothing until assigned and must be set before anything is added to them.
    ''' </summary>
    Public QDResult As Collection
    Private arrResult As ArrayList
    Public ZDYResult As Collection
    Private ZDYArrResult As ArrayList
    Public ZDYQDResult As Collection
    Private ZDYQDArrResult As ArrayList
    Private m_isQDRule As Boolean = True
    ''' <summary>
    ''' Shared, so isShow, floorCol and gjNameCol exist once for the whole application: values
    ''' written through one form instance are seen by every other instance, and the two collections
    ''' are created once rather than per form.
    ''' </summary>
    Public Shared isShow As Boolean = True
    Public Shared floorCol As New Collection
    Public Shared gjNameCol As New Collection
    Dim IsNode As String = ""


    ''' <summary>
    ''' mode has no initializer, so it is 0 until set.
    ''' </summary>
    Dim mode As Integer
    ''' <summary>
    ''' From here through CsDeJJIsload, the DORLETOR_ flags and SWLGCL_FBQDIsLoad all start False,
    ''' the is...First flags and zbFirst start True, and zs_load and Mcd_load start False; as
    ''' instance fields they reset whenever a new form is created.
    ''' </summary>
    Dim FbQdIsLoad As Boolean = False
    Dim FbQdDeIsload As Boolean = False
    Dim fbDeJJIsload As Boolean = False
    Dim CsQdIsload As Boolean = False
    Dim CsQdDeIsload As Boolean = False
    Dim CsDeJJIsload As Boolean = False
    Dim DORLETOR_FBQDIsLoad As Boolean = False
    Dim DORLETOR_FBQdDeIsLoad As Boolean = False
    Dim DORLETOR_CSQDIsload As Boolean = False
    Dim DORLETOR_CSQdDeIsload As Boolean = False
    Dim DORLETOR_FBDeIsload As Boolean = False
    Dim DORLETOR_CSDeIsload As Boolean = False
    Dim SWLGCL_FBQDIsLoad As Boolean = False
    Dim isGjFirst As Boolean = True
    Dim isFbQdFirst As Boolean = True
    Dim isFbQdDEFirst As Boolean = True
    Dim isFbDeFirst As Boolean = True
    Dim isCSQdFirst As Boolean = True
    Dim isCSQdDEFirst As Boolean = True
    Dim isCSDeFirst As Boolean = True
    Dim isZsFirst As Boolean = True
    Dim isMCDFirst As Boolean = True
    Dim zbFirst As Boolean = True
    Dim isswlGJFirst As Boolean = True
    Dim IsswlDORLETORFirst As Boolean = True
    Dim zs_load As Boolean = False
    Dim Mcd_load As Boolean = False
    ''' <summary>
    ''' itemIdx(5) declares an upper bound of 5, so the array has six elements, indexes 0 through 5,
    ''' each starting at 0.
    ''' </summary>
    Dim itemIdx(5) As Integer
    ''' <summary>
    ''' These lists and collections are created with New when the form is constructed, so unlike the
    ''' six result fields above they start empty rather than Nothing and can be added to at once.
    ''' </summary>
    Public gjQdDeList As New ArrayList
    Public gjqddeCol As New Collection
    Public gjswlCol As New Collection
    Public gjDeList As New ArrayList
    Public gjdeCol As New Collection
    Public fbQdList As New ArrayList
    Public fbQdDeList As New ArrayList
    Public fbDeList As New ArrayList
    Public csQdList As New ArrayList
    Public csQdDelist As New ArrayList
    Public csDeList As New ArrayList
    Public zslist As New ArrayList
    Public zscol As New Collection
    Public zsswlCol As New Collection
    Public zsfjidCol As New Collection
    Public mcdList As New ArrayList
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection

    ''' <summary>
    ''' The sg-prefixed collections are separate objects from the similarly named ones above, so
    ''' filling one set leaves the other untouched.
    ''' </summary>
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection

    Public swlResultCol As New Collection
    Public swlQDResultCol As New Collection
    Dim jzmj As Double = 1
    ''' <summary>
    ''' Both GjView references start as Nothing, so code that uses them must assign or check them
    ''' first.
    ''' </summary>
    Dim gjviewObj As GjView = Nothing
    Dim zdyviewObj As GjView = Nothing

    ''' <summary>
    ''' Field initializers above run after the base Form constructor and before this body, so the
    ''' New collections and flag values are already in place when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
