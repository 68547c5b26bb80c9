Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Sends keystrokes to whichever window has focus at the moment of the call.
''' </summary>
Public Class SimulateKeyboard
    ''' <summary>
    ''' 模拟向指定窗口发送指定文本
    ''' </summary>
    ''' <param name="key">要发送的文本</param>
    Public Shared Sub Send(ByVal key As String)
        ' "~" is SendKeys notation for Enter, so the text is submitted. Send returns at once,
        ' while SendWait blocks until the keys are processed.
        SendKeys.Send([Convert].ToString(vbKeyEscape) & key & "~")
    End Sub
    ''' <summary>
    ''' 模拟向指定窗口发送指定文本
    ''' </summary>
    ''' <param name="key">要发送的文本</param>
    ''' <remarks></remarks>
    Public Shared Sub SendWait(ByVal key As String)
        SendKeys.SendWait([Convert].ToString(vbKeyEscape) & key & "~")
    End Sub

    ''' <summary>
    ''' 模拟按键
    ''' </summary>
    ''' <param name="bVk">键盘虚拟代码</param>
    ''' <param name="bScan">扫描代码，一般为0</param>
    ''' <param name="dwFlags">选项标志：0为按下，2为释放</param>
    ''' <param name="dwExtraInfo">一般为0</param>
    ''' <remarks></remarks>
    <DllImport("user32.dll", EntryPoint:="keybd_event", SetLastError:=True)> _
    Public Shared Sub keybd_event(ByVal bVk As Keys, ByVal bScan As Byte, _
     ByVal dwFlags As UInteger, ByVal dwExtraInfo As UInteger)
    End Sub

    ''' <summary>
    ''' 模拟按ESC键
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SendESC()
        ' A dwFlags value of 0 sends only the key-down event.
        keybd_event(Keys.Escape, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' 模拟按MD（测量所选点的高度）
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SendMD()
        ' The M and D key-downs are sent in that order, with no key-up for either.
        keybd_event(Keys.M, 0, 0, 0)
        keybd_event(Keys.D, 0, 0, 0)
    End Sub
End Class
