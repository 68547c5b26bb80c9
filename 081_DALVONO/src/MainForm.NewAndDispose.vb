Imports CadLib
Imports SqlDB
Imports CPT3D
Imports ComponentLib
Imports CPT3DDrawning
Imports CadObj
Imports SolvoTixLib
Imports COMTool

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    'ReckonObj对象
    Public ReckonObj As New ComponentLib.ReckonFormClass

    Private dbData As New DbClass
    ''Cad
    ''Cad
    Private CadObj As New CadCore
    ''第一次切换到界面执行
    ''第一次切换到界面执行
    Private IsFirst As Boolean = False
    ''多层2D对象
    ''多层2D对象
    ''多层3D对象
    ''多层3D对象
    ''多层参考cad
    ''多层参考cad
    ''部件编码辅助类
    Private classstr As String = ""
    ''三维设计
    ''三维设计
    Private CPT3D As New CPT3D.CPT3DClass

    ''部件选项点击事件
    ''部件选项点击事件
    Private CptSelect As New CptSelectClass
    Private IsSetNoneState As Boolean = True

    ''热键对象
    ''热键对象
    Private hotKey As New WHotKey

    ''是否登录，为了同时登录一个账号，互相挤对
    ''是否登录，为了同时登录一个账号，互相挤对
    Private IsLogin As Boolean = False
    ''' <summary>
    ''' These three start empty, so there is no endpoint or key until they are assigned.
    ''' </summary>
    Private CommunicationUrl As String = ""
    Private CommunicationKeyID As String = ""
    Private CommunicationKey As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only on explicit disposal: during finalization other managed objects may already be
        ' gone, and components stays Nothing when the designer added none.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base form still releases its window handle.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' A key typed in the drawing goes to its tool (a value for the tip); as on Windows, where a menu takes its
    ''' letter only with Alt held, it opens no menu (Mono's menus take the plain letter too).
    ''' </summary>
    Protected Overrides Function ProcessMnemonic(ByVal charCode As Char) As Boolean
        If pnlDraw.Focused AndAlso (Control.ModifierKeys And Keys.Alt) <> Keys.Alt Then Return False
        Return MyBase.ProcessMnemonic(charCode)
    End Function
End Class
