' Wraps solids, faces and curves from two geometry libraries behind CptSolid, CptFace and
' CptCurve. Most members compute only when PubModule.IsCx is True, and otherwise fall through to
' the default value of their type: 0, Nothing or False, or an empty list for Faces. CptSolid hands
' out its CxSolid faces as CptFace objects, and CptFace.Intersect merges face-to-face
' intersections into a single CptCurve. A CptFace may hold several CxFace pieces. Most queries
' read only the first piece, while Area, HoleCount, Project and the face overload of Intersect
' walk the whole list. CXSolidInfo pairs an integer id with a CptSolid.
Imports CXSolidClass
Imports BIMBaseCS.Geometry
Imports CadLib
Public Class CptSolid
    ''' <summary>
    ''' Depending on the constructor used, either field may be Nothing, and the measuring members
    ''' read only Solid.
    ''' </summary>
    Public FenbevoSolid As IGeSolidBase
    Public Solid As CxSolid
    ''' <summary>
    ''' Returns Nothing instead of a wrapper for a null input, so callers must check the result
    ''' before using it.
    ''' </summary>
    Public Shared Function Create(ByVal solid As CxSolid) As CptSolid
        If solid Is Nothing Then
            Return Nothing
        End If
        Return New CptSolid(solid)
    End Function
    Sub New(ByVal solid As CxSolid)
        Me.Solid = solid
    End Sub

    Public Shared Function Create(ByVal solid As IGeSolidBase) As CptSolid
        If solid Is Nothing Then
            Return Nothing
        End If
        Return New CptSolid(solid)
    End Function
    ''' <summary>
    ''' Only rvtSolid is null-checked, so a null CxSolid is still wrapped.
    ''' </summary>
    Public Shared Function Create(ByVal rvtSolid As IGeSolidBase, ByVal solid As CxSolid) As CptSolid
        If rvtSolid Is Nothing Then
            Return Nothing
        End If
        Return New CptSolid(rvtSolid, solid)
    End Function
    Sub New(ByVal rvtSolid As IGeSolidBase)
        Me.New(rvtSolid, Nothing)
    End Sub

    Sub New(ByVal rvtSolid As IGeSolidBase, ByVal solid As CxSolid)
        Me.FenbevoSolid = rvtSolid
        Me.Solid = solid
    End Sub

    ''' <summary>
    ''' Gives 0 when IsCx is False because the getter then falls off its end.
    ''' </summary>
    Public ReadOnly Property Volume As Double
        Get

            If PubModule.IsCx Then
                Return Solid.Volume
            End If

        End Get
    End Property

    Public ReadOnly Property Area As Double
        Get

            If PubModule.IsCx Then
                Return Solid.Area
            End If

        End Get
    End Property

    ''' <summary>
    ''' Each CxFace becomes its own one-piece CptFace, and a new list is built on every read.
    ''' </summary>
    Public ReadOnly Property Faces As List(Of CptFace)
        Get
            Dim listface As New List(Of CptFace)
            If PubModule.IsCx Then
                For Each face In Me.Solid.Faces
                    listface.Add(New CptFace(face))
                Next
            End If
            Return listface
        End Get
    End Property

    ''' <summary>
    ''' Vertical extent of the bounding box: for example, Max.Z 3.5 and Min.Z 0.5 give 3.0.
    ''' </summary>
    Public Function Height() As Double
        If PubModule.IsCx Then
            Dim h1 As Double = Me.Solid.Box.Max.Z
            Dim h2 As Double = Me.Solid.Box.Min.Z
            Return h1 - h2
        End If
    End Function

    Public Function MaxZ() As Double
        If PubModule.IsCx Then
            Return Me.Solid.Box.Max.Z
        End If
    End Function
    Public Function MinZ() As Double
        If PubModule.IsCx Then
            Return Me.Solid.Box.Min.Z
        End If
    End Function
    ''' <summary>
    ''' 用平面切割实心体（切除半空间）
    ''' </summary>
    Public Function CutWithHalfSpace(ByVal plane As CxPlane) As CptSolid
        ' CutByPlane fills two lists, but only the first solid of the first list is kept; Nothing
        ' comes back when that list is empty.
        If PubModule.IsCx Then
            Dim listsolid1, listsolid2 As New List(Of CxSolid)
            Me.Solid.CutByPlane(plane, listsolid1, listsolid2)
            If listsolid1.Count > 0 Then
                Return CptSolid.Create(listsolid1(0))
            Else
                Return Nothing
            End If

        End If

    End Function

End Class

Public Class CptFace
    ''' <summary>
    ''' Faces holds the pieces of one logical face, and the constructor taking only a GeCurveArray
    ''' leaves it Nothing.
    ''' </summary>
    Public FenbevoFace As GeCurveArray
    Public Faces As List(Of CxFace)
    Public ReadOnly Property Face As CxFace
        Get
            Return Me.Faces(0)
        End Get
    End Property
    Sub New(ByVal face As CxFace)
        Me.Faces = New List(Of CxFace)
        Me.Faces.Add(face)
    End Sub
    Sub New(ByVal face As List(Of CxFace))
        Me.Faces = face
    End Sub
    Sub New(ByVal rvtFace As GeCurveArray)
        Me.FenbevoFace = rvtFace
    End Sub

    Sub New(ByVal rvtFace As GeCurveArray, ByVal face As List(Of CxFace))
        Me.FenbevoFace = rvtFace
        Me.Faces = face
    End Sub

    ''' <summary>
    ''' Sums the areas of all pieces rather than reading only the first one.
    ''' </summary>
    Public ReadOnly Property Area As Double
        Get
            If PubModule.IsCx Then
                Return Me.Faces.Sum(Function(x) x.Area)
            End If
        End Get
    End Property

    ''' <summary>
    ''' 是否平面
    ''' </summary>
    Public ReadOnly Property IsPlanarFace As Double
        Get
            If PubModule.IsCx Then
                Return TypeOf Me.Faces(0) Is CxPlanarFace
            End If
        End Get
    End Property

    Public ReadOnly Property IsCylindricalFace As Double
        Get
            If PubModule.IsCx Then
                Return TypeOf Me.Faces(0) Is CxCylindricalFace
            End If
        End Get
    End Property

    ''' <summary>
    ''' 面的法线方向
    ''' </summary>
    Public Function ComputeNormal() As CxXYZ
        If PubModule.IsCx Then
            If Me.Faces(0) Is Nothing Then
                Return Nothing
            Else
                Return Me.Faces(0).ComputeNormal(Nothing)
            End If

        End If
    End Function

    ''' <summary>
    ''' 弧形面Arc所在平面的法线方向
    ''' </summary>
    Public Function ArcNormal() As CxXYZ
        If PubModule.IsCx Then
            ' The cast is unchecked, so the first piece must be a CxCylindricalFace.
            Return DirectCast(Me.Faces(0), CxCylindricalFace).Arc.Plane.Normal
        End If
    End Function

    ''' <summary>
    ''' 与一根线相交，返回的点的列表
    ''' </summary>
    Public Function Intersect(ByVal x As Double, ByVal y As Double) As List(Of CxXYZ)
        If PubModule.IsCx Then
            ' Builds a vertical segment through (x, y) that reaches 12000 above and below the z of
            ' the first loop's start point, so z = 3000 spans 15000 to -9000; this segment is
            ' intersected with the first piece's surface.
            Dim z As Double = Me.Faces(0).LoopList(0).Starxyz.Z
            Dim p1 As New CxXYZ(x, y, z + 12 * 1000)
            Dim p2 As New CxXYZ(x, y, z - 12 * 1000)
            Dim cxline As New CxLine(p1, p2)
            Return Me.Faces(0).SurFace.Intersect(cxline)

        End If
    End Function

    ''' <summary>
    ''' 与面相交，返回的线（一根Line,Arc或三者集合）
    ''' </summary>
    Public Sub Intersect(ByVal inFace As CptFace, ByRef outCurve As CptCurve, ByVal isCoincide As Boolean)
        If PubModule.IsCx Then
            ' Tries piece pairs in order and stops at the first pair whose intersection is
            ' non-empty; if no pair intersects, outCurve keeps the value the caller passed in.
            For Each face In Me.Faces
                For Each inface1 In inFace.Faces

                    Dim curvelist1 = face.Intersect(inface1)
                    If curvelist1 Is Nothing OrElse curvelist1.Count = 0 Then
                        Continue For
                    End If

                    If curvelist1.Count = 1 Then
                        outCurve = New CptCurve(curvelist1(0))
                    Else
                        ' Several curves are merged into one spanning curve: all endpoints are
                        ' ordered along the first curve, and the first and last ordered points
                        ' become the new ends.
                        Dim ptlist As New List(Of CxXYZ)
                        For Each curve In curvelist1
                            ptlist.Add(curve.Starxyz)
                            ptlist.Add(curve.Endxyz)
                        Next
                        ptlist = SortClass.OrderXyzsByCurve(curvelist1(0), ptlist)
                        If TypeOf curvelist1(0) Is CxLine Then
                            outCurve = New CptCurve(New CxLine(ptlist(0), ptlist(ptlist.Count - 1)))
                        Else
                            Dim orig = CType(curvelist1(0), CxArc).Orig
                            Dim radius = CType(curvelist1(0), CxArc).Radius
                            Dim plane = CType(curvelist1(0), CxArc).Plane
                            Dim start = plane.GetAngleByLine(ptlist(0), orig)
                            Dim ends = plane.GetAngleByLine(ptlist(ptlist.Count - 1), orig)
                            ' Keeps the arc running forward in angle, so a start of 350 and an end
                            ' of 20 become 350 to 380.
                            If ends < start Then
                                ends += 360
                            End If
                            outCurve = New CptCurve(New CxArc(orig, radius, start, ends, plane))
                        End If
                    End If

                    ' With isCoincide, the merged curve is trimmed to the part that lies on the
                    ' first piece of this face; only the first trimmed curve is kept, or Nothing
                    ' if no part lies on it.
                    If isCoincide Then
                        Dim listcurve = Me.Face.Overlap(outCurve.Curve, False).OnlineCurveList
                        If listcurve Is Nothing OrElse listcurve.Count = 0 Then
                            outCurve = Nothing
                        Else
                            outCurve = New CptCurve(listcurve(0))
                        End If


                    End If
                    ' Exits after the first productive pair, so later pairs are never examined.
                    Return
                Next
            Next
        End If
    End Sub


    ''' <summary>
    ''' 一点到面的投影坐标
    ''' </summary>
    Public Function Project(ByVal pt As CxXYZ) As CxXYZ

        ' Runs whatever the value of IsCx and returns the first projection accepted by its own
        ' piece's IsVisible check, or Nothing if no piece accepts one.
        For Each face In Me.Faces
            Dim projectPt = face.GetProjectPt(pt)
            If face.IsVisible(projectPt, True) Then
                Return projectPt
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 面的原点
    ''' </summary>
    Public Function Origin() As CxXYZ
        If PubModule.IsCx Then
            ' Planar faces report their plane origin; any other face falls back to the start point
            ' of its first loop.
            If TypeOf Me.Faces(0) Is CxPlanarFace Then
                Return CType(Me.Faces(0), CxPlanarFace).Plane.Origin
            End If
            Return Me.Faces(0).LoopList(0).Starxyz
        End If
    End Function

    Public Function HoleCount()
        If PubModule.IsCx Then
            ' Totals holes across all pieces; the missing return type makes the result an Object.
            Return Me.Faces.Sum(Function(x) x.HoleList.Count)
        End If
    End Function

    Public Function IsSameFace(ByVal inFace As CptFace) As Boolean
        If PubModule.IsCx Then
            ' Only the first pieces are compared with Equals, so any further pieces are ignored.
            Return Me.Faces(0).Equals(inFace.Faces(0))
        End If
    End Function
End Class

''' <summary>
''' Thin wrapper whose members return Nothing, 0 or False when IsCx is False.
''' </summary>
Public Class CptCurve
    Public Curve As CxCurve
    Public Sub New(ByVal curve As CxCurve)
        Me.Curve = curve
    End Sub

    Public Function CalcDistance() As Double
        If PubModule.IsCx Then
            Return Me.Curve.CalcDistance
        End If
    End Function


    Public Function Evaluate(ByVal t As Double) As CxXYZ
        If PubModule.IsCx Then
            Return Me.Curve.Evaluate(t)
        End If
    End Function

    Public Function Starxyz() As CxXYZ
        If PubModule.IsCx Then
            Return Me.Curve.Starxyz
        End If
    End Function

    Public Function Endxyz() As CxXYZ
        If PubModule.IsCx Then
            Return Me.Curve.Endxyz
        End If
    End Function

    Public Function IsLine() As Boolean
        If PubModule.IsCx Then
            Return TypeOf Me.Curve Is CxLine
        End If
    End Function
    Public Function IsArc() As Boolean
        If PubModule.IsCx Then
            Return TypeOf Me.Curve Is CxArc
        End If

    End Function
End Class

Public Class CXSolidInfo
    Public id As Integer
    Public solid As CptSolid
    Sub New(ByVal _id As Integer, ByVal _solid As CptSolid)
        id = _id
        solid = _solid
    End Sub
End Class
