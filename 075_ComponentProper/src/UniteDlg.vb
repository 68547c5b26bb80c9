' Shows the unit text a caller puts in dw and offers its alternatives in a drop-down. The caller
' must set dw before the form loads. On load the label gets the raw text and LoadCombo splits it
' into entries. Each selection is copied straight into ListEidt.dw, so the choice takes effect
' even if the dialog is later cancelled.
Imports ComponentLib
Public Class UniteDlg
    Public qdid As Integer
    Public dw As String = ""
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' ds is cleared first, so the caller never receives a DataSet left over from an earlier call.
    ''' </summary>
    Private Sub GetSys_qdkReCord(ByVal qdid As Integer, ByRef ds As DataSet)
        ds = Nothing

        Dim sql As String = Nothing
        sql = "select * from sys_qdk where qd_id=?"

        ' Clearing first keeps parameters from an earlier query from binding to this statement's
        ' single positional placeholder.
        PubModule.g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sql, ds, "")

    End Sub

    Private Function GetqdDW() As String
        Dim ds As DataSet = Nothing
        GetSys_qdkReCord(Me.qdid, ds)
        ' Assumes the query returned at least one row for qdid.
        Return ds.Tables(0).Rows(0)("dw")

    End Function
    Private Function GetdeDW() As String
        Dim ds As DataSet = Nothing
        GetSys_qdkReCord(Me.qdid, ds)
        Return ds.Tables(0).Rows(0)("de_dw")

    End Function

    Private Sub SetLabDw(ByVal dw As String)
        Me.LabDW.Text = dw
    End Sub

    ''' <summary>
    ''' A slash takes precedence over the other separators: "a/b" gives a and b. "m(kg、t)" gives m,
    ''' then each item inside the parentheses. "a、b" splits on the ideographic comma. Any other
    ''' text, even an empty string, becomes a single entry, so index 0 always exists.
    ''' </summary>
    Private Sub LoadCombo(ByVal dw As String)
        Dim a() As String = Nothing
        Dim dw1 As String
        Dim dw2 As String
        Dim dw_sz() As String
        Dim i As Integer
        Dim j As Integer
        If dw.Contains("/") Then
            a = dw.Split("/"c)
        ElseIf dw.Contains("、") Or dw.Contains("(") Then
            If dw.Contains("(") Then
                dw1 = dw.Substring(0, dw.IndexOf("("))
                ' For "m(kg、t)", "(" is at 1 and ")" is at 6, so this takes Substring(2, 4), which
                ' is "kg、t".
                dw2 = dw.Substring(dw.IndexOf("("c) + 1, dw.IndexOf(")"c) - dw.IndexOf("("c) - 1)
                dw_sz = dw2.Split("、"c)
                ' ReDim a(n) creates n+1 slots, and slot 0 holds the text before the parenthesis.
                ReDim a(dw_sz.Length)
                a(0) = dw1
                For j = 1 To a.Length - 1
                    a(j) = dw_sz(j - 1)
                Next
            Else
                a = dw.Split("、"c)
            End If
        Else
            a = New String() {dw}
        End If

        Me.ComboDW.Items.Clear()
        For i = 0 To a.Length - 1
            Me.ComboDW.Items.Add(a(i))
        Next
        ' Setting index 0 raises SelectedIndexChanged, so ListEidt.dw receives the first entry
        ' without any user action.
        Me.ComboDW.SelectedIndex = 0
    End Sub

    Private Sub ComboDW_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDW.SelectedIndexChanged
        ListEidt.dw = ComboDW.Text
    End Sub

    Private Sub UniteDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetLabDw(Me.dw)
        LoadCombo(Me.dw)
    End Sub
End Class
