' Writes and reads the text of the status bar in the current process's main window through user32
' calls. The shared constructor runs once, before first use, and caches the handle of the first
' msctls_statusbar32 child of the main window in m_statusBar. If that child is not found, or the
' main window handle was zero, the cache stays zero for the rest of the process.
Imports System.Text
Imports System.Runtime.InteropServices
Public Class StatusBarClass

    <DllImport("user32.dll", EntryPoint:="GetWindowTextLength")>
    Public Shared Function GetWindowTextLength(ByVal hWnd As IntPtr) As Integer
    End Function

    <DllImport("User32.dll", EntryPoint:="GetWindowText", CharSet:=CharSet.Auto)>
    Public Shared Function GetWindowText(ByVal hWnd As IntPtr, ByVal text As StringBuilder,
    ByVal nMaxCount As Integer) As Integer
    End Function

    Public Declare Function FindWindowEx Lib "user32.dll" Alias _
    "FindWindowEx" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter _
    As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr

    Public Declare Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" _
    (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal X As _
    Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
    ByVal uFlags As UInteger) As Boolean

    Public Declare Auto Function SetWindowText Lib "user32.dll" _
    (ByVal hWnd As System.IntPtr, _
    ByVal lpString As String) _
    As Integer
    Private Shared m_statusBar As IntPtr = IntPtr.Zero
    Shared Sub New()
        Dim autocadWnd As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        If (autocadWnd <> IntPtr.Zero) Then
            m_statusBar = FindWindowEx(autocadWnd, IntPtr.Zero, "msctls_statusbar32", Nothing)

        End If
    End Sub

    Public Shared Sub SetPrompts(ByVal prompts As String)
        Try
            If m_statusBar <> IntPtr.Zero Then
                ' The window is repositioned with zero position and size and flags 55 before the
                ' text is set, and any exception is swallowed so a prompt update cannot stop the
                ' caller.
                SetWindowPos(m_statusBar, 0, 0, 0, 0, 0, 55)
                SetWindowText(m_statusBar, prompts)
            End If

        Catch ex As Exception
        End Try

    End Sub
    Public Shared Function GetPrompts() As String

        Dim len As Integer = GetWindowTextLength(m_statusBar)

        ' Capacity is the length plus one for the terminating null, and it is passed as nMaxCount
        ' so GetWindowText stays inside the buffer: a 12-character prompt gets 13.
        Dim sb As New StringBuilder(len + 1)

        GetWindowText(m_statusBar, sb, sb.Capacity)

        Return sb.ToString


    End Function

End Class
