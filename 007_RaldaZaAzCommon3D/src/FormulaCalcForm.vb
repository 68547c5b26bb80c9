' Dialog that collects a calculation formula containing a "?" placeholder, plus whether it is a
' graphic formula. The Formula setter throws on any non-empty text without "?". The OK handler
' assigns the typed text, shows any rejection as a warning, records the radio state, and closes
' with OK only for a usable formula. Typing is adjusted on the fly so brackets come in pairs and
' full-width symbols become ASCII.
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions
Public Class FormulaCalcForm
    '公式
    Public Property IsGraphicFormula As Boolean
    Private _formula As String
    Public Property Formula As String
        Get
            Return _formula
        End Get
        Set(value As String)
            ' Null or empty text is stored as is; other text must contain a literal "?" (escaped
            ' because "?" is a regex quantifier), so "?*2" is accepted and "3*2" throws.
            If Not String.IsNullOrEmpty(value) AndAlso Not Regex.IsMatch(value, "\?") Then
                Throw New Exception("计算式必须包含原始计算式，请在合适的位置输入问号!")
            Else
                _formula = value
            End If

        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            Me.Formula = txtFormula.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        If Me.riBtnGraphicFormula.Checked Then
            Me.IsGraphicFormula = True
        Else
            Me.IsGraphicFormula = False
        End If
        
        ' An empty formula or a lone "?" leaves the dialog open; "?+1" closes it with OK.
        If Not String.IsNullOrEmpty(Formula) AndAlso Formula <> "?" Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub riBtnGraphicFormula_CheckedChanged(sender As Object, e As EventArgs) Handles riBtnGraphicFormula.CheckedChanged
        If Me.riBtnGraphicFormula.Checked Then
            ' The tip text follows the radio button's state.
            Me.lblTip.Text = "提示:须输入?表示图形计算式"
        Else
            Me.lblTip.Text = "提示:须输入?表示图形和手动添加的计算式"
        End If
    End Sub

    Private Sub txtFormula_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFormula.KeyPress
        Dim textEdit As TextEdit = CType(sender, TextEdit)
        Select Case e.KeyChar
            ' Replaces any selection with the bracket pair, steps the caret back between them and
            ' swallows the key; full-width "（" also yields ASCII "()".
            Case "("c, "（"c
                textEdit.SelectedText = "()"
                textEdit.SelectionStart -= 1
                e.Handled = True
            Case "["c
                textEdit.SelectedText = "[]"
                textEdit.SelectionStart -= 1
                e.Handled = True
            Case "【"c
                textEdit.SelectedText = "【】"
                textEdit.SelectionStart -= 1
                e.Handled = True
            Case "）"c
                ' The full-width closing parenthesis is typed as ASCII ")".
                e.KeyChar = ")"c
                Return
            Case "？"c
                ' Converted to ASCII so the "?" check in the Formula setter finds it.
                textEdit.SelectedText = "?"
                e.Handled = True
                Return
            Case " "c
                ' Spaces are never typed, and any selected text is deleted.
                textEdit.SelectedText = ""
                e.Handled = True
                Return
            Case Else
        End Select
    End Sub
End Class
