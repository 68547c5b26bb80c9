''' <summary>
''' One external event for the whole add-in: a modeless window hands the work it wants done inside the Revit API
''' context to <see cref="Raise"/>, and the event runs it. Register makes the event (from a command, which runs in
''' that context); Raise registers on first use. A second Raise before the event ran replaces the pending work.
''' </summary>
Public Class ExterEventHandler
    Implements IExternalEventHandler

    Private Shared _handler As ExterEventHandler
    Private Shared _event As ExternalEvent
    Private _work As Action(Of UIApplication)

    Public Shared Sub Register()
        If _handler Is Nothing Then _handler = New ExterEventHandler()
        If _event Is Nothing Then _event = ExternalEvent.Create(_handler)
    End Sub

    Public Shared Sub Raise(ByVal work As Action(Of UIApplication))
        Register()
        _handler._work = work
        _event.Raise()
    End Sub

    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim work = _work
        _work = Nothing
        If work IsNot Nothing Then work(app)
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "ExterEventHandler"
    End Function
End Class
