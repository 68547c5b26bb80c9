' Extracts geometry from Revit elements and reshapes curves. It collects faces, planar faces or
' solids from an element's geometry, going into nested geometry instances where needed, and it
' extends or trims lines and arcs, flattening them to a chosen elevation. A connector routine
' pairs two connectors of different owners and projects a connector of a third owner onto the
' segment between them. All members are shared and keep no state apart from the Precision2
' constant. ExtendCurve relies on CreateLine, which returns Nothing for too-short segments, and on
' GetCenterPtForCurve when it rebuilds a tilted arc.
#Region "命名空间导入"

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
#End Region

Public Class GeometryCommClass
    ''' <summary>
    ''' Minimum distance between two points for CreateLine to build a line; closer points yield
    ''' Nothing.
    ''' </summary>
    Private Shared ReadOnly Precision2 As Double = 0.00263
    ''' <summary>
    ''' Returns every face of the element's solids, or an empty list when the element is not a
    ''' FamilyInstance. Top-level solids contribute all their faces. Solids under a GeometryInstance
    ''' are read through SymbolGeometry, so their faces stay in the family symbol's coordinate
    ''' system rather than the instance's placement.
    ''' </summary>
    Public Shared Function GetInstanceGeometry_Face(ele As Element) As List(Of Face)
        Dim FaceLst As New List(Of Face)
        Dim Instance As FamilyInstance = TryCast(ele, FamilyInstance)
        If Not Instance Is Nothing Then
            Dim Opt As New Options()
            ' Computing references lets the returned faces carry references that other API calls
            ' can use; Fine detail is requested explicitly.
            Opt.ComputeReferences = True
            Opt.DetailLevel = ViewDetailLevel.Fine
            Dim Geometry As GeometryElement = ele.Geometry(Opt)
            Dim Sol As Solid = Nothing
            For Each Obj As GeometryObject In Geometry
                If TypeOf Obj Is Solid Then
                    Sol = TryCast(Obj, Solid)
                    For Each fc As Face In Sol.Faces
                        FaceLst.Add(fc)
                    Next
                ElseIf TypeOf Obj Is GeometryInstance Then
                    Dim obj2 As GeometryInstance = TryCast(Obj, GeometryInstance)
                    If Not obj2 Is Nothing Then
                        For Each ob In obj2.SymbolGeometry
                            Sol = TryCast(ob, Solid)
                            ' Nested solids with no faces or no edges are skipped; top-level
                            ' solids get no such check.
                            If Not Sol Is Nothing AndAlso Sol.Faces.Size <> 0 AndAlso Sol.Edges.Size <> 0 Then
                                For Each fc As Face In Sol.Faces
                                    FaceLst.Add(fc)
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If
        Return FaceLst
    End Function

    ''' <summary>
    ''' Same traversal as GetInstanceGeometry_Face, but keeps only faces that are PlanarFace, so
    ''' curved faces are dropped; nested faces are likewise in symbol coordinates.
    ''' </summary>
    Public Shared Function GetInstanceGeometry_PlanarFace(ele As Element) As List(Of PlanarFace)
        Dim FaceLst As New List(Of PlanarFace)
        Dim Instance As FamilyInstance = TryCast(ele, FamilyInstance)
        If Not Instance Is Nothing Then
            Dim Opt As New Options()
            Opt.ComputeReferences = True
            Opt.DetailLevel = ViewDetailLevel.Fine
            Dim Geometry As GeometryElement = ele.Geometry(Opt)
            Dim Sol As Solid = Nothing
            For Each Obj As GeometryObject In Geometry
                Dim PlaFc As PlanarFace = Nothing
                If TypeOf Obj Is Solid Then
                    Sol = TryCast(Obj, Solid)
                    For Each fc As Face In Sol.Faces
                        PlaFc = TryCast(fc, PlanarFace)
                        If PlaFc IsNot Nothing Then
                            FaceLst.Add(fc)
                        End If
                    Next
                ElseIf TypeOf Obj Is GeometryInstance Then
                    Dim obj2 As GeometryInstance = TryCast(Obj, GeometryInstance)
                    If Not obj2 Is Nothing Then
                        For Each ob In obj2.SymbolGeometry
                            Sol = TryCast(ob, Solid)
                            If Not Sol Is Nothing AndAlso Sol.Faces.Size <> 0 AndAlso Sol.Edges.Size <> 0 Then
                                For Each fc As Face In Sol.Faces
                                    PlaFc = TryCast(fc, PlanarFace)
                                    If PlaFc IsNot Nothing Then
                                        FaceLst.Add(fc)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If
        Return FaceLst
    End Function

    ''' <summary>
    ''' Returns Nothing unless there are more than two connectors. It takes the first pair of
    ''' connectors with different owners whose origins pass IsIdenticalTwoAxisXYZ, then takes a
    ''' connector from a third owner and returns the closest point to its origin on the bounded
    ''' segment joining the pair.
    ''' </summary>
    Public Shared Function IntersectionByTwoPointIdenticalTwoAoxisLine(elem As Element) As XYZ
        Dim ptop As XYZ = Nothing
        Dim PlanarFacelst As List(Of PlanarFace) = GetInstanceGeometry_PlanarFace(elem)
        Dim lst As List(Of Connector) = PipeElemCommonClass.ConnectorWhereList(elem, Nothing)
        If lst.Count > 2 Then
            Dim TargetConnector As Connector = Nothing
            Dim TargetSameConnector As Connector = Nothing
            For index = 0 To lst.Count - 1
                Dim con As Connector = lst(index)
                ' Exit For only leaves this inner loop; the check below then stops the outer scan,
                ' so the earliest matching pair in list order wins.
                For Each item In lst.Where(Function(x) x.Owner.Id <> con.Owner.Id)
                    If PipeElemCommonClass.IsIdenticalTwoAxisXYZ(con.Origin, item.Origin) Then
                        TargetSameConnector = item
                        TargetConnector = con
                        Exit For
                    End If
                Next
                If TargetConnector IsNot Nothing AndAlso TargetSameConnector IsNot Nothing Then
                    Exit For
                End If
            Next
            If TargetConnector Is Nothing OrElse TargetSameConnector Is Nothing Then Return ptop
            ' Connectors belonging to either paired owner are excluded, leaving only candidates
            ' from other owners.
            Dim lst2 As List(Of Connector) = lst.Where(Function(x) x.Owner.Id <> TargetConnector.Owner.Id AndAlso x.Owner.Id <> TargetSameConnector.Owner.Id).ToList
            If lst2.Count = 0 Then Return ptop
            ' With several candidates, the one whose owner has the highest integer Id is used, so
            ' the choice does not depend on list order.
            If lst2.Count > 1 Then
                lst2 = (From p In lst2
                        Order By p.Owner.Id.IntegerValue Descending).ToList
            End If
            ' The pair's origins must lie far enough apart for Line.CreateBound. Projecting onto a
            ' bound line clamps the result to the segment's endpoints.
            Dim projLine As Line = Line.CreateBound(TargetConnector.Origin, TargetSameConnector.Origin)
            Dim ui As IntersectionResult = projLine.Project(lst2(0).Origin)
            ptop = ui.XYZPoint
        End If
        Return ptop
    End Function
    ''' <summary>
    ''' Extends (positive outLength) or shortens (negative outLength) a line or arc and places its
    ''' ends at elevation Z. A Z below -9000 means keep the start point's elevation. Curve types
    ''' other than Line and Arc return Nothing.
    ''' </summary>
    Public Shared Function ExtendCurve(ByVal curve As Curve, ByVal outLength As Double, Optional ByVal extendType As Integer = 2, Optional ByVal Z As Double = -9999) As Curve
        '0是向起点延伸；1是向终点延伸;2是向起点、终点延伸
        If Math.Abs(outLength) < 0.0001 AndAlso Z < -9000 Then Return curve
        If Z < -9000 Then Z = curve.GetEndPoint(0).Z
        If outLength < 0 Then
            ' Shortening both ends by more than half the length would invert the curve, so the
            ' original curve is returned unchanged in that case.
            If extendType = 2 AndAlso Math.Abs(outLength) * 2 > curve.Length Then Return curve
        End If
        If curve.GetType() Is GetType(Line) Then
            Dim ln As Line = TryCast(curve, Line)
            ' Direction is a unit vector, so the ends move exactly outLength along the 3D line
            ' before being flattened to Z. Example: (0,0,0)-(10,0,0) with outLength 2 and type 2
            ' gives (-2,0,Z)-(12,0,Z).
            Dim dir As XYZ = ln.Direction
            Dim startPnt As XYZ = XYZ.Zero
            Dim endPnt As XYZ = XYZ.Zero
            If extendType = 0 Then 'start
                startPnt = ln.GetEndPoint(0) - dir * outLength
                endPnt = ln.GetEndPoint(1)
            ElseIf extendType = 1 Then 'end
                startPnt = ln.GetEndPoint(0)
                endPnt = ln.GetEndPoint(1) + dir * outLength
            ElseIf extendType = 2 Then 'all
                startPnt = ln.GetEndPoint(0) - dir * outLength
                endPnt = ln.GetEndPoint(1) + dir * outLength
            End If
            Dim spt As New XYZ(startPnt.X, startPnt.Y, Z)
            Dim ept As New XYZ(endPnt.X, endPnt.Y, Z)
            ' CreateLine returns Nothing if the flattened ends are closer than Precision2, so
            ' callers must handle a Nothing result.
            Dim cl As Line = CreateLine(spt, ept)
            Return cl
        ElseIf curve.GetType() Is GetType(Arc) Then
            Dim arcCurve As Arc = TryCast(curve, Arc)
            Dim arcLen As Double = Math.PI * 2.0 * arcCurve.Radius
            ' Caps the extension so that growing both ends cannot go past the full circle; the cap
            ' also applies when only one end is extended. Example: radius 5, a half circle of
            ' length about 15.71 and outLength 10 exceed the 31.42 circumference, so outLength
            ' becomes 7.85 and ang about 1.57 radians.
            If outLength * 2 + curve.Length > arcLen Then
                outLength = (arcLen - curve.Length) / 2.0
            End If
            Dim ang As Double = (outLength / arcCurve.Radius)
            ' Arc end parameters are angles in radians, so this repeats the cap in angular terms:
            ' each end may grow by at most half of the missing angle.
            If ang * 2 > 2 * Math.PI - (arcCurve.GetEndParameter(1) - arcCurve.GetEndParameter(0)) Then
                ang = (2 * Math.PI - (arcCurve.GetEndParameter(1) - arcCurve.GetEndParameter(0))) / 2
            End If
            Dim center As New XYZ(arcCurve.Center.X, arcCurve.Center.Y, Z)
            Dim iniAng As Double = 0.0
            Dim endAng As Double = 0.0
            If extendType = 0 Then 'start
                iniAng = arcCurve.GetEndParameter(0) - ang
                endAng = arcCurve.GetEndParameter(1)
            ElseIf extendType = 1 Then 'end
                iniAng = arcCurve.GetEndParameter(0)
                endAng = arcCurve.GetEndParameter(1) + ang
            ElseIf extendType = 2 Then 'all
                iniAng = arcCurve.GetEndParameter(0) - ang
                endAng = arcCurve.GetEndParameter(1) + ang
            End If
            Dim cc As Arc = Arc.Create(center, arcCurve.Radius, iniAng, endAng, arcCurve.XDirection, arcCurve.YDirection)
            ' If the arc's plane is tilted, its ends do not lie at Z. Any nonzero difference
            ' causes the arc to be rebuilt through its start, middle and end points projected to
            ' Z.
            If Math.Abs(cc.GetEndPoint(0).Z - Z) > 0 Then
                Dim cp As XYZ = GetCenterPtForCurve(cc)
                cc = Arc.Create(New XYZ(cc.GetEndPoint(0).X, cc.GetEndPoint(0).Y, Z), New XYZ(cc.GetEndPoint(1).X, cc.GetEndPoint(1).Y, Z), New XYZ(cp.X, cp.Y, Z))
            End If
            Return cc
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the non-empty solids of an element's geometry at the default detail level. Top-level
    ''' solids are used if any exist. Only when none exist does it read each GeometryInstance's
    ''' symbol geometry. It returns an empty list for missing or empty geometry.
    ''' </summary>
    Public Shared Function GetSolidFromInstance(doc As Document, elem As Element) As List(Of Solid)
        Dim solidlst As New List(Of Solid)
        Dim sol As Solid = Nothing
        Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
        Dim opt As Options = app.Create.NewGeometryOptions
        opt.ComputeReferences = True
        Dim geom As GeometryElement = elem.Geometry(opt)
        If geom IsNot Nothing AndAlso geom.Count > 0 Then
            Dim isIn As Boolean = False
            For Each obj As GeometryObject In geom
                If TypeOf obj Is Solid Then
                    sol = TryCast(obj, Solid)
                    If sol.Faces.Size <> 0 AndAlso sol.Edges.Size <> 0 Then
                        isIn = True
                        solidlst.Add(sol)
                    End If
                End If
            Next
            If Not isIn Then
                For Each obj As GeometryObject In geom
                    If TypeOf obj Is GeometryInstance Then
                        Dim fs As GeometryInstance = TryCast(obj, GeometryInstance)
                        Dim geom2 As GeometryElement = fs.Symbol.Geometry(opt)
                        If geom2 IsNot Nothing Then
                            ' Applying the instance transform puts the solids in model
                            ' coordinates; without it they would stay in the symbol's own
                            ' coordinate system.
                            geom2 = geom2.GetTransformed(fs.Transform)
                            For Each obj2 As GeometryObject In geom2
                                If TypeOf obj2 Is Solid Then
                                    sol = TryCast(obj2, Solid)
                                    If sol.Faces.Size <> 0 AndAlso sol.Edges.Size <> 0 Then
                                        solidlst.Add(sol)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        Return solidlst
    End Function
    ''' <summary>
    ''' Returns Nothing for points closer than Precision2 instead of building a tiny line.
    ''' </summary>
    Public Shared Function CreateLine(pt0 As XYZ, pt1 As XYZ) As Line
        If pt0.DistanceTo(pt1) < Precision2 Then Return Nothing
        Return Line.CreateBound(pt0, pt1)
    End Function
    ''' <summary>
    ''' Evaluates at normalized parameter 0.5, the middle of the parameter range; for lines and arcs
    ''' this is the midpoint along the length.
    ''' </summary>
    Public Shared Function GetCenterPtForCurve(curve As Curve) As XYZ
        Return curve.Evaluate(0.5, True)
    End Function

End Class
