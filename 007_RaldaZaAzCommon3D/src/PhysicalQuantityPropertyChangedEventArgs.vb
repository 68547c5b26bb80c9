' Pairs a physical quantity with the property ID it carried before, exposed as OldPropertyId; both
' values are fixed once constructed.
Imports RaldaZa.AzCommon3D.AzData

Public Class PhysicalQuantityPropertyChangedEventArgs
    Inherits EventArgs
    Private ReadOnly _oldPropertyId As Integer
    Private ReadOnly _quantityData As PhysicalQuantity
    Public ReadOnly Property OldPropertyId As Integer
        Get
            Return _oldPropertyId
        End Get
    End Property
    Public ReadOnly Property QuantityData As PhysicalQuantity
        Get
            Return _quantityData
        End Get
    End Property

    ''' <summary>
    ''' No null check is made on quantityData, unlike PhysicalQuantityChangedEventArgs.
    ''' </summary>
    Public Sub New(quantityData As PhysicalQuantity, oldPropertyId As Integer)
        _oldPropertyId = oldPropertyId
        _quantityData = quantityData
    End Sub

End Class
