' Edits a SupportConfig in a dialog. Load copies its distances, height mode and link model into
' the controls, and OK parses them back into the same object and returns DialogResult.OK. The five
' numeric boxes share one KeyPress filter that allows only digits and backspace, and one
' Validating handler that keeps focus in a box whose text is not an Integer, so the parses on OK
' depend on those checks.
Imports Autodesk.Revit.DB
Imports FuncIxreVik

Public Class MEPCurveSupportConfigFrom
    Private _config As SupportConfig
    ''' <summary>
    ''' The form keeps a reference to the caller's object, so changes made on OK reach the caller
    ''' without copying back.
    ''' </summary>
    Public Sub New(ByVal config As SupportConfig)
        InitializeComponent()
        Me._config = config
    End Sub
    Private Sub MEPCurveSupportConfigFrom_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtSplitDistance.Text = _config.SplitDistance
        txtHorizontalDistance.Text = _config.HorizontalDistance
        txtVerticalDistance.Text = _config.VerticalDistance
        txtPercentHeight.Text = _config.PercentHeight
        txtRealHeight.Text = _config.RealHeight
        If _config.IsUseRealHeight Then
            rdoPercent.Checked = False
            rdoReal.Checked = True
        Else
            rdoPercent.Checked = True
            rdoReal.Checked = False
        End If
        Dim collector As New FilteredElementCollector(PubModule.doc)
        collector.OfClass(GetType(RevitLinkInstance))
        ' Only links with a loaded document are listed; links where GetLinkDocument returns
        ' Nothing are skipped.
        For Each element As RevitLinkInstance In collector
            If element.GetLinkDocument Is Nothing Then
                Continue For
            End If
            Dim strTemp As String = element.Name
            txtFiter.Properties.Items.Add(strTemp)
        Next
        ' With no saved link, the first listed link name becomes the default. It is written into
        ' the config even if the dialog is later cancelled.
        If _config.LinkModel Is Nothing Then
            _config.LinkModel = txtFiter.Properties.Items.Item(0)
        End If
        txtFiter.Text = _config.LinkModel
    End Sub

    Private Sub txtSplitDistance_TextChanged(sender As Object, e As EventArgs) Handles txtSplitDistance.TextChanged

    End Sub

    Private Sub txtSplitDistance_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSplitDistance.Validating, txtHorizontalDistance.Validating, txtVerticalDistance.Validating, txtPercentHeight.Validating, txtRealHeight.Validating
        ' Empty text also fails TryParse, so a cleared box cannot be left.
        If Not IsNumber(CType(sender, TextBox).Text) Then
            e.Cancel = True
            MsgBox("输入格式错误，仅支持整数值")
        End If

    End Sub
    Private Function IsNumber(ByVal str As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(str, value)
    End Function
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        _config.SplitDistance = Integer.Parse(txtSplitDistance.Text)
        _config.HorizontalDistance = Integer.Parse(txtHorizontalDistance.Text)
        _config.VerticalDistance = Integer.Parse(txtVerticalDistance.Text)
        _config.PercentHeight = Integer.Parse(txtPercentHeight.Text)
        _config.RealHeight = Integer.Parse(txtRealHeight.Text)
        If rdoPercent.Checked Then
            _config.IsUseRealHeight = False
        Else
            _config.IsUseRealHeight = True
        End If
        _config.LinkModel = txtFiter.Text
        ' Setting DialogResult on a modal form closes it.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub number_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSplitDistance.KeyPress, txtHorizontalDistance.KeyPress, txtRealHeight.KeyPress, txtPercentHeight.KeyPress, txtVerticalDistance.KeyPress
        ' Backspace is let through so digits can be deleted. A minus sign is blocked, so negative
        ' values cannot be typed.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> CChar(ChrW(Keys.Back)) Then
            e.Handled = True
        End If
    End Sub

End Class
