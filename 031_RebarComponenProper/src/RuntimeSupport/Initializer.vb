' Declares an Initialize method, an instance constructor and a shared constructor, all with empty
' bodies and marked NoInlining so each call is kept rather than inlined.
Imports RebarComponenProper
Imports System.Runtime.CompilerServices

Namespace Global.RuntimeSupport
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
