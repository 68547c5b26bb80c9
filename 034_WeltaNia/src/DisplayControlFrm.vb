''' <summary>
''' Dialog for choosing how ChaKanForm displays its results, with the settings kept in ChaKanForm's
''' shared flags rather than in this form. Load copies those flags into the check boxes and radio
''' buttons, and OK writes them back and then refreshes the result form held in s_resultFrm.
''' InitForm hands out one shared instance, which FormClosing drops so the next call builds a fresh
''' one.
''' </summary>
Public Class DisplayControlFrm

    Public Shared s_resultFrm As ChaKanForm

    Public Shared s_controlFrm As DisplayControlFrm


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Shared Function InitForm() As DisplayControlFrm

        ' FormClosing sets s_controlFrm back to Nothing, so after the dialog has closed this
        ' creates a new instance instead of returning the closed one.
        If s_controlFrm Is Nothing Then
            s_controlFrm = New DisplayControlFrm()
        End If

        Return s_controlFrm

    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ChaKanForm.s_isUnitTransform = chkUnitTransform.Checked
        ChaKanForm.s_isShowCharacter = chkShowCharacter.Checked
        ChaKanForm.s_isShowNegative = chkShowNegative.Checked
        ChaKanForm.s_isShowZero = chkShowZero.Checked
        ChaKanForm.s_isUnionGirderFormula = chkUnionGirderFormula.Checked
        ChaKanForm.s_isTopmost = chkTopMost.Checked

        ' Only the after-arrangement button decides the flag; any other state, including neither
        ' button checked, stores False.
        If rbtnAfterArrangement.Checked Then
            ChaKanForm.s_isAfterArrangement = True
        Else
            ChaKanForm.s_isAfterArrangement = False
        End If


        ' Close runs FormClosing, which clears s_controlFrm but leaves the shared s_resultFrm
        ' alone, so the refresh below still reaches the result form.
        DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()

        If s_resultFrm IsNot Nothing Then
            ' TopMost is set directly because changing the shared flag alone does not alter a
            ' window that is already open.
            s_resultFrm.TopMost = chkTopMost.Checked
            s_resultFrm.InitData()
            s_resultFrm.RepaintData()
        End If

    End Sub

    Private Sub DisplayControlFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        chkUnitTransform.Checked = ChaKanForm.s_isUnitTransform
        chkShowCharacter.Checked = ChaKanForm.s_isShowCharacter
        chkShowNegative.Checked = ChaKanForm.s_isShowNegative
        chkShowZero.Checked = ChaKanForm.s_isShowZero
        chkUnionGirderFormula.Checked = ChaKanForm.s_isUnionGirderFormula
        chkTopMost.Checked = ChaKanForm.s_isTopmost

        If ChaKanForm.s_isAfterArrangement Then
            rbtnAfterArrangement.Checked = True
            rbtnFormerArrangemetn.Checked = False
        Else
            rbtnFormerArrangemetn.Checked = True
            rbtnAfterArrangement.Checked = False
        End If

    End Sub


    Private Sub DisplayControlFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        s_controlFrm = Nothing
    End Sub


End Class
