' Builds the area geometry for area-measured subclasses from the element's solid: bounding box,
' top and bottom elevations, bottom face, its planar outline with holes, and the slope factor XS.
' When no solid is found, none of these is set here and XS stays 0.
Imports BIMBaseCS
Imports BIMBaseCS.Data
Imports BimBaseLib
Imports BIMBaseNet.Geometries
Imports CadLib
Imports CPTCalc.CalcGeometry3D
Imports CXSolidClass


Public MustInherit Class AreaBaoWenDecorateCptInfo
    Inherits BaoWenDecorateCptInfo
    Public XS As Double '单体修正系数
    Public BottomFace As CptFace
    Public HoleObjs As GraphicsBlock()
    Protected bw As CptSolid
    Public Sub New(ByVal elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim solid = GetSolid(elem, "")
        If solid IsNot Nothing Then
            bw = New CptSolid(solid)
            Box = solid.Box
            _upHeight = Box.Max.Z
            _downHeight = Box.Min.Z
            BottomFace = New CptFace(GetSolidBottomFace(solid, True))
        End If

        If BottomFace IsNot Nothing Then
            Dim graphObj = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If graphObj IsNot Nothing Then
                _areaGraphics = graphObj.areaObj
                HoleObjs = graphObj.holeObjs
            End If
            ' XS divides by the cosine of the face's tilt from Z, and angles above 90° are folded
            ' so a downward normal counts like an upward one; for example, 150° folds to 30° and
            ' gives XS = 1/cos 30° ≈ 1.155.
            Dim nor = BottomFace.ComputeNormal
            Dim Angle As Double = -1
            Angle = nor.GetTowVectorAngle(CxXYZ.BasisZ)
            If Angle > 90 Then
                Angle = 180 - Angle
            End If
            If Angle <> -1 Then
                XS = 1 / Math.Cos(Angle * Math.PI / 180)
            Else
                XS = 1
            End If
        End If
    End Sub
End Class
