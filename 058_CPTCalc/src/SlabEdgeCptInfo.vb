' Slab edge record that takes all of its setup from the base constructor and exposes a host and a
' solid through the sub-component and solid interfaces. Its floor information comes from
' GetElementElevation.
Imports BIMBaseCS.Data
Public Class SlabEdgeCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo, ISolidCptInfo
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub

    Private _solid As CptSolid

    Private _host As BaseCptInfo

    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return _host
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost
    End Sub

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class
