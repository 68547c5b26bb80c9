''' <summary>
''' Dialog that edits two static display flags on StageComputeResultFrm: m_isSwl, set before
''' showing, selects the Swl or the Qdde pair. Load copies the chosen pair into the check boxes, and
''' OK writes them back.
''' </summary>
Public Class RationCatagoryFilterSettingFrm
    Public m_isSwl As Boolean
    '°´Å¥¡°È·¶¨¡±
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.m_isSwl Then
            StageComputeResultFrm.s_isShowSwlSPT = Me.chkBoxSPT.Checked
            StageComputeResultFrm.s_isShowSwlBCP = Me.chkBoxBCP.Checked
        Else
            StageComputeResultFrm.s_isShowQddeSPT = Me.chkBoxSPT.Checked
            StageComputeResultFrm.s_isShowQddeBCP = Me.chkBoxBCP.Checked
        End If
        ' Closing any other way skips the write-back, so the flags keep their previous values.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    '´°Ìå¼ÓÔØ
    Private Sub RationCatagoryFilterSettingFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.m_isSwl Then
            Me.chkBoxSPT.Checked = StageComputeResultFrm.s_isShowSwlSPT
            Me.chkBoxBCP.Checked = StageComputeResultFrm.s_isShowSwlBCP
        Else
            Me.chkBoxSPT.Checked = StageComputeResultFrm.s_isShowQddeSPT
            Me.chkBoxBCP.Checked = StageComputeResultFrm.s_isShowQddeBCP
        End If
    End Sub
End Class
