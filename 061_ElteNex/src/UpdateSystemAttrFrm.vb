' A dialog for picking an attribute name and a new value for it, with the choices set by the
' category given to the constructor. Load fills the name list for that category and selects its
' first name. Each change of name rebuilds the value list through SelectValueItem. OK copies both
' combo texts into SelectText and SelectValue and closes with DialogResult.OK, so the caller
' should read them only after that result.
Imports RaldaZa.AzBase3D

Public Class UpdateSystemAttrFrm
    ''' <summary>
    ''' Stays empty unless OK is clicked, so a cancelled dialog leaves it as String.Empty.
    ''' </summary>
    Property SelectText As String = String.Empty
    Property SelectValue As String = String.Empty
    ''' <summary>
    ''' Set once in the constructor and read only during Load to choose which names to offer.
    ''' </summary>
    Private _SpecialityCategory As AzSpecialityCategory = Nothing
    Public Sub New(ByVal typeName As AzSpecialityCategory)
        InitializeComponent()
        _SpecialityCategory = typeName
    End Sub

    Private Sub UpdateConnectFrm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Categories other than 通风空调 and 电气工程 add no names, so the dialog opens with both lists
        ' empty.
        Select Case _SpecialityCategory
            Case AzSpecialityCategory.通风空调
                cmbEditName.Properties.Items.Add("所属系统")
                cmbEditName.Properties.Items.Add("系统分类")
                cmbEditName.SelectedIndex = 0
                ' Fills the value list for the name selected at index 0, so the two lists agree
                ' when the dialog opens.
                SelectValueItem("所属系统")

            Case AzSpecialityCategory.电气工程
                cmbEditName.Properties.Items.Add("路径管理器")
                cmbEditName.Properties.Items.Add("连接件名称")
                cmbEditName.Properties.Items.Add("所属链路")
                cmbEditName.Properties.Items.Add("ID")
                cmbEditName.SelectedIndex = 0
                SelectValueItem("路径管理器")
        End Select
        cmbEditUpdateValue.SelectedIndex = 0
    End Sub

    Private Sub sbtnOk_Click(sender As Object, e As EventArgs) Handles sbtnOk.Click
        ' Text is read rather than the selected item, so under the Standard style a value the user
        ' typed is returned as well.
        SelectValue = cmbEditUpdateValue.Text
        SelectText = cmbEditName.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub SelectValueItem(ByVal txt As String)
        cmbEditUpdateValue.Properties.Items.Clear()
        ' Restores the editable style on every rebuild. Without this, the read-only style set for
        ' "所属链路" or "ID" would stay on after switching to another name.
        cmbEditUpdateValue.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Select Case txt
            Case "系统分类"
                cmbEditUpdateValue.Properties.Items.Add("电")
                cmbEditUpdateValue.Properties.Items.Add("消火栓")
                cmbEditUpdateValue.Properties.Items.Add("喷淋")
                cmbEditUpdateValue.Properties.Items.Add("空调新风系统")
                cmbEditUpdateValue.Properties.Items.Add("空调冷热水系统")
                cmbEditUpdateValue.Properties.Items.Add("空调冷却水系统")
                cmbEditUpdateValue.Properties.Items.Add("通风系统")
                cmbEditUpdateValue.Properties.Items.Add("选项8")
                cmbEditUpdateValue.Properties.Items.Add("选项9")
            Case "所属系统"
                cmbEditUpdateValue.Properties.Items.Add("C01电线")
                cmbEditUpdateValue.Properties.Items.Add("F1.1消火栓系统")
                cmbEditUpdateValue.Properties.Items.Add("P住宅生活给水系统")
                cmbEditUpdateValue.Properties.Items.Add("P-住宅中水回用给水系统")
                cmbEditUpdateValue.Properties.Items.Add("P-商业生活给水系统")
                cmbEditUpdateValue.Properties.Items.Add("P-商业自灌压吸水")
                cmbEditUpdateValue.Properties.Items.Add("P消防加压给水系统")
            Case "路径管理器"
                cmbEditUpdateValue.Properties.Items.Add("2DN40喷淋水管")
                cmbEditUpdateValue.Properties.Items.Add("2DN40喷淋水管")
                cmbEditUpdateValue.Properties.Items.Add("2DN40喷淋水管")
                cmbEditUpdateValue.Properties.Items.Add("2DN40喷淋水管")
                cmbEditUpdateValue.Properties.Items.Add("2DN40喷淋水管")
                cmbEditUpdateValue.Properties.Items.Add("选项6")
                cmbEditUpdateValue.Properties.Items.Add("选项7")
                cmbEditUpdateValue.Properties.Items.Add("选项8")
                cmbEditUpdateValue.Properties.Items.Add("选项9")
            Case "连接件名称"
                cmbEditUpdateValue.Properties.Items.Add("选项1")
                cmbEditUpdateValue.Properties.Items.Add("选项2")
                cmbEditUpdateValue.Properties.Items.Add("选项3")
                cmbEditUpdateValue.Properties.Items.Add("选项4")
                cmbEditUpdateValue.Properties.Items.Add("选项5")
            ' These two names share one list and lock the text editor, so the user can only pick
            ' CL-12 or CL-13.
            Case "所属链路", "ID"
                cmbEditUpdateValue.Properties.Items.Add("CL-12")
                cmbEditUpdateValue.Properties.Items.Add("CL-13")
                cmbEditUpdateValue.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        End Select
        ' Every listed case adds at least two items, so index 0 gives the value box a default
        ' text.
        cmbEditUpdateValue.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Switching names discards any earlier value choice, because the list is rebuilt and reset to
    ''' its first item.
    ''' </summary>
    Private Sub cmbEditName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEditName.SelectedIndexChanged
        SelectValueItem(cmbEditName.Text)
    End Sub
End Class
