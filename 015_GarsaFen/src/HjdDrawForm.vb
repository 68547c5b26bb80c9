' Declares the fields of a Windows Forms dialog used inside Revit: labels and text boxes named by
' type and index, a panel, and non-control fields for a Revit Document, a storage object, a data
' object, and an external event alongside a handler object.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Columns
Imports RevitLibIxreVik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class HjdDrawForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T7_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents PanelType8 As System.Windows.Forms.Panel
    Friend WithEvents TextBox_T8_7 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T8_6 As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T8_5 As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T8_4 As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T8_3 As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents TextBox_T8_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label

    ''' <summary>
    ''' Dim at class level makes this field Private, so unlike the Public fields below it is
    ''' reachable only from this class's own code.
    ''' </summary>
    Dim doc As Document
    Public dataSaveStorage As DataSaveInDataStorage

    Public HJDLXData As HJDLXDataclass

    Public m_Handler As HjdEx
    ''' <summary>
    ''' Revit rejects model changes made directly from a modeless form's event handlers, so such
    ''' work is queued with ExternalEvent.Raise and run later by Revit in a valid API context.
    ''' </summary>
    Public m_ExEvent As ExternalEvent
End Class
