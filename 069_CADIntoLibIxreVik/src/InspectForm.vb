' Declares the inspection form's designer-managed controls and the state it keeps between events.
' The form inherits from the Windows Forms Form class and implements the BaseFormInterFace and
' IModelChangeUpdata interfaces from FuncIxreVik. The constructor builds the designer layout, and
' Dispose releases the designer component container before base disposal. The remaining fields
' hold grid row lists, an issue-to-text map, and Revit elements and graphic overrides keyed by
' integer. They also hold counters and sizes that start at 1, plus the inspection category, which
' defaults to civil works.
Imports Autodesk.Revit.DB
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Resources
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InspectForm

    Inherits System.Windows.Forms.Form
    Implements FuncIxreVik.BaseFormInterFace

    Implements FuncIxreVik.IModelChangeUpdata

    ''' <summary>
    ''' InitializeComponent runs first, following the usual Windows Forms pattern, so the
    ''' designer-declared controls are set up before anything else on the form uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form disposal run even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' when the designer created one, so a Nothing container is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any handler with a Handles clause for a control is
    ''' attached when the field is assigned and detached when it is reassigned.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gvInspect As DevExpress.XtraGrid.GridControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDeleColor As System.Windows.Forms.Button
    Friend WithEvents btnBatch As System.Windows.Forms.Button
    Friend WithEvents chbResColor As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents chbHUnName As System.Windows.Forms.CheckBox
    Friend WithEvents chbSucce As System.Windows.Forms.CheckBox
    Friend WithEvents chbNonLine As System.Windows.Forms.CheckBox
    Friend WithEvents chbName As System.Windows.Forms.CheckBox
    Friend WithEvents chbNonSize As System.Windows.Forms.CheckBox
    Friend WithEvents chbNonName As System.Windows.Forms.CheckBox
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents chbNoChange As System.Windows.Forms.CheckBox
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents btnDivisionRoom As System.Windows.Forms.Button
    Friend WithEvents btnMergeRoom As System.Windows.Forms.Button
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents Label12 As System.Windows.Forms.Label

    ''' <summary>
    ''' The list starts empty; nothing here fills it.
    ''' </summary>
    Private iconList As New List(Of String)
    ''' <summary>
    ''' The pattern allows any number of leading hyphens, then digits, then repeated groups of a dot
    ''' and one digit, so "-12.5" and "1.2.3" each match in full.
    ''' </summary>
    Private regexNumber As New Regex("\-*\d+(\.\d)*")

    ''' <summary>
    ''' Two separate lists of InspectRowClass rows are kept; both start empty.
    ''' </summary>
    Private rowList As New List(Of InspectRowClass)
    Private newRowList As New List(Of InspectRowClass)

    ''' <summary>
    ''' Each IssueEnum value can map to at most one string, because a Dictionary rejects duplicate
    ''' keys on Add.
    ''' </summary>
    Private errDic As New Dictionary(Of IssueEnum, String)

    ''' <summary>
    ''' The restore list and both dictionaries below are keyed by Integer and start empty, so
    ''' lookups on them must expect missing keys.
    ''' </summary>
    Private restoreList As New List(Of Integer)
    Private GroupEleDic As New Dictionary(Of Integer, Element)
    Private OverrideGraphicDic As New Dictionary(Of Integer, OverrideGraphicSettings)

    ' 检测构件集合
    Private inspectList As New List(Of InspectClass)
    ' 检测分类类别
    Private Kind As String
    ' 判断是否是新创建分类族（集配之后的）
    Private Types As Boolean = False
    '非参构件数量
    Private NonLineIndex As Integer = 1
    '未改变数量
    Private NotChangeIndex As Integer = 1

    ''' <summary>
    ''' Like NonLineIndex and NotChangeIndex, this counter starts at 1 rather than 0.
    ''' </summary>
    Private NotOnHostIndex As Integer = 1

    ''' <summary>
    ''' A class-level Dim is Private by default, so InsWidth and InsHeigh are visible only inside
    ''' this class; both start at 1.
    ''' </summary>
    Dim InsWidth As Integer = 1
    Dim InsHeigh As Integer = 1

    ''' <summary>
    ''' 检测类型：目前分为土建、通风、消防、电气、给排水
    ''' </summary>
    Public InspectType As String = "土建"

End Class
