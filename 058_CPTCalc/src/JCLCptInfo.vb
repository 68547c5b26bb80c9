' Builds a foundation-beam component on top of the girder base class. The constructor takes the
' bounding box and the TF solid, then the length from the beam line. It then classifies every
' solid face once into formwork, end, top, lowest, bottom and side faces. The left and right end
' areas come from the first two end faces. Concrete grade values are filled only by InitTQD.
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geos
Imports BIMBaseCS.Struct
Imports BIMBaseCS.Tools
Imports CadLib
Imports CXSolidClass


Public Class JCLCptInfo
    Inherits BaseGirderCptInfo
    Implements ITQDCptInfo
    Public TFCptInfo As TFCptInfo '透反索引项
    Public DCId As String   'DC所在集合对象ID
    Public ZMId As String   '砖模所在集合ID

    Public QDTFSolid As CptSolid
    Public RealAreaGraphics As GraphicsBlock
    Public BottomFaces As List(Of CptFace)
    Public ListDc As List(Of DCCptInfo) '井挖暗柱 的dc集合
    Public ListZm As List(Of BrickDieCptInfo) '井挖暗柱 的砖模集合

    Public Sub InitBasic()

    End Sub

    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim elemSolid = GetSolid(elem, "")
        If elemSolid IsNot Nothing Then
            Box = elemSolid.Box
        End If
        ' GetTF may leave TFCptInfo Nothing, in which case QDTFSolid stays unset.
        GetTF(elem, TFCptInfo)
        If TFCptInfo IsNot Nothing Then
            QDTFSolid = TFCptInfo.Solid
        End If
        Me.Length = LineGraphics.CalcLen()
        ' The list arguments are inherited fields. The formwork, end and side lists must already
        ' exist, because the method only adds to them; the top list is replaced whenever a higher
        ' face is found.
        GetTempleteBrushLengthAndFace(MouldFaces, MouldArea, DTFaces, TopFaces, LowestFace, _lowestArea, SideFaces)
        ' With fewer than two end faces, LeftArea and RightArea are not set here.
        If DTFaces.Count >= 2 Then
            LeftArea = DTFaces.Item(0).Area
            RightArea = DTFaces.Item(1).Area
        End If
    End Sub

    Private Sub GetTempleteBrushLengthAndFace(ByRef colTempliteFace As List(Of CptFace),
                                              ByRef MouldArea As Double,
                                              ByRef dtFaceList As List(Of CptFace),
                                              ByRef topestFaces As List(Of CptFace),
                                              ByRef lowestCptFace As CptFace,
                                              ByRef lowestArea As Double,
                                              ByRef sideFaceList As List(Of CptFace))

        ' Solid and Curve are inherited; with no solid, every output stays as passed in.
        If Solid Is Nothing Then Return

        Dim curCxCurve As CxCurve = Me.Curve.Curve

        Dim curveStartPoint As CxXYZ = curCxCurve.Starxyz
        Dim curveEndPoint As CxXYZ = curCxCurve.Endxyz
        ' The sentinels start outside any expected coordinate, so the first upward or downward
        ' face always replaces them.
        Dim highestZ As Double = -2147483648
        Dim lowestZ As Double = 2147483647
        BottomFaces = New List(Of CptFace)
        For Each face As CxFace In Solid.Solid.Faces
            Dim item = New CptFace(face)
            If TypeOf face Is CxPlanarFace Then
                Dim planeNormal = CType(face, CxPlanarFace).ComputeNormal(Nothing)
                If Math.Abs(planeNormal.Z - 1) < PRECISION Then
                    Dim boxCenter As CxXYZ = (face.Box.Max + face.Box.Min) / 2
                    ' Up-facing faces are grouped by the Z of their box centre, and only the
                    ' highest group survives. For centres at 2.5, 3.0 and 3.0, the 2.5 face is
                    ' dropped when the first 3.0 face resets the list, in whatever order they
                    ' arrive.
                    If Math.Abs(boxCenter.Z - highestZ) < PRECISION Then
                        topestFaces.Add(item)
                    ElseIf boxCenter.Z > highestZ Then
                        highestZ = boxCenter.Z
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(item)
                    End If
                ElseIf Math.Abs(planeNormal.Z + 1) < PRECISION Then
                    '求模板面
                    Dim curCenterPoint As CxXYZ = (face.Box.Max + face.Box.Min) / 2
                    ' Every down-facing face is both formwork and bottom, and its area adds to
                    ' MouldArea. The lowest one by centre Z also becomes the lowest face with its
                    ' own area.
                    colTempliteFace.Add(item)
                    MouldArea += face.Area
                    BottomFaces.Add(item)
                    If curCenterPoint.Z < lowestZ Then
                        lowestZ = curCenterPoint.Z
                        lowestCptFace = item
                        lowestArea = face.Area
                    End If
                Else
                    '向面于曲线方向平行的面为底面面
                    Dim flag As Boolean = CalcGeometry3D.IsCurveFaceIntersect(curCxCurve, face)
                    If flag Then
                        If TypeOf curCxCurve Is CxLine Then
                            If Math.Abs(planeNormal.GetTowVectorAngle(CType(curCxCurve, CxLine).Direction)) < 75 _
                    OrElse Math.Abs(planeNormal.GetTowVectorAngle(CType(curCxCurve, CxLine).Direction) - 180) < 75 Then
                                dtFaceList.Add(item)
                                Continue For
                            ElseIf Math.Abs(planeNormal.GetTowVectorAngle(CType(curCxCurve, CxLine).Direction) - 90) < PRECISION Then
                            Else
                                ' A face the line crosses whose normal is neither near the line
                                ' direction nor within PRECISION of 90 from it is dropped
                                ' entirely.
                                Continue For
                            End If

                        ElseIf TypeOf curCxCurve Is CxArc Then
                            If Math.Abs(planeNormal.GetTowVectorAngle(CType(curCxCurve, CxArc).Plane.Normal) - 90) < 20 Then   '弧与弧法向平行
                                dtFaceList.Add(item)
                                Continue For
                            End If
                        End If
                    End If

                    ' Faces that are not end faces become side and formwork faces only when their
                    ' normal is more than 60 from Z, so shallow slopes are left out.
                    If planeNormal.GetTowVectorAngle(CxXYZ.BasisZ) > 60 Then   '其它面也要加入立模面
                        sideFaceList.Add(item) '向面于曲线方向垂直的面为侧面,与z轴平行的面为侧面
                        colTempliteFace.Add(item)
                        MouldArea = MouldArea + face.Area
                    End If
                End If
            Else
                ' Non-planar faces are always both side and formwork faces.
                sideFaceList.Add(item) 'solid默认的面为侧面
                colTempliteFace.Add(item)
                MouldArea = MouldArea + face.Area

            End If
        Next

        If BottomFaces IsNot Nothing AndAlso BottomFaces.Count > 0 Then
            ' RealAreaGraphics comes from the first bottom face only, while MouldArea counts all
            ' of them.
            Dim bottomGraphy As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFaces(0))
            If bottomGraphy IsNot Nothing Then
                RealAreaGraphics = bottomGraphy.areaObj
            End If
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
        ' Until this runs, TQD and KSDJ read -1, IsMsx reads False and hntType reads empty.
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class
