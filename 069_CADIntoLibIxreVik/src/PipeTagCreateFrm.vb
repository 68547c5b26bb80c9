' Builds a Revit external-event handler when the form loads, giving it a reference back to the
' form. A button click raises that event, but only once at least one of the five tag parameter
' checkboxes is ticked.
Imports Autodesk.Revit.UI

Public Class PipeTagCreateFrm
    Dim m_externalEvent As ExternalEvent = Nothing
    Private m_CommandEvent As NewCommandEventCreateTag
    Private Sub PipeTagCreateFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_CommandEvent = New NewCommandEventCreateTag
        m_CommandEvent.frm = Me
        m_externalEvent = ExternalEvent.Create(m_CommandEvent)
    End Sub

    Private Sub btn_PickboxTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PickboxTag.Click
        If Not cb_PipeSysType.Checked And Not cb_PipeSize.Checked And Not cb_PipeLevel.Checked And Not cb_VerPipeSize.Checked And Not cb_VerPipeSysType.Checked Then
            MsgBox("未选择标注参数，请选择标注参数！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' Raise only queues the handler; Revit runs it later, when it can accept API calls.
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
    End Sub
End Class
