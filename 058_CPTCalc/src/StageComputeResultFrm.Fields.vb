' Holds the state of a Windows Forms form whose class is split across partial files. Shared
' dictionaries, collections and display flags exist once per application domain and are seen by
' every instance. Per-instance lists, Microsoft.VisualBasic.Collection result holders and boolean
' flags are created fresh with each form. The constructor only runs InitializeComponent, and
' Dispose releases the component container before the base form cleans up.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports TJReportData
Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared dictionaries outlive any single form, so entries added by one instance are still
    ''' there for the next until cleared. Their string keys compare case-sensitively, and Add with
    ''' an existing key throws.
    ''' </summary>
    Public Shared s_dicZdyStageName As New Dictionary(Of String, Boolean)
    Public Shared s_dicQddeStageName As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Each value is a 1-based Microsoft.VisualBasic.Collection, whose string keys compare
    ''' case-insensitively.
    ''' </summary>
    Public Shared s_dicStageName As New Dictionary(Of String, Collection)
    Public Shared s_colFloorNum As New Collection 'key是楼层号,value是Collection(楼层ID,楼层名称)
    ' KEY 标高
    Public Shared s_dicFloorElemenetName As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean)))

    ''' <summary>
    ''' These shared flags start True, and the constructor does not reset them, so a change made
    ''' through one form carries over to forms opened later.
    ''' </summary>
    Public Shared s_isShow As Boolean = True
    Public Shared s_isShowSwlSPT As Boolean = True
    Public Shared s_isShowSwlBCP As Boolean = True

    Public Shared s_isShowQddeSPT As Boolean = True
    Public Shared s_isShowQddeBCP As Boolean = True

    Public m_isLoad As Boolean = True '负责计算完成后是否置窗体为前台
    Public m_abandonedCLLB As String = ""  '废弃柱临边
    Private m_isQDRule As Boolean = True

    ''' <summary>
    ''' This is separate from s_isShow; changing one does not affect the other.
    ''' </summary>
    Public Shared isShow As Boolean = True
    Public Shared floorCol As New Collection
    Public Shared gjNameCol As New Collection
    Private m_colStagenameKeyIsId As New Collection
    Private m_colSectionNameKeyIsClassname As New Collection
    Private IsNode As String = ""
    ''' <summary>
    ''' The Load flags start False and the First flags below start True; as instance fields, both
    ''' return to these defaults for every new form.
    ''' </summary>
    Private FbQdIsLoad As Boolean = False
    Private FbQdDeIsload As Boolean = False
    Private fbDeJJIsload As Boolean = False
    Private CsQdIsload As Boolean = False
    Private CsQdDeIsload As Boolean = False
    Private CsDeJJIsload As Boolean = False
    Private DORLETOR_FBQDIsLoad As Boolean = False
    Private DORLETOR_FBQdDeIsLoad As Boolean = False
    Private DORLETOR_CSQDIsload As Boolean = False
    Private DORLETOR_CSQdDeIsload As Boolean = False
    Private DORLETOR_FBDeIsload As Boolean = False
    Private DORLETOR_CSDeIsload As Boolean = False
    Private SWLGCL_FBQDIsLoad As Boolean = False

    Private isGjFirst As Boolean = True
    Private isFbQdFirst As Boolean = True
    Private isFbQdDEFirst As Boolean = True
    Private isFbDeFirst As Boolean = True
    Private isCSQdFirst As Boolean = True
    Private isCSQdDEFirst As Boolean = True
    Private isCSDeFirst As Boolean = True
    Private isZsFirst As Boolean = True
    Private isZdyZsFirst As Boolean = True
    Private isMCDFirst As Boolean = True
    Private zbFirst As Boolean = True


    Private isswlGJFirst As Boolean = True
    Private IsswlDORLETORFirst As Boolean = True

    Private zs_load As Boolean = False
    Private Mcd_load As Boolean = False


    ''' <summary>
    ''' A Visual Basic array bound is the upper index, so this holds six elements, 0 through 5.
    ''' </summary>
    Private itemIdx(5) As Integer
    Public gjQdDeList As New ArrayList
    Public gjqddeCol As New Collection
    Public gjswlCol As New Collection
    Public gjDeList As New ArrayList
    Public gjdeCol As New Collection
    Public fbQdList As New ArrayList
    Public fbQdDeList As New ArrayList
    Public fbDeList As New ArrayList
    Public csQdList As New ArrayList
    Public csQdDelist As New ArrayList
    Public csDeList As New ArrayList
    Public zslist As New ArrayList
    Public zscol As New Collection
    Public zdyZscol As New Collection
    Public zsswlCol As New Collection
    Public zsfjidCol As New Collection
    Public mcdList As New ArrayList
    ''' <summary>
    ''' A Collection is 1-based, and reading a missing key throws rather than returning Nothing.
    ''' </summary>
    Public qdkResultCol As New Microsoft.VisualBasic.Collection
    Public DekResultCol As New Microsoft.VisualBasic.Collection
    Public CsqdResultcol As New Microsoft.VisualBasic.Collection
    Public CsdeResultCol As New Microsoft.VisualBasic.Collection

    Public sgqdkResultCol As New Microsoft.VisualBasic.Collection
    Public sgDekResultCol As New Microsoft.VisualBasic.Collection
    Public sgCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public sgCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public swlResultCol As New Microsoft.VisualBasic.Collection
    Public swlQDResultCol As New Microsoft.VisualBasic.Collection
    Private jzmj As Double = 1
    Private m_dicStageRation As New Dictionary(Of String, Dictionary(Of String, Collection))
    Private m_dicStageRationZDY As New Dictionary(Of String, Dictionary(Of String, Collection))
    Private m_dicStageRationZDYQD As New Dictionary(Of String, Dictionary(Of String, Collection))

    Private m_resultRoundCount As Integer = 3

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' With Just My Code enabled, DebuggerNonUserCode makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures MyBase.Dispose still runs if components.Dispose throws.
        Try
            ' When disposing is False the call comes from finalization, where managed objects must
            ' not be touched; components can also be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
