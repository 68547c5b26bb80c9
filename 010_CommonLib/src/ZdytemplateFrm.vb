' Holds the state of a Windows form: shared flags and a unit string, template data tables, an XML
' element lookup keyed by string, table-key strings, rule objects, and two data tables with row
' counts of 270. The constructor builds the designer controls, and Dispose releases the designer's
' component container before the base form.
Imports System.Xml
Imports SqlDB
Imports SqlDbOperating
Imports DevExpress.XtraGrid.Columns
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every instance of the form reads and writes the same value.
    ''' </summary>
    Public Shared IsOpen As Boolean = False
    '法规单位
    Public Shared Unite_dw As String = ""
    Public allTextProperty As String = ""

    Private _dtTemplateDetail As DataTable = Nothing
    Private _dtTemplateDefault As DataTable = Nothing
    Private qd_noDic As New Dictionary(Of String, XmlElement)

    Private _dicQdFx As New Dictionary(Of Int32, String)
    Public IsJz As Boolean = False
    Private TableNameKey As String = ""
    Private TableNameKey_JZ As String = ""
    Public Table_ZdyRule As TableZdyRuleClass = Nothing
    Public Table_Xmtz As TableXmtzClass = Nothing
    Public IsAz As Boolean = False
    Public tableKey As String = ""
    Public tableKey1 As String = ""

    Public g_db As New DbClass
    Public classNameDic As New Dictionary(Of String, String)
    '当前用户输入的类型
    Public currentType As String = ""
    Private IsShowTipFromChanging As Boolean = False

    Dim deDT As New DataTable
    Dim deScrollRowCount As Integer = 270
    Dim jmqdkCol As New Collection

    Dim qdDT As New DataTable
    Dim qdScrollRowCount As Integer = 270

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs if disposing the components throws.
        Try
            ' The component container is only disposed on an explicit dispose call, and only when
            ' the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
