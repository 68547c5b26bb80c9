' Declares the designer-generated half of a Windows Form that works with a Revit document. It
' stores the Revit document handles, an external event with its handler, and lists and
' dictionaries of staircases, drawings, floors and per-view element ids. It also holds the tree
' list and button controls.
Imports System.Data.OleDb
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraTreeList.Nodes
Imports RevitGeometryLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' P/Invoke declaration of the user32 function that returns the handle of the calling thread's
    ''' active window.
    ''' </summary>
    Declare Function GetActiveWindow Lib "user32.dll" Alias "GetActiveWindow" () As IntPtr
    Declare Function SetActiveWindow Lib "user32.dll" Alias "SetActiveWindow" (hwnd As IntPtr) As IntPtr
    Public doc As Autodesk.Revit.DB.Document = Nothing
    Public uiDoc As Autodesk.Revit.UI.UIDocument = Nothing
    ''' <summary>
    ''' A modeless form cannot edit the Revit document directly, so it raises this ExternalEvent and
    ''' Revit then runs the handler's code in its API context.
    ''' </summary>
    Public m_Handler As LogoEventHandlerStairsPlan
    Public m_ExEvent As ExternalEvent

    Public isCreate As Boolean = True

    Public isCover As Boolean = True

    Public StairCasesList As New List(Of CreateStairsFrm.Staircases)

    Public DrawingList As New List(Of String)
    Public DrawingEleDic As New Dictionary(Of String, String)
    Public CreateList As New List(Of String)
    Public floorList As New List(Of Element)
    Private LevelList As New List(Of Double)

    Private valuePerTime As Integer
    Private tempDic As New List(Of Element)
    Private NodeStr As String = ""
    Private tempNode As TreeListNode


    ''' <summary>
    ''' The outer string key maps to an inner dictionary, whose string keys each hold a list of
    ''' Revit ElementIds.
    ''' </summary>
    Public ViewInfDic As New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
    Public drawNameSettingDic As New Dictionary(Of String, List(Of DrawNameClass))

    Private _currentValue As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DrawingS As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents QbxBtn As System.Windows.Forms.Button

End Class
