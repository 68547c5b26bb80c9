' 关于 (MainForm's mnAbout): the program's about box, written from its caller; it shows the title, version,
' copyright, company and description of the assembly (My.Application.Info).
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelProductName As New System.Windows.Forms.Label
    Friend WithEvents LabelVersion As New System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As New System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As New System.Windows.Forms.Label
    Friend WithEvents TextBoxDescription As New System.Windows.Forms.TextBox
    Friend WithEvents OKButton As New System.Windows.Forms.Button

    Public Sub New()
        Dim y As Integer = 12
        For Each lbl As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LabelProductName, LabelVersion, LabelCopyright, LabelCompanyName}
            lbl.SetBounds(12, y, 360, 20)
            y += 26
        Next
        TextBoxDescription.Multiline = True
        TextBoxDescription.ReadOnly = True
        TextBoxDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        TextBoxDescription.SetBounds(12, y, 360, 90)
        OKButton.Text = "确定"
        OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        OKButton.SetBounds(297, y + 100, 75, 23)
        Me.AcceptButton = OKButton
        Me.CancelButton = OKButton
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New Size(384, y + 135)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {LabelProductName, LabelVersion, LabelCopyright, LabelCompanyName, TextBoxDescription, OKButton})
    End Sub

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ApplicationTitle As String
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("关于 {0}", ApplicationTitle)
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("版本 {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub
End Class
