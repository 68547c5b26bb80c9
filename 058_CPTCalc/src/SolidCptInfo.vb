' Wraps the element's solid, fetched using the element's type, for ISolidCptInfo. The field is
' public, so callers can also read or replace it directly.
Imports BIMBaseCS.Data
Imports CXSolidClass

Public Class SolidCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo
    Public _solid As CptSolid

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim solidGeom As CxSolid = GetSolid(CType(elem, BPGraphicElement), type)
        _solid = New CptSolid(solidGeom)

    End Sub


    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property


    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation()
    End Sub


End Class
