' Offers handlers a physical quantity and a proposed new property ID, plus a writable Cancel flag
' that is their only way to report back to the code raising the event.
Imports RaldaZa.AzCommon3D.AzData

Public Class PhysicalQuantityPropertyChangingEventArgs
    Inherits EventArgs
    Private ReadOnly _newPropertyId As Integer
    Private ReadOnly _quantityData As AzData.PhysicalQuantity
    Public ReadOnly Property NewPropertyId As Integer
        Get
            Return _newPropertyId
        End Get
    End Property
    Public ReadOnly Property QuantityData As AzData.PhysicalQuantity
        Get
            Return _quantityData
        End Get
    End Property
    ''' <summary>
    ''' Starts False; any handler may set it.
    ''' </summary>
    Public Property Cancel As Boolean = False
    Public Sub New(quantityData As PhysicalQuantity, newPropertyId As Integer)
        _quantityData = quantityData
        _newPropertyId = newPropertyId
    End Sub
End Class
