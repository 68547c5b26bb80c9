' Reads two numeric properties and the bottom-face area of an element. Each property is assigned
' only when its text is not empty, so a blank value leaves the field at 0. The area comes from the
' bottom face's outline and stays 0 when there is no solid or no outline can be built.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports BimBaseLib

Public Class JZMJCptInfo
    Inherits BaseCptInfo

    Public XS As Double
    Public MJZJ As Double
    Public Area As Double
    Public face As CptFace

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        If BaseDBOClass.GetProperValue(elem, StringTable.MjzyZwmjXs) <> "" Then
            XS = BaseDBOClass.GetProperValue(elem, StringTable.MjzyZwmjXs)
        End If

        If BaseDBOClass.GetProperValue(elem, StringTable.MjzyMJZJ) <> "" Then
            MJZJ = BaseDBOClass.GetProperValue(elem, StringTable.MjzyMJZJ)
        End If

        Dim solid As CxSolid = GetSolid(CType(elem, BPGraphicElement), type)
        If solid IsNot Nothing Then
            Dim colSolid As New CptSolid(solid)
            Box = solid.Box
            face = CalcGeometry3D.GetSolidBottomFace(colSolid, True)
            Dim g As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(face)
            If Not g Is Nothing Then
                _areaGraphics = g.areaObj
                Area = AreaGraphics.CalcArea
            End If
        End If
    End Sub

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation()
    End Sub
End Class
