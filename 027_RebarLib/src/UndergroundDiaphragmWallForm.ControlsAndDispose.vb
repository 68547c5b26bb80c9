' Builds the diaphragm wall form, releases its designer components when disposed, and declares the
' state fields the form keeps between events.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib
Imports RebarEngine.XmlRebarData
Imports System.Windows
Imports System.Windows.Forms

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements RebarEngine.IBExcutePro

    ''' <summary>
    ''' Shared, so one flag is seen by every instance of this form rather than one per window.
    ''' </summary>
    Public Shared IsOpen As Boolean = False
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            ' The components are released only on an explicit Dispose call, not when the finalizer
            ' runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public IsCloseLeftPanel As Boolean = False

    Private ListHideWallId As New List(Of ElementId)
    Private OldValue As String = ""
    Private CSH As Boolean = False

    '默认地下连续墙长度
    Private OriginLength As Integer = 5000
    Private OriginHeight As Integer = 8000


    Private ListSPJDS As New List(Of String)
    Private ListCZJLX As New List(Of String)
    Private ListLJDS As New List(Of String)

    Public currType As Integer = 0

    Private preValue As String = "" 'textbox控件输入前的值
    ''' <summary>
    ''' Starts at -1, before any text box has taken focus.
    ''' </summary>
    Private selectTxtIndex As Integer = -1 ' 当前获得焦点的文本框index



End Class
