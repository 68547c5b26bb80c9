Imports System.Windows.Forms

' RaldaZa.MxBase.Hook (absent from the tree): what the drawing window's keyboard and mouse hook hands to MxCadDraw's
' HookKeyEvent and HookMouseEvent, written from their handlers in 009. The drawing control (CadDrawControl) raises them
' for the keys and mouse buttons pressed on it.
Namespace Hook
    Public Class HookKeyEventArgs
        Inherits EventArgs

        Public ReadOnly Property KeyCode As Keys

        Public Sub New(keyCode As Keys)
            Me.KeyCode = keyCode
        End Sub
    End Class

    Public Class HookMouseEventArgs
        Inherits EventArgs

        ''' <summary>The mouse message: 513 left button down, 516 right button down, 519 middle button down.</summary>
        Public ReadOnly Property Buttons As Integer

        Public Sub New(buttons As Integer)
            Me.Buttons = buttons
        End Sub

        Friend Shared Function MessageOf(button As MouseButtons) As Integer
            Select Case button
                Case MouseButtons.Right : Return 516
                Case MouseButtons.Middle : Return 519
                Case Else : Return 513
            End Select
        End Function
    End Class
End Namespace
