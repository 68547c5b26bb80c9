''' <summary>
''' Modal dialog for editing a rebar description and an optional additional-bar specification with
''' its spacing. The caller sets fidsLen and fjLen, calls init with the current texts, and then
''' shows the form. Load fills the combo boxes and enables only the sections whose length field is
''' above zero. OKBtn_Click validates those sections and leaves the results in newValue, newValue1
''' and len for the caller to read after DialogResult.OK.
''' </summary>
Public Class InfoModifyForm

    ''' <summary>
    ''' Only zero versus positive matters: zero disables the section in Load and skips its checks on
    ''' OK.
    ''' </summary>
    Public fidsLen As Integer = 0
    Public fjLen As Integer = 0

    Public newValue As String = ""
    Public newValue1 As String = ""
    Public len As Double = 0

    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        If fidsLen > 0 Then
            ' Normalises the input by uppercasing it, turning Φ into D and removing spaces, so "Φ
            ' 12" becomes "D12".
            Me.newValue = Me.GjTextBox.Text.ToUpper.Replace("Φ", "D").Replace(" ", "")
            If Me.newValue.Length = 0 Then
                MsgBox("描述不能为空！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If

            Dim t1 As String = "钢筋规格"
            Dim regx As String = "gj_input_key"
            Dim err As String = ""
            ' When Verify returns False, the message placed in err is shown and the dialog stays
            ' open.
            If Not RegexLib.RegexClass.Verify(regx, Me.newValue, err) Then
                MsgBox(err, MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
        End If

        If fjLen > 0 Then
            Dim fj As String = Me.FjTextBox.Text.ToUpper.Replace("Φ", "D").Replace(" ", "")
            Dim fbj As String = Me.FbjTextBox.Text.ToUpper.Replace("Φ", "D").Replace(" ", "")
            Dim fjbj As String = Me.TextBox4.Text.Replace(" ", "")
            If fj.Length = 0 Then
                MsgBox("附加筋不能为空！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            If fjbj.Length = 0 Then
                MsgBox("附加筋布筋间距不能为空！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If

            Dim t1 As String = "钢筋规格"
            Dim regx As String = "gj_input_key"
            Dim err As String = ""
            If Not RegexLib.RegexClass.Verify(regx, fj, err) Then
                MsgBox("附加筋," & err, MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' The bottom bar is optional and is validated only when text was entered.
            If fbj.Length > 0 Then
                If Not RegexLib.RegexClass.Verify(regx, fbj, err) Then
                    MsgBox("附加筋(底)," & err, MsgBoxStyle.Information, "提示")
                    Exit Sub
                End If
            End If

            ' Accepts only positive whole numbers: "150" passes, while "0" and "12.5" fail (CDbl
            ' gives 12.5, CInt gives 12).
            If Not (IsNumeric(fjbj) AndAlso CDbl(fjbj) > 0) OrElse CDbl(fjbj) <> CInt(fjbj) Then
                MsgBox("附加筋布筋间距请输入正整数", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Me.newValue1 = fj
            ' With a bottom bar, newValue1 becomes, for example, "D12,D10,只"; otherwise it holds
            ' only the additional bar.
            If fbj.Length > 0 Then
                Me.newValue1 &= "," & fbj & ",只"
            End If
            Me.len = CDbl(fjbj)
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub InfoModifyForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' If nothing is loaded, a fixed two-item list fills all three combo boxes instead.
        Dim fids() As String = RebarEngine.SqlRebarData.Load_pub_gj_input("gj_input_key")
        If fids Is Nothing OrElse fids.Length = 0 Then
            fids = {"四级钢", "Ⅳ级钢"}
        End If
        For Each item In fids
            Me.GjTextBox.Items.Add(item)
            Me.FjTextBox.Items.Add(item)
            Me.FbjTextBox.Items.Add(item)
        Next

        If Me.fidsLen = 0 Then
            Me.MjOrDjBox.Enabled = False
        Else
            ' init must run before the form loads, because these lookups read xxCol.
            Me.GjTextBox.Text = xxCol("gj1")
        End If

        If Me.fjLen = 0 Then
            Me.FjBox.Enabled = False
        Else
            Me.FjTextBox.Text = xxCol("fj1")
            Me.FbjTextBox.Text = xxCol("fj2")
            Me.TextBox4.Text = xxCol("len")
        End If

    End Sub

    Private xxCol As Collection = Nothing

    Public Sub init(gjxx As String, fj As String, fbj As String, len As String)
        xxCol = New Collection
        xxCol.Add(gjxx, "gj1")
        xxCol.Add(fj, "fj1")
        xxCol.Add(fbj, "fj2")
        xxCol.Add(len, "len")
    End Sub

End Class
