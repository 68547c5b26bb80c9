' Builds a linear element record from two endpoints stored as element properties, drawing an axis
' line from the higher end to the lower end. The constructor reads the solid first and sets Curve
' next, then passes both to GetTempleteBrushLengthAndFace. That method sorts the solid's faces
' into formwork faces, end faces and the lowest downward face. The lowest face supplies the plan
' outline, and the second end face supplies the cross-section area. The TQD values stay at their
' defaults until InitTQD is called.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.CXSolidClass
Imports GraphicsMathLib.GraphicsTransformClass
Imports GraphicsMathLib.GraphicsTransformClass.TransformCx2DAnd3D

Public Class TXJCCptInfo
    Inherits BasicCptInfo
    Implements ITQDCptInfo, ILineCptInfo

    Public BottomFace As CptFace
    Public Curve As CptCurve
    Public CutFaceArea As Double
    Public DtFaces As List(Of CptFace)
    Public IsLineCpt As Boolean
    Public Length As Double
    Public ModuleFaces As List(Of CptFace)
    Public MouldArea As Double
    Private _lineGraphics As GraphicsBlock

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

        ' pt3 is always the higher endpoint; on equal heights it is pt2. For example, with Z1 = 0
        ' and Z2 = 500 the line runs from pt2 down to pt1.
        If Z1 <= Z2 Then
            pt3 = pt2 : pt4 = pt1
        Else
            pt3 = pt1 : pt4 = pt2
        End If


        _downHeight = (GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProHeightD)) * 1000
        Me.Height = (GetBPValueDbl(elem, MagicStrings.MagicDefinedDynProHeight))
        _upHeight = DownHeight + Height

        ' GetTF fills TFCptInfo; when one is found, its solid is kept in QDTFSolid.
        GetTF(elem, TFCptInfo)
        If Not TFCptInfo Is Nothing Then QDTFSolid = TFCptInfo.Solid
        Dim cur As CxLine = New CxLine(pt3, pt4)
        Dim solidT As CxSolid = GetSolid(elem, "")
        DtFaces = New List(Of CptFace)
        ModuleFaces = New List(Of CptFace)
        If Not solidT Is Nothing Then
            _solid = New CptSolid(solidT)
            Box = solidT.Box
        End If

        Curve = New CptCurve(cur)
        _lineGraphics = CxCurveToGraphicsBlock(cur)
        Length = LineGraphics.CalcLen()
        ' This call must come after _solid and Curve are set, because it reads both. Without a
        ' solid it returns at once, leaving the face lists empty, MouldArea at 0 and BottomFace at
        ' Nothing.
        GetTempleteBrushLengthAndFace(ModuleFaces, MouldArea, DtFaces, BottomFace)
        If Not BottomFace Is Nothing Then
            Dim Simplegraphs As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(BottomFace)
            If Not Simplegraphs Is Nothing Then _areaGraphics = Simplegraphs.areaObj
        End If
        ' With fewer than two end faces the cross-section stays zero. The second end face's area
        ' is taken as the cross-section.
        If DtFaces.Count > 1 Then CutFaceArea = DtFaces(1).Area
    End Sub

    ''' <summary>
    ''' The ByRef results land directly in the caller's fields, and MouldArea uses raw face areas
    ''' with no scaling. Upward planar faces (normal Z ≈ 1) are never formwork. Downward planar
    ''' faces count as formwork, and the one with the lowest centre becomes lowestFace. Other planar
    ''' faces crossed by the axis become end faces when their normal lies within 75° of the line
    ''' direction either way. Non-planar faces always count as formwork.
    ''' </summary>
    Private Sub GetTempleteBrushLengthAndFace(ByRef colTempliteFace As List(Of CptFace),
                                              ByRef MouldArea As Double, ByRef dtFaces As List(Of CptFace),
                                              ByRef lowestFace As CptFace)
        If Solid Is Nothing Then Return
        Dim cur As CxCurve
        cur = Curve.Curve
        Dim p1 As CxXYZ
        Dim p2 As CxXYZ
        p1 = cur.Starxyz
        p2 = cur.Endxyz
        ' The integer extremes act as sentinels, so the first real face centre always replaces
        ' them.
        Dim highestZ As Double = Integer.MinValue
        Dim lowestZ As Double = Integer.MaxValue
        For Each face As CxFace In Me.Solid.Solid.Faces
            Dim fc As CptFace = New CptFace(face)

            If TypeOf (face) Is CxPlanarFace Then
                Dim normal = CType(face, CxPlanarFace).ComputeNormal(Nothing)
                Dim pa As CxXYZ
                If Math.Abs(normal.Z - 1) < PRECISION Then
                    pa = (face.Box.Max + face.Box.Min) / 2
                    If (Math.Abs(pa.Z - highestZ) < PRECISION) Then
                    ElseIf pa.Z > highestZ Then
                        highestZ = pa.Z
                    End If

                ElseIf Math.Abs(normal.Z + 1) < PRECISION Then
                    pa = (face.Box.Max + face.Box.Min) / 2
                    colTempliteFace.Add(fc)
                    MouldArea += face.Area
                    ' The comparison is strict, so among downward faces at the same lowest height
                    ' the first one found is kept.
                    If pa.Z < lowestZ Then
                        lowestZ = pa.Z
                        lowestFace = fc
                    End If
                Else
                    If CalcGeometry3D.IsCurveFaceIntersect(cur, face) Then
                        If TypeOf cur Is CxLine Then
                            ' For a line, an angle below 75 or above 105 makes an end face. An
                            ' angle of exactly 90 falls through to the formwork test below.
                            ' Anything else in 75..105, such as 80, skips the face entirely.
                            If Math.Abs(normal.GetTowVectorAngle(CType(cur, CxLine).Direction)) < 75 OrElse
                                Math.Abs(normal.GetTowVectorAngle(CType(cur, CxLine).Direction) - 180) < 75 Then
                                dtFaces.Add(fc)
                                Continue For
                            ElseIf Math.Abs(normal.GetTowVectorAngle(CType(cur, CxLine).Direction) - 90) < PRECISION Then
                            Else
                                Continue For
                            End If
                        ElseIf TypeOf cur Is CxArc Then
                            ' For an arc, a face whose normal is within 20° of perpendicular to
                            ' the arc's plane normal becomes an end face; other faces fall through
                            ' to the formwork test.
                            If Math.Abs(normal.GetTowVectorAngle(CType(cur, CxArc).Plane.Normal) - 90) < 20 Then
                                dtFaces.Add(fc)
                                Continue For
                            End If
                        End If
                    End If
                    ' A remaining planar face counts as formwork when its normal is more than 60°
                    ' from +Z, so vertical sides (90°) are included.
                    If normal.GetTowVectorAngle(CXSolidClass.CxXYZ.BasisZ) > 60 Then
                        colTempliteFace.Add(fc)
                        MouldArea += face.Area
                    End If
                End If
            Else
                colTempliteFace.Add(fc)
                MouldArea += face.Area
            End If
        Next
    End Sub
    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _lineGraphics
        End Get
    End Property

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
