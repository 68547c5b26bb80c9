' AnalogButton: what the program's modeless dialogs use to work beside Revit's main window. Written from its
' callers (the library is absent from the first commit).
' A modeless dialog raises an external event for Revit to run; Revit runs it only once its main window has the
' input again, so SetOk hands the foreground back to the main window ("让窗体高亮"). GetWindowRect,
' SetForegroundWindow and SetActiveWindow are the Windows calls themselves. Where Windows' user32 is not there
' (Mono on Linux) or lacks the call, the WinForms window behind the handle stands in for it; a handle that is no
' WinForms window is then left alone.
Imports System.Runtime.InteropServices

''' <summary>A window's bounds in screen pixels, as Windows gives them.</summary>
<StructLayout(LayoutKind.Sequential)>
Public Structure RECT
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
End Structure

' A module, so that its calls are reached both as AnalogButton.AnalogButton.SetOk() and, where a file imports the
' namespace AnalogButton, as SetOk() (069's PoleForm).
Public Module AnalogButton
    Private Declare Function NativeGetWindowRect Lib "user32.dll" Alias "GetWindowRect" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Private Declare Function NativeSetForegroundWindow Lib "user32.dll" Alias "SetForegroundWindow" (ByVal hWnd As IntPtr) As Boolean
    Private Declare Function NativeSetActiveWindow Lib "user32.dll" Alias "SetActiveWindow" (ByVal hWnd As IntPtr) As IntPtr

    ''' <summary>Gives the foreground back to the host's main window, so that it runs the external event that a
    ''' modeless dialog has just raised.</summary>
    Public Sub SetOk()
        Dim mainWindow As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If mainWindow = IntPtr.Zero Then Return
        SetForegroundWindow(mainWindow)
    End Sub

    Public Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
        Try
            Return NativeGetWindowRect(hWnd, lpRect)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Dim window As Control = Control.FromHandle(hWnd)
            If window Is Nothing Then Return False
            Dim bounds As Rectangle = If(window.Parent Is Nothing, window.Bounds, window.RectangleToScreen(window.ClientRectangle))
            lpRect = New RECT With {.Left = bounds.Left, .Top = bounds.Top, .Right = bounds.Right, .Bottom = bounds.Bottom}
            Return True
        End Try
    End Function

    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        Try
            Return NativeSetForegroundWindow(hWnd)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Dim window As Form = TryCast(Control.FromHandle(hWnd), Form)
            If window Is Nothing Then Return False
            window.Activate()
            Return True
        End Try
    End Function

    Public Function SetActiveWindow(ByVal hWnd As IntPtr) As IntPtr
        Try
            Return NativeSetActiveWindow(hWnd)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Dim previous As Form = Form.ActiveForm
            Dim window As Form = TryCast(Control.FromHandle(hWnd), Form)
            If window Is Nothing Then Return IntPtr.Zero
            window.Activate()
            Return If(previous Is Nothing, IntPtr.Zero, previous.Handle)
        End Try
    End Function
End Module
