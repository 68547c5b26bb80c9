' Derives formwork and quantity data for beam-like line elements, for connection elements and for
' face elements built from BIM objects. GirderCptInfo's constructor sorts the faces of its solid
' by normal into top, bottom, end and side groups and totals their formwork area. It then chains
' the edges of the first end face, starting at the lowest edge, to accumulate a formwork length;
' rectangular sections replace that length with width plus twice the height. GirderLineCptInfo
' compares two line elements by their direction angles. FaceCptInfo sums steep planar face area,
' falling back to faces rebuilt from the element's mesh graphics. The TQD-related properties hold
' their defaults until InitTQD is called.
Imports BPoint = BIMBaseCS.Geometry.GePoint3d
Imports BCurve = BIMBaseCS.Geometry.GeCurve
Imports BArc = BIMBaseCS.Geometry.GeArc
Imports BLine = BIMBaseCS.Geometry.GeLine
Imports BPolyline = BIMBaseCS.Geometry.GePolyline
Imports BIMBaseCS
Imports BIMBaseCS.Core
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geometry
Imports BIMBaseCS.SolidCore
Imports BimBaseLib
Imports CXSolidClass
Imports XGCST = SqlDB.Assist.SolidInfoAssist

Public Class GirderCptInfo
    Inherits BaseGirderCptInfo
    Implements ITQDCptInfo, IXGCptInfo, ISupportingPoint

    Private _xgSolid As CptSolid

    Public IsMouldOfArea As Boolean

    ''' <summary>
    ''' Running total of the areas of downward-facing faces, side faces and non-planar faces,
    ''' accumulated in GetTempleteBrushLengthAndFace.
    ''' </summary>
    Public MouldArea As Double
    ''' <summary>
    ''' Either the length traced by GetGirderMouldLengthCurve over the first end face, or Width + 2
    ''' * Height for rectangular sections.
    ''' </summary>
    Public MouldLenght As Double
    ''' <summary>
    ''' The downward-facing face whose bounding-box centre has the lowest Z; the first one found
    ''' wins ties.
    ''' </summary>
    Public lowestFace As CptFace
    Public lowestArea As Double
    ''' <summary>
    ''' Assigned only for rectangular sections, where it equals Width.
    ''' </summary>
    Public lowestLenght As Double
    ''' <summary>
    ''' For rectangles this is Width * Height; otherwise it is the mean of the two end faces, e.g.
    ''' end face areas 0.5 and 0.7 give 0.6.
    ''' </summary>
    Public SideArea As Double

    Private _SupportingPoint As String '新建构件支撑点

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        ' Rebar objects return here, leaving the supporting point, the length and all face data
        ' unset.
        If type = DBModel.BeamRebar Then Return

        '新建构件支撑点
        _SupportingPoint = BaseDBOClass.GetProperValue(elem, GT3D.SupportingPoint)

        Me.IsMouldOfArea = False
        Me.Length = Me.Curve.CalcDistance()

        ' The lists are filled through ByRef, so the lists passed in must already exist; the
        ' top-face list may be replaced, and the replacement is written back.
        Me.GetTempleteBrushLengthAndFace(Me.MouldFaces, Me.MouldArea, Me.DTFaces, Me.TopFaces, _
                                         Me.lowestFace, Me.lowestArea, Me.SideFaces)

        ' Left and right areas need two end faces; with fewer, they keep whatever values they had
        ' before.
        If Me.DTFaces.Count >= 2 Then
            Me.LeftArea = Me.DTFaces(0).Area
            Me.RightArea = Me.DTFaces(1).Area
        End If

        ' Only the first end face found is traced for the formwork length.
        If Me.DTFaces.Count > 0 Then
            Me.GetGirderMouldLengthCurve(Me.DTFaces(0).Face, Me.MouldLenght)
        End If

        If TypeOf Me.Curve.Curve Is CxArc Then
            Dim arc As CxArc = Me.Curve.Curve
            Dim startZ As Double = Me.Curve.Starxyz.Z
            Dim endZ As Double = Me.Curve.Endxyz.Z
            Dim midZ As Double = Me.Curve.Evaluate(0.5).Z

            ' An arc counts as sloped when its start Z differs from its midpoint Z by more than
            ' PRECISION and its end Z differs from the midpoint at all.
            If Math.Abs(startZ - midZ) > PRECISION AndAlso Math.Abs(endZ - midZ) <> 0 Then

                Me.IsSlopeArc = True
            End If
            ' A nonzero cross product with the Z axis means the arc's plane normal is not
            ' vertical, so the arc is tilted even if its Z samples agree.
            If arc.Plane.Normal.CrossProduct(CxXYZ.BasisZ).GetLength > 0.01 Then
                Me.IsSlopeArc = True
            End If
        End If

        Me.listCurve = New List(Of CptCurve) From {
            Me.Curve
        }

        ' The rectangular case overrides the traced length: with Width 0.3 and Height 0.6,
        ' SideArea is 0.18, MouldLenght is 1.5 and lowestLenght is 0.3.
        If Me.IsRect Then
            Me.SideArea = Me.Width * Me.Height
            Me.MouldLenght = Me.Width + Me.Height * 2
            Me.lowestLenght = Me.Width
        Else
            Me.SideArea = (Me.LeftArea + Me.RightArea) / 2
        End If

    End Sub

    ''' <summary>
    ''' Sorts each solid face by its normal. Faces facing up (Z near 1) are kept only at the highest
    ''' level. Faces facing down count as formwork, and the lowest one is tracked. Other planar
    ''' faces that cross the axis curve may become end faces. Faces far enough from vertical (normal
    ''' more than 60° from +Z) become side and formwork faces. Non-planar faces always count as side
    ''' and formwork faces.
    ''' </summary>
    Private Sub GetTempleteBrushLengthAndFace(ByRef colTempliteFace As List(Of CptFace), _
                                              ByRef MouldArea As Double, _
                                              ByRef dtFaces As List(Of CptFace), _
                                              ByRef topestFaces As List(Of CptFace), _
                                              ByRef lowestFace As CptFace, _
                                              ByRef lowestArea As Double, _
                                              ByRef sideFaces As List(Of CptFace))

        ' Without a solid, every ByRef output is left as the caller passed it.
        If Me.Solid Is Nothing Then Return

        Dim curCurve As CxCurve = Me.Curve.Curve
        Dim startxyz As CxXYZ = curCurve.Starxyz
        Dim endxyz As CxXYZ = curCurve.Endxyz


        ' Integer bounds serve as start values for the running highest and lowest Z; they are
        ' widened to Double.
        Dim topestZ As Double = Integer.MinValue
        Dim lowestZ As Double = Integer.MaxValue

        For Each face As CxFace In Me.Solid.Solid.Faces

            Dim curFace As New CptFace(face)

            If TypeOf face Is CxPlanarFace Then

                Dim planeFace As CxPlanarFace = face

                '底面法向
                Dim faceNormal As CxXYZ = planeFace.ComputeNormal(Nothing)
                If (Math.Abs(faceNormal.Z - 1) < PRECISION) Then

                    Dim midPoint As CxXYZ = (face.Box.Max + face.Box.Min) / 2
                    ' Ties are tested first, so several top faces at the same height within
                    ' PRECISION are all kept.
                    If Math.Abs(midPoint.Z - topestZ) < PRECISION Then

                        topestFaces.Add(curFace)
                    ElseIf midPoint.Z > topestZ Then
                        topestZ = midPoint.Z

                        ' A strictly higher face discards the earlier list and starts a new one.
                        topestFaces = New List(Of CptFace)
                        topestFaces.Add(curFace)
                    End If
                ElseIf (Math.Abs(faceNormal.Z + 1) < PRECISION) Then
                    Dim midp As CxXYZ = (face.Box.Max + face.Box.Min) / 2

                    colTempliteFace.Add(curFace)
                    MouldArea += face.Area
                    If midp.Z < lowestZ Then
                        lowestZ = midp.Z

                        lowestFace = curFace
                        lowestArea = face.Area
                    End If
                Else

                    '获取智能线的方向
                    If CalcGeometry3D.IsCurveFaceIntersect(curCurve, face) Then

                        If TypeOf curCurve Is CxLine Then

                            ' The angles are in degrees. For a straight axis, a face whose normal
                            ' is within 75° of the line direction, or of its reverse, is treated
                            ' as an end face.
                            If Math.Abs(faceNormal.GetTowVectorAngle(CType(curCurve, CxLine).Direction)) < 75 OrElse
                                Math.Abs(faceNormal.GetTowVectorAngle(CType(curCurve, CxLine).Direction) - 180) < 75 Then

                                dtFaces.Add(curFace)
                                Continue For
                            Else
                                ' Only faces almost exactly perpendicular to the axis fall through
                                ' to the side-face test; those between 75° and 105° but not at 90°
                                ' are dropped.
                                If Math.Abs(faceNormal.GetTowVectorAngle(CType(curCurve, CxLine).Direction) - 90) < PRECISION Then
                                Else
                                    Continue For
                                End If
                            End If

                        ElseIf TypeOf curCurve Is CxArc Then

                            ' For an arc axis, a face whose normal lies within 20° of the arc
                            ' plane is an end face.
                            If Math.Abs(faceNormal.GetTowVectorAngle(CType(curCurve, CxArc).Plane.Normal) - 90) < 20 Then
                                dtFaces.Add(curFace)
                                Continue For
                            End If

                        End If

                    End If

                    '与智能线是平行的面，才是侧面
                    If faceNormal.GetTowVectorAngle(CxXYZ.BasisZ) > 60 Then
                        ' Reached both by faces that cross the axis and by faces that do not; only
                        ' those whose normal is more than 60° from +Z count.
                        sideFaces.Add(curFace)
                        colTempliteFace.Add(curFace)
                        MouldArea += face.Area
                    Else
                        Continue For
                    End If

                End If

                '这里是样方里的计算，可能与模板面积有差别
            Else
                ' Curved faces are counted as side and formwork faces without any direction test.
                sideFaces.Add(curFace)
                colTempliteFace.Add(curFace)
                MouldArea += face.Area
            End If

        Next

    End Sub

    ''' <summary>
    ''' 计算梁的模板长度
    ''' </summary>
    Protected Sub GetGirderMouldLengthCurve(ByVal sideFace As CxFace, _
                                            ByRef templeteLen As Double)

        ' Adds to templeteLen the length of the end face outline, walked from its lowest edge.
        ' Near-horizontal edges count only when walked toward the "more right" point by
        ' IsMoreRight; other edges always count. For a 0.3 by 0.6 rectangle: bottom 0.3, right
        ' side 0.6, top walked leftward is skipped, left side 0.6, total 1.5.
        Dim sidefaces As New List(Of CxCurve)
        Dim lowestLine As CxCurve = Nothing
        Dim topCurve As CxCurve = Nothing

        ' A missing face leaves templeteLen unchanged.
        If sideFace Is Nothing Then Return

        Call Me.GetCurves(sideFace, sidefaces, lowestLine, topCurve)

        Dim allCurves As List(Of CxCurve) = Me.OrderLines(lowestLine, sidefaces)
        If allCurves Is Nothing OrElse allCurves.Count = 0 Then Return

        Dim start1 As CxXYZ = allCurves(0).Starxyz
        Dim end1 As CxXYZ = allCurves(0).Endxyz
        Dim prePt As CxXYZ = allCurves(0).Starxyz
        ' The walk starts from the rightmost end of the bottom edge, matching where OrderLines
        ' continues the chain.
        If Me.IsMoreRight(start1, end1) Then
            prePt = end1
        End If

        ' The bottom edge always counts, whatever its direction.
        templeteLen = templeteLen + allCurves(0).CalcDistance

        For index As Integer = 1 To allCurves.Count - 1
            Dim isRight As Boolean = False
            start1 = allCurves(index).Starxyz
            end1 = allCurves(index).Endxyz

            ' An edge is treated as horizontal when its end heights differ by less than 0.01.
            If Math.Abs(start1.Z - end1.Z) < 0.01 Then
                ' If the edge's start touches the previous point, it is walked start to end;
                ' otherwise it is walked end to start, and the far point becomes the next link.
                If start1.IsSameXyz(prePt, 0.38) Then

                    If Me.IsMoreRight(start1, end1) Then
                        templeteLen = templeteLen + allCurves(index).CalcDistance
                    End If
                    prePt = end1
                Else
                    If Me.IsMoreRight(end1, start1) Then
                        templeteLen = templeteLen + allCurves(index).CalcDistance
                    End If
                    prePt = start1
                End If
            Else
                If start1.IsSameXyz(prePt, 0.38) Then
                    prePt = end1

                Else
                    prePt = start1
                End If
                templeteLen = templeteLen + allCurves(index).CalcDistance
            End If


        Next

    End Sub

    ''' <summary>
    ''' Returns the face's edge loop together with the edges whose mean endpoint Z is lowest and
    ''' highest.
    ''' </summary>
    Protected Sub GetCurves(ByVal sideFace As CxFace, _
                            ByRef curveArr As List(Of CxCurve), _
                            ByRef lowestCurve As CxCurve, _
                            ByRef topestCurve As CxCurve)

        Dim maxDis As Double = 50 / 304.8

        ' The caller's list is replaced by the face's loop list, not filled.
        curveArr = sideFace.LoopList

        If curveArr.Count = 0 Then Return

        lowestCurve = curveArr(0)
        topestCurve = curveArr(0)

        Dim lowstPt1 As CxXYZ = lowestCurve.Starxyz
        Dim lowstPt2 As CxXYZ = lowestCurve.Endxyz

        Dim lowestZ As Double = (lowstPt1.Z + lowstPt2.Z) / 2

        Dim topestPt1 As CxXYZ = topestCurve.Starxyz
        Dim topestPt2 As CxXYZ = topestCurve.Endxyz

        Dim topestZ As Double = (topestPt1.Z + topestPt2.Z) / 2

        For Each loopCurve As CxCurve In curveArr

            Dim curveP1 As CxXYZ = loopCurve.Starxyz
            Dim curveP2 As CxXYZ = loopCurve.Endxyz

            Dim curveZ As Double = (curveP1.Z + curveP2.Z) / 2

            ' The comparisons are strict, so among edges at equal height the earliest in the loop
            ' wins.
            If curveZ < lowestZ Then
                lowestCurve = loopCurve
                lowestZ = curveZ
            End If

            If curveZ > topestZ Then
                topestCurve = loopCurve
                topestZ = curveZ
            End If
        Next
    End Sub

    ''' <summary>
    ''' Orders points by X, then Y, then Z, treating differences within PRECISION as equal, and
    ''' returns True when curPoint is greater. For example, comparing (0,0,0) with (0,1,0) finds X
    ''' equal and curY greater, so it returns True. A null point returns False.
    ''' </summary>
    Private Function IsMoreRight(ByVal appointPoint As CxXYZ, ByVal curPoint As CxXYZ) As Boolean
        If appointPoint Is Nothing OrElse curPoint Is Nothing Then Return False


        Dim appX As Double = appointPoint.X
        Dim appY As Double = appointPoint.Y
        Dim appZ As Double = appointPoint.Z

        Dim curX As Double = curPoint.X
        Dim curY As Double = curPoint.Y
        Dim curZ As Double = curPoint.Z

        If Math.Abs(appX - curX) < PRECISION Then
            If Math.Abs(appY - curY) < PRECISION Then
                If curZ > appZ Then
                    Return True
                End If
            Else
                If curY > appY Then
                    Return True
                End If
            End If
        Else
            If curX > appX Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Chains the loop edges into walking order. It starts with the lowest edge and repeatedly
    ''' picks an edge with an endpoint within 0.38 of the current free end. It stops when the output
    ''' is as long as the input, or after one pass per input edge.
    ''' </summary>
    Protected Function OrderLines(ByVal lowestCurve As CxCurve,
                                  ByVal curveArr As List(Of CxCurve)) As List(Of CxCurve)

        Dim sort_LineArr As New List(Of CxCurve)

        Dim buttomLine As CxCurve = lowestCurve
        Dim buttomPt As CxXYZ = buttomLine.Starxyz
        Dim pt2 As CxXYZ = buttomLine.Endxyz

        Dim ptMor As CxXYZ = buttomPt
        ' The chain leaves the bottom edge from its "more right" end.
        If Me.IsMoreRight(buttomPt, pt2) Then
            ptMor = pt2
        End If

        sort_LineArr.Add(lowestCurve)

        For i As Integer = 0 To curveArr.Count - 1

            If sort_LineArr.Count = curveArr.Count Then
                Exit For
            End If

            For Each baseCurve As CxCurve In curveArr

                Dim lineStart As CxXYZ = baseCurve.Starxyz
                Dim lineEnd As CxXYZ = baseCurve.Endxyz

                ' The edge just added is skipped, in either direction, so the chain does not step
                ' back onto it.
                If (lineStart.IsSameXyz(buttomPt, 0.38) AndAlso lineEnd.IsSameXyz(pt2, 0.38)) _
                    OrElse (lineStart.IsSameXyz(pt2, 0.38) AndAlso lineEnd.IsSameXyz(buttomPt, 0.38)) Then
                    Continue For
                End If

                ' When an edge joins at its start, its end becomes the new free end. When it joins
                ' at its end, its start becomes the free end.
                If ptMor.IsSameXyz(lineStart, 0.38) Then
                    sort_LineArr.Add(baseCurve)
                    ptMor = lineEnd
                    buttomPt = lineStart
                    pt2 = lineEnd
                    Exit For
                ElseIf ptMor.IsSameXyz(lineEnd, 0.38) Then
                    sort_LineArr.Add(baseCurve)
                    ptMor = lineStart
                    buttomPt = lineStart
                    pt2 = lineEnd
                    Exit For
                End If
            Next

        Next

        Return sort_LineArr
    End Function


#Region "构件TQD信息"
    ''' <summary>
    ''' TQD, KSDJ, IsMsx and hntType return -1, -1, False and empty until InitTQD fills them.
    ''' </summary>
    Private _tqd As Int32 = -1

    Public ReadOnly Property TQD As Int32 Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Private _ksdj As Int32 = -1

    Public ReadOnly Property KSDJ As Int32 Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Private _isMsx As Boolean = False

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Private _hntType As String = String.Empty
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    ''' <summary>
    ''' All four backing fields are set by a single GetTQD call.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

