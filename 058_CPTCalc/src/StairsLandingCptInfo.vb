' Landing record holding a thickness and two curve lists, path and footprint boundary, which start
' empty. Its solid is exposed through ISolidCptInfo, and its floor data comes from the element's
' elevation.
Imports BIMBaseCS.Data
Imports GraphicsMathLib
Imports CXSolidClass

Public Class StairsLandingCptInfo : Inherits BaseCptInfo : Implements ISolidCptInfo
    Private _solid As CptSolid
    Public ply As Double
    Public Path As New List(Of CxCurve)
    Public FootprintBoundary As New List(Of CxCurve)

    Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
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
