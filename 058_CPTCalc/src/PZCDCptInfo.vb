' Takes the box, top and bottom heights and a bottom-face area graphic from the element's solid;
' without a solid, only the top height is read from a stored element value.
Imports BIMBaseCS.Data
Imports CXSolidClass
Public Class PZCDCptInfo
    Inherits BaseCptInfo
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim solid = GetSolid(elem, "")
        If Not solid Is Nothing Then
            Me.Box = DirectCast(solid, CxGeometryObject).Box
            _upHeight = Me.Box.Max.Z
            _downHeight = Me.Box.Min.Z

            Dim face = CalcGeometry3D.GetSolidBottomFace(solid, False)
            If Not face Is Nothing Then
                Dim r = CalcTransform.TransformFaceToAreaGraphy(face)
                If Not r Is Nothing Then
                    _areaGraphics = r.areaObj
                End If
            End If
        Else
            ' On this path _downHeight, Box and _areaGraphics are not set by this constructor.
            _upHeight = GetBPValueDbl(elem, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32532))
        End If

    End Sub

    Protected Overrides Sub InitFloorInfo()
        Me.GetElementElevation()
    End Sub

End Class
