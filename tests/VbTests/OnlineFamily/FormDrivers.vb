Imports System.Reflection

''' <summary>
''' Answers the file and folder dialogs (OpenFileDialog, SaveFileDialog, FolderBrowserDialog) that the code under test
''' shows, as a user would: the next answer in the queue is taken as the chosen file or folder and the dialog closes
''' with OK; with no answer left it is cancelled. Mono shows each of them as a form of its own (CommonDialog's
''' DialogForm) whose owner field is the dialog.
''' </summary>
Public NotInheritable Class FileDialogDriver
    Implements IDisposable

    Public ReadOnly Answers As New Queue(Of String)
    ''' <summary>the dialogs answered, by their type name</summary>
    Public ReadOnly Shown As New List(Of String)
    Private WithEvents _timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As String)
        For Each a In answers
            Me.Answers.Enqueue(a)
        Next
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each f As Form In OpenFormsNow()
            If f.GetType().Name <> "DialogForm" OrElse Not f.Visible Then Continue For
            Dim dialog = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
            Shown.Add(dialog.GetType().Name)
            If Answers.Count = 0 Then
                f.DialogResult = DialogResult.Cancel
                Continue For
            End If
            Dim answer = Answers.Dequeue()
            ' as the user would: the name typed in (or the folder chosen), then OK; closing the window otherwise cancels
            If TypeOf dialog Is FolderBrowserDialog Then
                CType(dialog, FolderBrowserDialog).SelectedPath = answer
                Field(Of Button)(dialog, "okButton").PerformClick()
            Else
                Field(Of ComboBox)(dialog, "fileNameComboBox").Text = answer
                Field(Of Button)(dialog, "openSaveButton").PerformClick()
            End If
        Next
    End Sub

    Private Shared Function Field(Of T)(dialog As Object, name As String) As T
        Dim type = dialog.GetType()
        While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        End While
        Return CType(type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class

''' <summary>
''' Works a modal window of the program as a user would: once a visible form of the type shows, runs the steps on it
''' (clicking its buttons, which may open further dialogs) and then closes it.
''' </summary>
Public NotInheritable Class ModalFormDriver(Of TForm As Form)
    Implements IDisposable

    Public Seen As Boolean
    ''' <summary>what the steps threw (a failed assertion, say), for the test to throw again</summary>
    Public Failure As Exception
    Private ReadOnly _steps As Action(Of TForm)
    Private WithEvents _timer As New Timer With {.Interval = 50}

    Public Sub New(steps As Action(Of TForm))
        _steps = steps
        _timer.Start()
    End Sub

    Private Sub Drive(sender As Object, e As EventArgs) Handles _timer.Tick
        Dim form = OpenFormsNow().OfType(Of TForm)().FirstOrDefault(Function(f) f.Visible)
        If form Is Nothing Then Return
        _timer.Stop()
        Seen = True
        Try
            _steps(form)
        Catch ex As Exception
            Failure = ex
        Finally
            form.Close()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
