' Designer-generated main window part: declares two menu items and form-level fields for layer, 3D
' layer, CAD layer and project parameter objects, shared by this partial class's other parts.
Imports CadLib
Imports System.ComponentModel
Imports System.Threading
Imports System.Threading.Thread
Imports ComponentLib
Imports ComponentProper
Imports CadLib.CadCore
Imports Func.ArearCopyFunc
Imports SqlDB
Imports System.Data.SqlClient
Imports CPT3D
Imports Func.mDataInput
Imports SolvoTixLib
Imports Func
Imports Func.ReCalcFunc
Imports System.Data.SqlServerCe

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets other parts of this partial class attach handlers with Handles clauses.
    ''' </summary>
    Friend WithEvents MenuItemMoveUP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemMoveDown As System.Windows.Forms.ToolStripMenuItem

#Region "主窗体变量定义"
    Public LayerObj As LayerClass
    Private Layer3DObj1 As CPT3D.Layer3DClass1
    Private LayerCAD As LayerCADClass
    ''' <summary>
    ''' Dim at class level makes this field Private.
    ''' </summary>
    Dim Prjclass As PrjParamClass
    ''' <summary>
    ''' Starts at zero until assigned.
    ''' </summary>
    Private EditFno As Integer
#End Region

End Class
