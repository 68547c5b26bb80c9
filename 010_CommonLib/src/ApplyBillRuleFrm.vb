' Partial definition of a Windows Forms dialog that combines a database object, several
' dictionaries and a binding list of bill rule entries into state shared by the class's other
' members. It also disposes the form's component container and runs the designer initialisation in
' its constructor.
Imports SqlDB
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel
Imports DevExpress.Data
Imports Az3D.Base
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block lets the base form dispose itself even if disposing the component
        ' container throws.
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

    Friend WithEvents btnCopyTo As Button
    Friend WithEvents btnPasteRow As Button
    Friend WithEvents btnCopyRow As Button
    Friend WithEvents Button1 As Button

    ''' <summary>
    ''' Each form instance creates its own database object when constructed.
    ''' </summary>
    Public g_db As New SqlDB.DbClass
    Dim qd_noDic As New Dictionary(Of String, Xml.XmlElement)
    Dim _dicQdFx As New Dictionary(Of Integer, String)
    Public Table_Xmtz As TableXmtzClass = Nothing
    Public m_dicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
    ''' <summary>
    ''' A BindingList raises change notifications, so controls bound to it see rows added or
    ''' removed.
    ''' </summary>
    Public lisBillRuleData As New BindingList(Of BillRuleSetData)
    Public tvElement As New TreeView
    Public dicElementId As New Dictionary(Of String, String)
    Public dicSpecialtyTypes As New Dictionary(Of String, List(Of String))
    Public dicElementCount As New Dictionary(Of String, List(Of String))
    Public Specialtys As New List(Of String)
    Public allTextProperty As String = ""
    Public IsAz As Boolean = False
    Public IsJz As Boolean = False
    Dim TableNameKey As String = ""
    Dim TableNameKey_JZ As String = ""
    Public tableKey As String = ""
    ''' <summary>
    ''' Being Shared, this one flag is seen by every instance of the form.
    ''' </summary>
    Public Shared IsOpen As Boolean = False '是否打开了窗口
#Region "暂存"
    Dim lisKeyCalcItem As New List(Of keyCalcItem)
    Dim jmqdkCol As New Dictionary(Of Integer, DataSet) '起始行号，数据集
    Dim jmqdkColByqd_no As New Dictionary(Of String, DataSet) '清单序号
#End Region
#Region "项目特征"
    Dim dicXmtz As Dictionary(Of String, List(Of String))
    Dim dicXmtz1 As Dictionary(Of String, xmtz)
#End Region
    Dim SelectCopyData As BillRuleSetData

    ''' <summary>
    ''' The WithEvents button fields stay Nothing until InitializeComponent assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
