''' <summary>
''' The key codes of Visual Basic 6 that SimulateKeyboard still names (the VB6 compatibility library
''' that held them is not to be had); the value is the Windows key code, as Keys gives it.
''' </summary>
Friend Module KeyCodeConstants
    Friend Const vbKeyEscape As Integer = Keys.Escape
End Module
