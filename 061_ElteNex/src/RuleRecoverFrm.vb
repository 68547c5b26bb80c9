''' <summary>
''' Dialog whose OK button passes rbtnProje's checked state to the owning BillQuotaEditorFrm's
''' RecverData, then closes; Cancel only closes.
''' </summary>
Public Class RuleRecoverFrm

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim frm As BillQuotaEditorFrm = Me.Owner
        frm.RecverData(rbtnProje.Checked)
        Me.Close()
    End Sub

    Private Sub btnCanle_Click(sender As Object, e As EventArgs) Handles btnCanle.Click
        Me.Close()
    End Sub
End Class
