' Designer-managed part of a Windows Forms form, holding grid text columns declared WithEvents, a
' CAD object reference, state fields and the standard construct and dispose pair. The constructor
' builds the controls, and Dispose frees the components container before the base form disposes
' itself.
Imports System.Data.SqlServerCe
Imports DALVONO.DBFunction
Imports SolvoTixLib
Imports CadLib
Imports GDI = System.Drawing
Imports WinForms = System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn

    Dim PreValue As String = Nothing
    Dim IsRight As Boolean = True     '输入的表达式是否正确
    Public isnew As Boolean = False    '是否创建模式

    Public CadObj As CadLib.CadCore
    Dim IsUpdate As Boolean = False    '是否在进行更新程序
    Dim OrigFloorNums() As String = Nothing  '初始的层号清单,数组，用于处理更新过程中对存在的层的处理

    ''' <summary>
    ''' InitializeComponent must run first so the WithEvents columns exist before anything touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on explicit disposal, and only if a container was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on every path, including finalizer calls.
        MyBase.Dispose(disposing)
    End Sub
End Class
