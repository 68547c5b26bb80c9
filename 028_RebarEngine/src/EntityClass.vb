' Exposes the inherited CBase object to subclasses as EntityData, and reports no rebar
' information.
Imports CadLib
Public Class EntityClass
    Inherits BoardClass
    Protected ReadOnly Property EntityData As Calculate.CalBase
        Get
            Return Me.CBase
        End Get
    End Property

    Public Overrides ReadOnly Property RebarInforData As RebarInformation
        Get
            Return Nothing
        End Get
    End Property
End Class
