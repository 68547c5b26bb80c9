' Dialog that edits two paste options stored on the project document reached through the given
' kind project. The constructor loads their current values into the check boxes, and only OK
' writes them back.
Imports System.Windows.Forms
Public Class PasteConditionForm
    Private ReadOnly kindProject As AzData.KindProjectBase
    Public Sub New(kindProject As AzData.KindProjectBase)
        Me.kindProject = kindProject
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With kindProject.SingleProject.ProjectDocument
            Me.chkPasteWithGraph.Checked = .PasteToGraph
            Me.chkPasteWithSystem.Checked = .PasteWithSystem
        End With
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Cancel skips this write, so check box changes are discarded.
        With kindProject.SingleProject.ProjectDocument
            .PasteToGraph = Me.chkPasteWithGraph.Checked
            .PasteWithSystem = Me.chkPasteWithSystem.Checked
        End With

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
