' Holds the designer plumbing and working state for a table-editing form: the constructor builds
' the controls, and Dispose releases the component container before the base form. The remaining
' fields hold cell lists, collections, counters and flags. Fields marked Shared live on the class
' rather than on the window, so values left by one opened instance are still present for the next.
Imports System.Text.RegularExpressions
Imports FuncIxreVik
Imports Winforms = System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if releasing the component
        ' container throws. The container is released only when disposing is true, which means an
        ' explicit Dispose call and not a finalizer.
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbVTableCheck As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAllClear As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button

    ''' <summary>
    ''' Declares the user32 keybd_event function so the form can generate key presses itself.
    ''' </summary>
    Public Declare Sub keybd_event Lib "user32.dll" Alias "keybd_event" (ByVal bVk As Winforms.Keys, ByVal bScan As Byte, ByVal dwFlags As UInt32, ByVal dwExtraInfo As UInt32)
    ''' <summary>
    ''' Because this list is Shared, there is one floor list per process rather than one per window.
    ''' </summary>
    Public Shared floorlist As List(Of RevitLibIxreVik.FloorDefinition) = New List(Of RevitLibIxreVik.FloorDefinition)
    Private ListCells As New List(Of RebarChange.Cell)
    Private Shared TableRebarDataList As List(Of Object) = New List(Of Object)
    Private Xtable As New Collection
    Private Ytable As New Collection
    Private AllLayerCol As New Collection
    ''' <summary>
    ''' 构件属性集
    ''' </summary>
    Public Shared CPTProCol As New Collection
    Public Shared CPTProTypeCol As New Collection
    Dim tagCount As Integer = 1

    Private XMaxColumnCount As Integer = 0
    Private YMaxColumnCount As Integer = 0
    Private FormName As String
    Public Shared isMesg As Boolean = True
    '构件参数改变临时变量
    Public Shared IsRepetitionExecute As Boolean = False
    Public Shared IsRepetitionExecute_ As Boolean = False
    Public Shared NoDialog As Boolean = False
    Public Shared NoDialog_ As Boolean = False
    Public Shared SelectIndex As Integer = 0

    Private isSpecialTable As Boolean = False '单元格中是否设置了特殊字符
    ''' <summary>
    ''' Matches a run of ASCII or full-width opening parentheses, then text without '(', then
    ''' closing parentheses; in "C25(2)" it matches "(2)".
    ''' </summary>
    Private Shared newRegx As New Regex("([\(|\（]+[^\(]*[\)|\）]+)")
    Private DataGridCellList As List(Of String) = New List(Of String)

    Private serchFrm As SearchAndReplaceForm
    ''' <summary>
    ''' Random.Next excludes its upper bound, so each form instance gets an integer from 100 to
    ''' 9999.
    ''' </summary>
    Private indexID As Integer = New Random().Next(100, 10000)
    Private rowIndexList As List(Of String) = New List(Of String)
    Dim HeadValueDic As New Dictionary(Of String, List(Of Integer))
    Dim PreviousComboboxText As String = ""   '保存combox选择前的值，用来做修改时同步时的其他处理
End Class
