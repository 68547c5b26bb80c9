' Builds a record for a line-based element from two endpoint properties and its solid. Heights
' come from the solid's bounding box. The plan outline is taken first from the whole solid, then
' replaced by the outline of the first bottom face when one exists. The planar faces are then
' sorted: upward faces are skipped, downward faces add to BottomArea, and all other planar faces
' are side faces. Both downward and side faces also go into SideAndBottomFaces. The TQD values
' stay at their defaults until InitTQD runs.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.CXSolidClass
Imports GraphicsMathLib.GraphicsTransformClass
Imports GraphicsMathLib.GraphicsTransformClass.TransformCx2DAnd3D

Public Class ZDCptInfo
    Inherits BasicCptInfo
    Implements ITQDCptInfo

    Public IsStander As Boolean
    Public SideFaces As List(Of CptFace)
    Public BottomFaces As List(Of CptFace)
    Public SideAndBottomFaces As List(Of CptFace)
    Public BottomArea As Double
    Public Material As String

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim X1 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcX1)
        Dim Y1 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcY1)
        Dim Z1 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcZ1)
        Dim X2 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcX2)
        Dim Y2 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcY2)
        Dim Z2 As Double = GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProTxJcZ2)
        Dim pt1, pt2, pt3, pt4 As CxXYZ
        pt1 = New CxXYZ(X1, Y1, Z1)
        pt2 = New CxXYZ(X2, Y2, Z2)
        ' pt3 takes the higher endpoint and pt4 the lower one. When Z1 equals Z2, both take pt2,
        ' so the line has zero length.
        If Z1 > Z2 Then
            pt3 = pt1
        Else
            pt3 = pt2
        End If
        If Z1 < Z2 Then
            pt4 = pt1
        Else
            pt4 = pt2
        End If

        SideFaces = New List(Of CptFace)
        SideAndBottomFaces = New List(Of CptFace)
        BottomFaces = New List(Of CptFace)
        Dim cur As CxLine = New CxLine(pt3, pt4)
        Dim solidT As CxSolid = GetSolid(elem, "")
        If Not solidT Is Nothing Then
            _solid = New CptSolid(solidT)
            Box = solidT.Box
        End If
        _upHeight = Box.Max.Z
        _downHeight = Box.Min.Z
        Height = UpHeight - DownHeight
        ' The outline of the whole solid serves as a fallback; the bottom-face block below may
        ' replace it.
        _areaGraphics = GetComponentAreaGraphy(solidT)
        GetTF(elem, TFCptInfo)
        If Not TFCptInfo Is Nothing Then QDTFSolid = TFCptInfo.Solid
        Height = UpHeight - DownHeight
        'Bottom
        BottomFaces = CalcGeometry3D.GetSolidBottomFaces(solidT, False)
        If Not Me.BottomFaces Is Nothing AndAlso Me.BottomFaces.Count > 0 Then
            Dim spt As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFaces.Item(0))
            If Not spt Is Nothing Then _areaGraphics = spt.areaObj
        End If
        'Side
        If Not Me.Solid Is Nothing AndAlso Not Me.Solid.Solid Is Nothing AndAlso Me.Solid.Solid.Faces Is Nothing = False Then
            For Each solidFace As CxFace In Me.Solid.Solid.Faces
                ' Non-planar faces are left out of every face list and out of BottomArea.
                If TypeOf solidFace Is CxPlanarFace = False Then Continue For

                ' Upward faces (normal Z ≈ 1) are excluded from both lists. Only faces with normal
                ' Z ≈ -1 add to BottomArea, as raw unscaled areas.
                If Math.Abs(CType(solidFace, CxPlanarFace).Plane.Normal.Z - 1) < PRECISION Then
                Else
                    SideAndBottomFaces.Add(New CptFace(solidFace))
                    If Math.Abs(CType(solidFace, CxPlanarFace).Plane.Normal.Z + 1) < PRECISION Then
                        BottomArea += solidFace.Area
                    Else
                        SideFaces.Add(New CptFace(solidFace))
                    End If
                End If
            Next
        End If
    End Sub

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub
End Class