#End Region
    Public IsNotMidLineCpt As Boolean
    Public listCurve As List(Of CptCurve)

    Public ReadOnly Property XGSolid As CptSolid Implements IXGCptInfo.XGSolid
        Get
            Return Me._xgSolid
        End Get
    End Property
    Public ReadOnly Property SupportingPoint As String Implements ISupportingPoint.SupportingPoint
        Get
            Return Me._SupportingPoint
        End Get
    End Property

    ''' <summary>
    ''' Girders take their floor data from the girder-specific elevation routine.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        GetGirderElementElevation()
    End Sub
End Class

''' <summary>
''' 工具类
''' </summary>
Public Module GirderLineCptInfo
    ''' <summary>
    ''' Returns False when either element has no line graphics or its graphics have positive area.
    ''' Otherwise each line's angle is measured from its far endpoint to the lines' intersection and
    ''' folded into [0, 180), so opposite directions compare equal. The result is True when the
    ''' source angle is larger. isEqual is only ever set to True, never reset to False.
    ''' </summary>
    Public Function IsBigger(sourceElem As ILineCptInfo, otherElem As ILineCptInfo, Optional ByRef isEqual As Boolean = False) As Boolean
        Dim startpoint As New CadLib.PointDouble
        Dim endpoint As New CadLib.PointDouble
        Dim otherstartpoint As New CadLib.PointDouble
        Dim otherendpoint As New CadLib.PointDouble
        If sourceElem.LineGraphics Is Nothing OrElse sourceElem.LineGraphics.CalcArea() > 0 Then
            Return False
        End If
        sourceElem.LineGraphics.GetBegEndPoint(startpoint, endpoint)

        If otherElem.LineGraphics Is Nothing OrElse otherElem.LineGraphics.CalcArea() > 0 Then
            Return False
        End If

        otherElem.LineGraphics.GetBegEndPoint(otherstartpoint, otherendpoint)

        Dim oppointZ As CadLib.PointDouble
        oppointZ = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(startpoint, endpoint, otherstartpoint, otherendpoint)

        Dim angle1 As Double

        ' If the start point is the intersection, the end point is used instead, so the angle is
        ' taken between two distinct points.
        If GraphicsMathLib.ComponentMath.IsSamePoint(startpoint, oppointZ) Then
            angle1 = CadLib.MathClass.GetLineAngle(endpoint, oppointZ)
        Else
            angle1 = CadLib.MathClass.GetLineAngle(startpoint, oppointZ)
        End If
        ' Folding example: 200 becomes 20 and 359 becomes 179, so a line and its reverse get the
        ' same angle.
        If angle1 >= 360 Then angle1 -= 360
        If angle1 >= 180 Then angle1 -= 180

        Dim angle2 As Double

        If GraphicsMathLib.ComponentMath.IsSamePoint(otherstartpoint, oppointZ) Then
            angle2 = CadLib.MathClass.GetLineAngle(otherendpoint, oppointZ)
        Else
            angle2 = CadLib.MathClass.GetLineAngle(otherstartpoint, oppointZ)
        End If
        If angle2 >= 360 Then angle2 -= 360
        If angle2 >= 180 Then angle2 -= 180

        ' Angles within 1e-5 of each other are flagged equal; the comparison below still returns
        ' False for them unless angle1 is strictly larger.
        If Math.Abs(angle1 - angle2) < 0.00001 Then
            isEqual = True
        End If

        If angle1 > angle2 Then
            Return True
        Else
            Return False
        End If
    End Function
End Module

''' <summary>
''' 连接圆
''' </summary>
Public Class LJYCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo, ITQDCptInfo, ISolidsCptInfo, ISupportingPoint

    ''' <summary>
    ''' Backs the Solids property; nothing in this class adds to it.
    ''' </summary>
    Private _solids As New List(Of CptSolid)
    Private _cxSolid As CptSolid

    ''' <summary>
    ''' Only the supporting point is read here; the TQD values wait for InitTQD.
    ''' </summary>
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        _SupportingPoint = BaseDBOClass.GetProperValue(elem, GT3D.SupportingPoint)
    End Sub

    Private _SupportingPoint As String '新建构件支撑点
    ''' <summary>
    ''' 单实体
    ''' </summary>
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._cxSolid
        End Get
    End Property
    Public isCX As Boolean = True
    Public strVol As String = ""
#Region "构件TQD信息"
    Private _tqd As Int32 = -1

    Public ReadOnly Property TQD As Int32 Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Private _ksdj As Int32 = -1

    Public ReadOnly Property KSDJ As Int32 Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Private _isMsx As Boolean = False

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property
    Private _hntType As String = String.Empty
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property
#End Region
    ''' <summary>
    ''' 多实体
    ''' </summary>
    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _solids
        End Get
    End Property

    Public ReadOnly Property SupportingPoint As String Implements ISupportingPoint.SupportingPoint
        Get
            Return Me._SupportingPoint
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetGirderElementElevation()
    End Sub

    ''' <summary>
    ''' Fills all four TQD backing fields at once, in the same way as GirderCptInfo.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

