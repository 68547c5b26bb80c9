' Runs delegates inside Revit's API context through one shared ExternalEvent and one shared
' handler instance. Raise stores the delegate on that instance and raises the event, then disposes
' the event, so the next Raise builds a fresh one through Register. When Revit later calls
' Execute, it runs whatever delegate is stored at that moment.
Imports Autodesk.Revit.UI

Public Class ExtensExternalEventHandler
    Implements IExternalEventHandler

    Public Delegate Sub ExecuteDelegateFunc(uiApp As UIApplication)
    Public ExecuteHandler As ExecuteDelegateFunc
    Private Shared _exEvent As ExternalEvent
    Private Shared _exeHandler As ExtensExternalEventHandler
    Public Property Data As Object
    Public Shared ReadOnly Property ExtensExternalEventHandlerObj As ExtensExternalEventHandler
        Get
            If _exeHandler Is Nothing Then
                _exeHandler = New ExtensExternalEventHandler
            End If
            Return _exeHandler

        End Get
    End Property

    ''' <summary>
    ''' 注册外部事件
    ''' </summary>
    Public Shared Sub Register()
        _exEvent = ExternalEvent.Create(ExtensExternalEventHandlerObj)
    End Sub

    Public Shared Sub Raise(exeDeleg As ExecuteDelegateFunc)
        If _exEvent Is Nothing Then Register()
        ' The delegate is kept on the shared instance, so a second Raise that comes before Revit
        ' runs Execute replaces the first delegate.
        ExtensExternalEventHandlerObj.ExecuteHandler = exeDeleg
        _exEvent.Raise()
        _exEvent.Dispose()
        _exEvent = Nothing

    End Sub
    Public Shared Sub Dispose()
        If _exEvent IsNot Nothing Then
            _exEvent.Dispose()
            _exEvent = Nothing
        End If
        If _exeHandler IsNot Nothing Then
            _exeHandler = Nothing
        End If
    End Sub
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Try
            ' Reads the shared instance instead of Me, so the delegate found is the most recent
            ' one set by Raise.
            If ExtensExternalEventHandlerObj.ExecuteHandler IsNot Nothing Then
                ExtensExternalEventHandlerObj.ExecuteHandler(app)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "ExtensExternalEventHandler"
    End Function


End Class
