' The diameter-group editor that SelectionCriteriaForm opens (编辑 of a rule row), missing from the tree: written
' from its caller, which hands it the row's pipe groups and, on OK, reads the edited list back from
' GridControl1.DataSource.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

Public Class RulesSettingForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents GridControl1 As GridControl
    Friend WithEvents GridView1 As GridView
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(groupList As List(Of PipeGroup))
        GridControl1 = New GridControl With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 220}
        GridView1 = New GridView(GridControl1)
        GridControl1.MainView = GridView1
        btnOk = New System.Windows.Forms.Button With {.Text = "确定", .DialogResult = System.Windows.Forms.DialogResult.OK, .Location = New System.Drawing.Point(170, 230)}
        btnCancel = New System.Windows.Forms.Button With {.Text = "取消", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Location = New System.Drawing.Point(255, 230)}
        Controls.Add(GridControl1)
        Controls.Add(btnOk)
        Controls.Add(btnCancel)
        AcceptButton = btnOk
        CancelButton = btnCancel
        Text = "管径分组"
        ClientSize = New System.Drawing.Size(340, 262)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        GridControl1.DataSource = New List(Of PipeGroup)(groupList)
    End Sub
End Class
