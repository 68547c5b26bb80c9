' What 040 WelreMex calls on RevitData: the host's main window, and ending a pick that the host is still waiting on.
Partial Public Class RevitData
    ''' <summary>The host's main window (none when the host shows no window of its own).</summary>
    Public Shared ReadOnly Property RevitWindowPtr As IntPtr
        Get
            Return Process.GetCurrentProcess().MainWindowHandle
        End Get
    End Property

    ''' <summary>
    ''' Cancels a pick that the host still waits on, as the Esc key does. The host here answers every pick at once
    ''' from the selection, so no pick is ever left waiting and there is nothing to cancel.
    ''' </summary>
    Public Shared Sub SendEscToRevit()
    End Sub
End Class
