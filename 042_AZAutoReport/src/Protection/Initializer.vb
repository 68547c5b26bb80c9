' Holds a Friend class whose shared Initialize routine and both constructors have empty bodies
' marked NoInlining, so calling them does no work.
Imports AZAutoReport
Imports System.Runtime.CompilerServices

Namespace Global.Protection
Friend Class Initializer
    Private Shared initialized As Boolean

    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Shared Sub Initialize()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub New()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Shared Sub New()
    End Sub
End Class
End Namespace
