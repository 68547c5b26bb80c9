' Edits one alignment setting, Param, which is held in a Shared field so it outlives the form and
' carries over to later instances. The value is one of three fixed words (居中, 靠左, 靠右) or a number
' typed into the combo box. The three buttons set the fixed words directly.
Imports System.Windows.Forms

Public Class AssistanForm

    Public Shared Param As String = "居中"

    Private Sub WallParamForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oRect As New Rectangle()
        ' Places the form in the bottom-right corner of the working area. For example, a right
        ' edge of 1920 and a width of 300 give Left 1620.
        oRect = SystemInformation.WorkingArea
        Me.Left = oRect.Right - Me.Size.Width
        Me.Top = oRect.Bottom - Me.Size.Height
        ComboParam.Text = Param
    End Sub

    ''' <summary>
    ''' Checks typed text when focus leaves. The three fixed words are stored as they are, numbers
    ''' are stored as typed, and anything else falls back to 居中. The box stays editable only for 靠左
    ''' or a number.
    ''' </summary>
    Private Sub ComboParam_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboParam.LostFocus
        If ComboParam.Text = "居中" Or ComboParam.Text = "靠左" Or ComboParam.Text = "靠右" Then
            Param = ComboParam.Text
            If ComboParam.Text = "靠右" Or ComboParam.Text = "居中" Then
                ComboParam.Enabled = False
            Else
                ComboParam.Enabled = True
            End If
        Else
            If Not IsNumeric(ComboParam.Text) Then
                Param = "居中"
                ComboParam.Enabled = False
            Else
                Param = ComboParam.Text
            End If
        End If
    End Sub

    Private Sub Btnleft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnleft.Click
        ComboParam.Text = "靠左"
        ComboParam.Enabled = True
        Param = ComboParam.Text
    End Sub

    Private Sub BtnMid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMid.Click
        ComboParam.Text = "居中"
        ComboParam.Enabled = False
        Param = ComboParam.Text
    End Sub

    Private Sub BtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRight.Click
        ComboParam.Text = "靠右"
        ComboParam.Enabled = False
        Param = ComboParam.Text
    End Sub

    Private Sub WallParamForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
End Class
