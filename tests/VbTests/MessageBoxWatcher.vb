Imports System.Reflection

''' <summary>
''' Answers the modal message boxes that the code under test shows (with OK, or with the answer given), and keeps
''' their text. Mono's MessageBox is a form of its own class (MessageBoxForm) whose text sits in msgbox_text. Watchers
''' may nest (a test's and a helper's): whichever answers a box, every watcher still open keeps its text.
''' </summary>
Public NotInheritable Class MessageBoxWatcher
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly _answer As DialogResult
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private Shared ReadOnly Open As New List(Of MessageBoxWatcher)

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        _answer = answer
        Open.Add(Me)
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each f As Form In OpenFormsNow()
            If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible Then Continue For
            If f.DialogResult <> DialogResult.None Then Continue For
            Dim text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
            For Each watcher In Open
                watcher.Texts.Add(text)
            Next
            f.DialogResult = _answer
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
        Open.Remove(Me)
    End Sub
End Class
