' Provides a shared Initialize entry point and a shared constructor, both with empty bodies.
Imports OnLineFamily
Namespace Global.StartupProtection
Friend Class StartupInitializer
    Private Shared initialized As Boolean
    Friend Shared Sub Initialize()
    End Sub

    Shared Sub New()
    End Sub
End Class
End Namespace
