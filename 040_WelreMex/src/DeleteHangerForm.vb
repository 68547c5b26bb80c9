' The delete-hanger window that DeleteHanger opens, missing from the tree: written from its callers (DeleteHanger,
' DeleteHangerEventHandler). Two buttons choose the mode (the hangers themselves, or the hangers on picked pipelines)
' and raise the handler's event; the picking and deleting are the handler's.
Imports Autodesk.Revit.UI

Public Class DeleteHangerForm
    Inherits System.Windows.Forms.Form

    Public m_Handler As DeleteHangerEventHandler
    Public m_ExEvent As ExternalEvent

    Friend WithEvents btnHanger As System.Windows.Forms.Button
    Friend WithEvents btnPipeline As System.Windows.Forms.Button

    Public Sub New()
        btnHanger = New System.Windows.Forms.Button With {.Text = "删除支吊架", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(110, 28)}
        btnPipeline = New System.Windows.Forms.Button With {.Text = "删除管线支吊架", .Location = New System.Drawing.Point(132, 12), .Size = New System.Drawing.Size(110, 28)}
        Controls.Add(btnHanger)
        Controls.Add(btnPipeline)
        Text = "删除支吊架"
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        ClientSize = New System.Drawing.Size(254, 52)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub

    Private Sub btnHanger_Click(sender As Object, e As EventArgs) Handles btnHanger.Click
        m_Handler.NewDeleteHangerMode = DeleteHangerMode.Hanger
        m_ExEvent.Raise()
    End Sub

    Private Sub btnPipeline_Click(sender As Object, e As EventArgs) Handles btnPipeline.Click
        m_Handler.NewDeleteHangerMode = DeleteHangerMode.Pipeline
        m_ExEvent.Raise()
    End Sub
End Class
