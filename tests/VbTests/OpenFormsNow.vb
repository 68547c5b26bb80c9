''' <summary>
''' The forms open now, copied under the lock that Mono's WinForms takes on Application.OpenForms when it adds or
''' removes a form: the project's progress windows (078 MarqueeProgressClass) open and close on threads of their own
''' while a test looks for its window, and enumerating the collection itself then throws "Collection was modified".
''' </summary>
Public Module OpenFormsSnapshot
    Public Function OpenFormsNow() As List(Of Form)
        SyncLock Application.OpenForms
            Return Application.OpenForms.Cast(Of Form)().ToList()
        End SyncLock
    End Function
End Module
