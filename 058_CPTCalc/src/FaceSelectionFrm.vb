' Declares the state of a Windows Forms dialog that works against a Revit document: a shared
' instance slot, a fixed list of class-name strings, VB collections, a Revit external event with
' its handler, and grid layout values. Only construction and disposal run here.
Imports Autodesk.Revit.DB.Structure
Imports ComponentLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rbtnType As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnInstance As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Shared, so every instance of the form sees one value; it stays Nothing until assigned.
    ''' </summary>
    Public Shared s_frm As FaceSelectionFrm
    ''' <summary>
    ''' Five entries in fixed order, built from String20001 constants when the class is first used.
    ''' </summary>
    Public Shared s_selClassnameArr As String() = { _
                                              String20001.s_FLOOR, String20001.s_ROOF, String20001.s_CULVERT,
                                              String20001.s_WALL, String20001.s_STAIRS
                                              }
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is 1-based and can be keyed by string, unlike List.
    ''' </summary>
    Public m_colCountItem As New Microsoft.VisualBasic.Collection
    Public m_colCalcFace As New Microsoft.VisualBasic.Collection
    Public m_colDedFormula As New Microsoft.VisualBasic.Collection

    Public m_doc As Autodesk.Revit.DB.Document
    Public m_uiApp As Autodesk.Revit.UI.UIApplication
    Public m_elem As Autodesk.Revit.DB.Element


    Public m_handler As ViewControlHandler
    Public m_event As Autodesk.Revit.UI.ExternalEvent

    Public m_colTempAdd As New Microsoft.VisualBasic.Collection
    Public m_colTempDel As New Microsoft.VisualBasic.Collection
    Public m_colTempCalcFace As New Microsoft.VisualBasic.Collection

    Public m_formerCountName As String

    Private m_listElemId As New List(Of Autodesk.Revit.DB.ElementId)
    Private m_singlePick As Boolean = True

    Public m_AutoSave As Boolean = False

    Public m_FirstOpen As Boolean = True
    ''' <summary>
    ''' Starts equal to the first entry of s_selClassnameArr.
    ''' </summary>
    Public m_ClassName As String = String20001.s_FLOOR
    Public m_isChange As Boolean = False

    Private isDataRow As Boolean = False
    Private cellTop As Integer = 0
    Private cellLeft As Integer = 0
    Private cellHeight As Integer = 0
    Private width1 As Integer = 0
    Private _headers As List(Of TopHeader) = New List(Of TopHeader)()

    Private typeChanged As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer adds none, so the check avoids a null
            ' reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
