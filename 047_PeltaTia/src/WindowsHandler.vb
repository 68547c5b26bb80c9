' Wraps the host application's main window handle as an IWin32Window so it can be used as the
' owner of a WinForms dialog.
Imports Autodesk.Windows
Imports System.Windows.Forms

Public Class WindowsHandler
    Implements System.Windows.Forms.IWin32Window
    Public ReadOnly Property Handle As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Dim ptr As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            Return ptr
        End Get
    End Property

End Class
