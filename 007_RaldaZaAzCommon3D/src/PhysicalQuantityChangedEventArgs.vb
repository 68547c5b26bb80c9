' Pairs one physical quantity with the kind of change made to it; both values are fixed once
' constructed and cannot be replaced by handlers.
Imports RaldaZa.AzBase3D.AzEnum
Imports RaldaZa.AzCommon3D.AzData

Public Class PhysicalQuantityChangedEventArgs
    Inherits EventArgs
    Private ReadOnly _changeType As PhysicalQuantityChangedType
    Private ReadOnly _quantityData As AzData.PhysicalQuantity

    Public ReadOnly Property ChangeType As PhysicalQuantityChangedType
        Get
            Return _changeType
        End Get
    End Property

    Public ReadOnly Property QuantityData As AzData.PhysicalQuantity
        Get
            Return _quantityData
        End Get
    End Property
    Public Sub New(physicalQuantity As PhysicalQuantity, changeType As PhysicalQuantityChangedType)
        ' Rejects Nothing with a general Exception, so handlers can read QuantityData without a
        ' null check.
        If physicalQuantity Is Nothing Then Throw New Exception($"构造函数参数""{NameOf(physicalQuantity)}""不能为Nothing(C#为null)！")
        _quantityData = physicalQuantity
        _changeType = changeType
    End Sub
End Class
