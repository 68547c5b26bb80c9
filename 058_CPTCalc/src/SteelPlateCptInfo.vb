' Builds info for a steel plate element from its solid: the box, rounded top and bottom heights,
' thickness as their difference, the bottom-face outline and the bottom-face area. Without a
' solid, only UpHeight is read from the element's properties.
Imports BIMBaseCS.Data
Imports CXSolidClass

Public Class SteelPlateCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo
    Public Area As Double = 0
    Public ply As Double = 0
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Dim solid As CxSolid = GetSolid(elem, "")
        If Not solid Is Nothing Then
            Me._solid = New CptSolid(solid)
            Me.Box = solid.Box
            ' CInt rounds to whole units, so ply is the difference of rounded heights; Min Z 0.4
            ' and Max Z 12.6 give 0 and 13, so ply is 13.
            Me._upHeight = CInt(Me.Box.Max.Z)
            Me._downHeight = CInt(Me.Box.Min.Z)

            Me.ply = Me._upHeight - Me._downHeight

            Dim face As CptFace = CalcGeometry3D.GetSolidBottomFace(Me._solid, False)
            If Not face Is Nothing Then
                Dim faceGf As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(face.Face)
                If (Not faceGf Is Nothing) Then
                    Me._areaGraphics = faceGf.areaObj
                End If
                ' The face area is divided by 1,000,000, so 2,500,000 becomes 2.5 (square
                ' millimetres to square metres when model units are millimetres).
                Area = face.Area / 1000 / 1000
            End If
        Else
            Me._upHeight = GetBPValueDbl(elem, "UpHeight")
        End If


    End Sub
    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

End Class
