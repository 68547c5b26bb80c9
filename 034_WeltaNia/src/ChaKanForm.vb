Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.AzEnumType
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declarations in this class are maintained by the Windows Forms designer and may be rewritten
    ''' when the layout is saved, so control changes belong in the designer. Components placed in
    ''' this container are disposed together with it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents rbtnDERule As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnQDRule As System.Windows.Forms.RadioButton
    Friend WithEvents ssSwlmx As System.Windows.Forms.StatusStrip
    Friend WithEvents tlStatusSwlmx As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TreeListColumn69 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn70 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn71 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn72 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn73 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn74 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn75 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvSwlmx As System.Windows.Forms.TreeView
    Friend WithEvents TabZong As System.Windows.Forms.TabControl
    Friend WithEvents btnReportExamine As System.Windows.Forms.Button

    ''' <summary>
    ''' Starts at 0, so 0 is the value any check sees before a mode is assigned.
    ''' </summary>
    Private mode As Integer





    ''' <summary>
    ''' This field is WithEvents, so assigning a new ZBForm moves any Handles-clause handlers off
    ''' the previous instance and onto the new one. Assigning Nothing leaves them attached to
    ''' nothing, and events from a form held elsewhere are then not received here.
    ''' </summary>
    Friend WithEvents Setzbtypeform As ZBForm

    ''' <summary>
    ''' These are two separate references of the same GjView type. Assigning or clearing one does
    ''' not affect the other.
    ''' </summary>
    Dim gjviewObj As ReportCommonLib.GjView
    Dim zdyviewObj As ReportCommonLib.GjView
    ''' <summary>
    ''' This is Nothing until assigned. A Dictionary can also store Nothing as a value, so both the
    ''' dictionary and each List it returns need checking before iterating.
    ''' </summary>
    Dim m_dicUnMatchedQD As Dictionary(Of String, List(Of ReportCommonLib.DataResluts))
    Dim m_dicUnMatchedDE As Dictionary(Of String, List(Of ReportCommonLib.DataResluts))
    Dim m_dicCharacter As Dictionary(Of String, ArrayList)
    Dim m_dicCountItem As Dictionary(Of String, ArrayList)
    Dim m_isSelectedFilterCondition As Boolean

    '构件3D属性
    Dim _azXmlConfig3DObj As RaldaZa.Az3D.Base.AzXmlConfig3D
    '构件管理
    Dim mProjectDocumentManager As RaldaZa.Az3D.Base.AzData.ProjectDocument3D
    ''' <summary>
    ''' This public auto-property has no initialiser, so it is Nothing until a caller sets it.
    ''' Readers have to handle that case.
    ''' </summary>
    Public Property BillQuotaRulseDic As Dictionary(Of String, RaldaZa.Az3D.Base.BillQuotaRules)
    '是否显示自定义汇总表


End Class
