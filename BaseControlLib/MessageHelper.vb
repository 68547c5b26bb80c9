' BaseControlLib.MessageHelper: the program's message boxes. Written from their callers (the library is
' absent from the first commit).
Namespace MessageHelper

    ''' <summary>
    ''' A message box with the buttons, icon, default button and options asked for. The third argument is the
    ''' help file that the box's Help button opens; the callers pass "" (no Help button).
    ''' </summary>
    Public NotInheritable Class MessageBoxEx
        Private Sub New()
        End Sub

        ''' <summary>True when the user answered OK or Yes.</summary>
        Public Shared Function ShowMessageBox(ByVal text As String, ByVal caption As String, ByVal helpFilePath As String,
                                              ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon,
                                              ByVal defaultButton As MessageBoxDefaultButton, ByVal options As MessageBoxOptions) As Boolean
            Dim answer As DialogResult
            If String.IsNullOrEmpty(helpFilePath) Then
                answer = MessageBox.Show(text, caption, buttons, icon, defaultButton, options)
            Else
                answer = MessageBox.Show(text, caption, buttons, icon, defaultButton, options, helpFilePath)
            End If
            Return answer = DialogResult.OK OrElse answer = DialogResult.Yes
        End Function
    End Class

    ''' <summary>A plain message box with an OK button.</summary>
    Public NotInheritable Class MessageBoxTool
        Private Sub New()
        End Sub

        Public Shared Sub ShowMessageBox(ByVal text As String, ByVal caption As String)
            MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class

End Namespace