End Class


''' <summary>
''' 面构件信息
''' </summary>
Public Class FaceCptInfo
    Inherits BaseCptInfo

    Public BottomFace As CptFace
    Public BottomFaces As List(Of List(Of CptFace))
    Public _solid As CptSolid
    ''' <summary>
    ''' Area of the steep planar faces, or, when that is zero, the area of every planar face rebuilt
    ''' from the element's mesh graphics.
    ''' </summary>
    Public FacadeArea As Double
    Public Material As String

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)

        Dim solid As CxSolid = Me.GetSolid(elem, type)
        Me._solid = New CptSolid(solid)
        Me.FacadeArea = Me.GetFacedeArea()

        Me.BottomFaces = Me.GetBottomFace(elem)
        ' Non-null BottomFaces must hold at least one group with at least one face, because the
        ' first face of the first group is read directly.
        If BottomFaces IsNot Nothing Then Me.BottomFace = Me.BottomFaces(0)(0)

        ' The fallback applies no steepness filter, so horizontal faces count here too.
        If Me.FacadeArea = 0 Then
            Dim tmplist As List(Of CxFace) = Me.GetCxFaces(elem)
            ' A Nothing result is replaced by an empty list, so the loop simply adds nothing.
            For Each tmpFace As CxFace In If(tmplist, New List(Of CxFace))
                If TypeOf tmpFace Is CxPlanarFace Then
                    Me.FacadeArea += tmpFace.Area
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds planar faces from graphics: solids are first meshed with convertToMesh, and
    ''' polyfaces are read directly. Returns Nothing when getGraphics does not return BP_OK.
    ''' </summary>
    Protected Function GetCxFaces(ByVal elem As BPGraphicElement) As List(Of CxFace)
        Dim cxFaces As New List(Of CxFace)

        '多边形
        '轮询图形表
        Dim allGraphics As List(Of BPGraphics) = Nothing
        If (elem.getGraphics(allGraphics) = BPStatus.BP_OK) Then

            For Each g As BPGraphics In allGraphics

                For pos As Integer = 0 To g.size - 1

                    Dim allSolids As New List(Of CxSolid)

                    If g.getType(pos) = BPGraphics.Type.BP_SOLID Then
                        Dim s As IGeSolidBase = g.getAsSolid(pos)
                        Dim meshPices As List(Of PolyfaceHandle)
                        Dim m As New BPGraphics
                        m.addSolid(s)
                        meshPices = BPMeshMeans.convertToMesh(m, 1)
                        For Each mesh As PolyfaceHandle In meshPices
                            Dim points As List(Of GePoint3d) = mesh.getPoints()
                            Dim indexs As List(Of Integer) = mesh.getPointsIdx()
                            Dim curPts As New List(Of CxXYZ)
                            For i As Integer = 0 To indexs.Count - 1

                                ' The index list is 1-based, with a zero ending each polygon. For
                                ' example, indices 1, 2, 3, 0 make a triangle from points(0) to
                                ' points(2), plus a closing edge back to points(0).
                                If (indexs(i) = 0) Then

                                    Dim cls As New List(Of CxCurve)
                                    For j As Integer = 0 To curPts.Count - 2
                                        cls.Add(New CxLine(curPts(j), curPts(j + 1)))
                                    Next
                                    cls.Add(New CxLine(curPts(curPts.Count - 1), curPts(0)))
                                    cxFaces.Add(CxPlanarFace.Create(cls, Nothing, Nothing))
                                    curPts = New List(Of CxXYZ)
                                Else
                                    ' Math.Abs removes any sign on an index before the 1-based
                                    ' lookup.
                                    curPts.Add(New CxXYZ(points(Math.Abs(indexs(i)) - 1).x, points(Math.Abs(indexs(i)) - 1).y, points(Math.Abs(indexs(i)) - 1).z))
                                End If
                            Next
                        Next
                    ElseIf g.getType(pos) = BPGraphics.Type.BP_POLYFACE Then
                        Dim mesh As PolyfaceHandle = g.getAsPolyface(pos)
                        Dim points As List(Of GePoint3d) = mesh.getPoints()
                        Dim indexs As List(Of Integer) = mesh.getPointsIdx()
                        Dim curPts As New List(Of CxXYZ)
                        For i As Integer = 0 To indexs.Count - 1

                            If (indexs(i) = 0) Then
                                Dim cls As New List(Of CxCurve)
                                For j As Integer = 0 To curPts.Count - 2
                                    cls.Add(New CxLine(curPts(j), curPts(j + 1)))
                                Next
                                cls.Add(New CxLine(curPts(curPts.Count - 1), curPts(0)))
                                cxFaces.Add(CxPlanarFace.Create(cls, Nothing, Nothing))
                                curPts = New List(Of CxXYZ)
                            Else
                                curPts.Add(New CxXYZ(points(Math.Abs(indexs(i)) - 1).x, points(Math.Abs(indexs(i)) - 1).y, points(Math.Abs(indexs(i)) - 1).z))
                            End If
                        Next

                    End If
                Next
            Next
            ' Faces that CxPlanarFace.Create returned as Nothing are removed.
            Return cxFaces.Where(Function(x) x IsNot Nothing).ToList()
        End If

    End Function

    ''' <summary>
    ''' Sums planar faces whose normal is at least 60° from both +Z and -Z. A vertical wall (normal
    ''' at 90°) is counted, while a slab top (0°) or a 45° ramp is skipped. Non-planar faces are
    ''' ignored.
    ''' </summary>
    Private Function GetFacedeArea() As Double

        Dim area As Double = 0
        Dim soliess As List(Of CxSolid) = Me.GetSolids(Me.elem, "")
        If soliess Is Nothing OrElse soliess.Count = 0 Then Return 0

        For Each solid As CxSolid In soliess

            For Each face As CxFace In solid.Faces

                If TypeOf face Is CxPlanarFace Then

                    Dim planeFace As CxPlanarFace = face
                    ' GetTowVectorAngle returns degrees here, so it is converted to radians before
                    ' being compared with π/3.
                    If DoubleExtensions.ToRad(planeFace.Plane.Normal.GetTowVectorAngle(-CxXYZ.BasisZ)) < Math.PI / 3 OrElse
                        DoubleExtensions.ToRad(planeFace.Plane.Normal.GetTowVectorAngle(CxXYZ.BasisZ)) < Math.PI / 3 Then

                        Continue For
                    End If

                    area += face.Area

                End If

            Next

        Next

        Return area
    End Function

    ''' <summary>
    ''' Face elements use the general elevation routine, unlike the girder-specific one.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class
