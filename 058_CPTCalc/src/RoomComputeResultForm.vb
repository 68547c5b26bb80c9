' Holds the state of a Windows Forms window for room calculation results. It keeps the Revit room
' elements it reads, the collections and array lists that hold computed results, and the tree-list
' columns and Excel export button it shows. The constructor only builds the designer controls
' through InitializeComponent, so every other field starts at its declared value. The Boolean
' fields form two groups: load flags that start False and first-time flags that start True.
' floorCol, gjNameCol and isShow are Shared, so all open instances of this form read and write the
' same values.
Imports System.Collections.ObjectModel
Imports System.Math
Imports CptLib
Imports Func.Func
Imports Autodesk.Revit.DB
Imports ReportData

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, the call comes from the finalizer, so managed components
            ' are left alone. components stays Nothing if the designer added no component.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn5 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn16 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn13 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn14 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents btnExpExcel As Button

    ''' <summary>
    ''' These room and result fields have no initializer, unlike the lists further down. They stay
    ''' Nothing until assigned, so their members can't be used before then.
    ''' </summary>
    Public listRoom As List(Of Autodesk.Revit.DB.Element) '房间
    Public QDResult As Collection '清单结果计算结果集合
    Private arrResult As ArrayList
    Public ZDYResult As Collection '自定义项计算结果
    Private ZDYArrResult As ArrayList
    Public ZDYQDResult As Collection '自定义清单计算结果
    Private ZDYQDArrResult As ArrayList

    Private m_isQDRule As Boolean = True '清单定额计算规则，true清单，false定额
    ''' <summary>
    ''' Shared, so one value covers every instance of the form rather than one per window.
    ''' </summary>
    Public Shared isShow As Boolean = True

    ''' <summary>
    ''' Created once for the type, not for each form, so entries added through one form remain
    ''' visible to the next. A VB Collection indexes from 1.
    ''' </summary>
    Public Shared floorCol As Collection = New Collection      '楼层对象collection
    Public Shared gjNameCol As Collection = New Collection      '构件名称collection

    '2021/12/15 begin MarkerName改为字符串类型
    Private IsNode As String = ""
    '2021/12/15 end MarkerName改为字符串类型
    Private mode As Integer
    ''' <summary>
    ''' Every load flag here starts False.
    ''' </summary>
    Private FbQdIsLoad As Boolean = False
    Private FbQdDeIsload As Boolean = False
    Private fbDeJJIsload As Boolean = False
    Private CsQdIsload As Boolean = False
    Private CsQdDeIsload As Boolean = False
    Private CsDeJJIsload As Boolean = False

    Private DORLETOR_FBQDIsLoad As Boolean = False
    Private DORLETOR_FBQdDeIsLoad As Boolean = False
    Private DORLETOR_CSQDIsload As Boolean = False
    Private DORLETOR_CSQdDeIsload As Boolean = False
    Private DORLETOR_FBDeIsload As Boolean = False
    Private DORLETOR_CSDeIsload As Boolean = False

    Private SWLGCL_FBQDIsLoad As Boolean = False
    ''' <summary>
    ''' Every first-time flag here starts True, the opposite default from the load flags above.
    ''' </summary>
    Private isGjFirst As Boolean = True
    Private isFbQdFirst As Boolean = True
    Private isFbQdDEFirst As Boolean = True
    Private isFbDeFirst As Boolean = True
    Private isCSQdFirst As Boolean = True
    Private isCSQdDEFirst As Boolean = True
    Private isCSDeFirst As Boolean = True
    Private isZsFirst As Boolean = True
    Private isZdyZsFirst As Boolean = True
    Private isZdyQDZsFirst As Boolean = True
    Private isMCDFirst As Boolean = True
    Private zbFirst As Boolean = True

    '2020.1.14 隐蔽工程 begin
    Private isswlGJFirst As Boolean = True
    Private IsswlDORLETORFirst As Boolean = True
    '2020.1.14 隐蔽工程 end
    Private zs_load As Boolean = False
    Private Mcd_load As Boolean = False
    ''' <summary>
    ''' The bound 5 is the upper index, so this array holds six elements, indices 0 to 5.
    ''' </summary>
    Private itemIdx(5) As Integer

    '构件清单定额集合
    Public gjQdDeList As ArrayList = New ArrayList
    ''' <summary>
    ''' Unlike the Nothing-valued fields at the top, these collections exist as soon as the form is
    ''' created and start empty.
    ''' </summary>
    Public gjqddeCol As Collection = New Collection
    Public gjswlCol As Collection = New Collection

    Public gjDeList As ArrayList = New ArrayList
    Public gjdeCol As Collection = New Collection
    '粉饰清单集合
    Public fbQdList As ArrayList = New ArrayList
    '粉饰清单定额集合
    Public fbQdDeList As ArrayList = New ArrayList
    '粉饰定额集合
    Public fbDeList As ArrayList = New ArrayList
    '措施清单集合
    Public csQdList As ArrayList = New ArrayList
    '措施清单定额集合
    Public csQdDelist As ArrayList = New ArrayList
    '措施定额集合
    Public csDeList As ArrayList = New ArrayList
    '踢脚板集合
    Public zslist As ArrayList = New ArrayList
    Public zscol As Collection = New Collection
    Public zdyZscol As Collection = New Collection
    Public zdyQDZscol As Collection = New Collection
    Public zsswlCol As Collection = New Collection
    Public zsfjidCol As Collection = New Collection
    '木材定公式
    Public mcdList As ArrayList = New ArrayList
    '构件清单定额结果集合
    Public qdkResultCol As Collection = New Collection
    ''' <summary>
    ''' These start empty for each new form instance, since they are instance fields, not Shared.
    ''' </summary>
    Public DekResultCol As Collection = New Collection
    Public CsqdResultcol As Collection = New Collection
    Public CsdeResultCol As Collection = New Collection

    '升柜构件清单定额结果集合
    Public sgqdkResultCol As Collection = New Collection
    Public sgDekResultCol As Collection = New Collection
    Public sgCsqdResultcol As Collection = New Collection
    Public sgCsdeResultCol As Collection = New Collection

    '隐蔽工程构件清单定额结果集合
    Public swlResultCol As Collection = New Collection
    Public swlQDResultCol As Collection = New Collection
    ''' <summary>
    ''' Starts at 1, not 0.
    ''' </summary>
    Private jzmj As Double = 1

    ''' <summary>
    ''' The report view objects start as Nothing.
    ''' </summary>
    Private gjviewObj As ReportCommonLib.GjView = Nothing
    Private zdyviewObj As ReportCommonLib.GjView = Nothing
    Private zsViewObj As ReportCommonLib.FjZsView = Nothing

    ''' <summary>
    ''' Builds the designer controls and does nothing else. Every field above keeps its declared
    ''' default.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
