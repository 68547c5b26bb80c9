' Passes a list of physical quantities to event handlers as a read-only wrapper around the
' caller's list.
Imports System.Collections.ObjectModel
Imports RaldaZa.AzCommon3D.AzData

Public Class NeedLocatePhysicalEventArgs
    Inherits EventArgs
    Private ReadOnly _physicalQuantityItem As ReadOnlyCollection(Of AzData.PhysicalQuantity)
    Public ReadOnly Property PhysicalQuantityItem As ReadOnlyCollection(Of PhysicalQuantity)
        Get
            Return _physicalQuantityItem
        End Get
    End Property

    Public Sub New(physicalQuantities As IList(Of PhysicalQuantity))
        ' A null list makes the ReadOnlyCollection constructor throw ArgumentNullException.
        _physicalQuantityItem = New ReadOnlyCollection(Of PhysicalQuantity)(physicalQuantities)
    End Sub
End Class
