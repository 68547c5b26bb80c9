''' <summary>
''' Unit choice for a library bill or quota whose unit lists several: "m3|m2" gives m3 and m2; without "|", "m/t"
''' gives m and t, "m3、m2" gives m3 and m2, and "m3(m2、t)" gives m3, m2 and t. OK leaves the choice in
''' ZdytemplateFrm.Unite_dw, which the caller reads after the dialog closes.
''' </summary>
Public Class UniteDlg
    ''' <summary>The library id of the bill or quota whose unit is chosen.</summary>
    Public qdid As Integer
    ''' <summary>The unit text as the library holds it.</summary>
    Public dw As String = ""

    Private Sub UniteDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabDW.Text = dw
        ComboDW.Items.Clear()
        ComboDW.Items.AddRange(SplitUnits(dw))
        If ComboDW.Items.Count > 0 Then ComboDW.SelectedIndex = 0
    End Sub

    Public Shared Function SplitUnits(ByVal dw As String) As String()
        If dw.Contains("|") Then Return dw.Split("|"c)
        If dw.Contains("/") Then Return dw.Split("/"c)
        If dw.Contains("(") AndAlso dw.Contains(")") Then
            Dim inner As String = dw.Substring(dw.IndexOf("("c) + 1, dw.IndexOf(")"c) - dw.IndexOf("("c) - 1)
            Return New String() {dw.Substring(0, dw.IndexOf("("c))}.Concat(inner.Split("、"c)).ToArray()
        End If
        Return dw.Split("、"c)
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ZdytemplateFrm.Unite_dw = ComboDW.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
