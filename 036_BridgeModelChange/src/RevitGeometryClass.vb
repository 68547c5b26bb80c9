' Turns the top faces of floors, ceilings, footprint roofs and extrusion roofs into CadLib
' graphics in millimetres. GetMaxGraphy drives the path: GetHostObjectTopFace supplies the faces,
' and GetFaceEdgesToLineArc takes the curves of one edge loop per face. GetGraphyByObjs then
' converts each Line, Arc or HermiteSpline into a polyline or arc block, and the combined blocks
' go to CADCommGraphyClass.GetCloseGraphy, whose first result is returned. Coordinates are
' projected onto XY, dropping Z, and feet become millimetres either through
' Unit.CovertToMilliMeters or by multiplying by 304.8.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports GraphicsMathLib
Imports FuncIxreVik
Imports CadLib


Public Class RevitGeometryClass

    ''' <summary>
    ''' Any other element type yields an empty list, and references whose geometry does not resolve
    ''' to a face are skipped.
    ''' </summary>
    Public Shared Function GetHostObjectTopFace(ByVal elem As Element) As List(Of Face)
        Dim sobjBottomFace As List(Of Face) = New List(Of Face)
        If TypeOf (elem) Is Autodesk.Revit.DB.Floor OrElse TypeOf (elem) Is Autodesk.Revit.DB.Ceiling OrElse TypeOf (elem) Is Autodesk.Revit.DB.FootPrintRoof OrElse TypeOf (elem) Is Autodesk.Revit.DB.ExtrusionRoof Then
            Dim refers As IList(Of Reference) = Nothing
            refers = HostObjectUtils.GetTopFaces((CType(elem, Autodesk.Revit.DB.HostObject)))
            If refers IsNot Nothing AndAlso refers.Count > 0 Then
                For Each refer In refers
                    Dim bottomFace As Face = elem.GetGeometryObjectFromReference(refer)
                    If bottomFace IsNot Nothing Then
                        sobjBottomFace.Add(bottomFace)
                    End If
                Next
            End If

        End If
        Return sobjBottomFace
    End Function
    ''' <summary>
    ''' Applies the same type filter and face check as GetHostObjectTopFace but keeps the
    ''' references, so both lists hold matching entries in the same order.
    ''' </summary>
    Public Shared Function GetHostObjectTopFaceReference(ByVal elem As Element) As List(Of Reference)
        Dim sobjBottomFace As List(Of Reference) = New List(Of Reference)
        If TypeOf (elem) Is Autodesk.Revit.DB.Floor OrElse TypeOf (elem) Is Autodesk.Revit.DB.Ceiling OrElse TypeOf (elem) Is Autodesk.Revit.DB.FootPrintRoof OrElse TypeOf (elem) Is Autodesk.Revit.DB.ExtrusionRoof Then
            Dim refers As IList(Of Reference) = Nothing
            refers = HostObjectUtils.GetTopFaces((CType(elem, Autodesk.Revit.DB.HostObject)))
            If refers IsNot Nothing AndAlso refers.Count > 0 Then
                For Each refer In refers
                    Dim bottomFace As Face = elem.GetGeometryObjectFromReference(refer)
                    If bottomFace IsNot Nothing Then
                        sobjBottomFace.Add(refer)
                    End If
                Next
            End If

        End If
        Return sobjBottomFace
    End Function

    Public Shared Function GetMaxGraphy(elem As Element) As GraphicsBlock
        Dim bottomFaces = GetHostObjectTopFace(elem)

        Dim lis_GraphicsBlock As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
        Dim objcol As Collection = New Collection
        For Each bottomFace In bottomFaces
            If bottomFace Is Nothing Then Return Nothing
            ' From each face, only the first edge loop that yields a supported curve is used;
            ' faces giving no curves add nothing.
            objcol = GetFaceEdgesToLineArc(bottomFace)
            If objcol Is Nothing OrElse objcol.Count = 0 Then
                Continue For
            Else
                Dim ag = GetGraphyByObjs(objcol)
                lis_GraphicsBlock.AddRange(ag)
            End If
        Next
        ' Blocks from all faces are pooled before GetCloseGraphy runs. Its first entry is the
        ' result, and Nothing comes back when it returns an empty or null list.
        Dim list = RebarChange.CADCommGraphyClass.GetCloseGraphy(lis_GraphicsBlock, True)
        If list IsNot Nothing AndAlso list.Count > 0 Then
            Return list.First
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Walks the face's edge loops in the order Revit reports them and returns as soon as one loop
    ''' has produced at least one Line, Arc or HermiteSpline, so later loops of that face are
    ''' ignored. Edges of other curve kinds are skipped, and an empty Collection is returned when no
    ''' loop yields anything.
    ''' </summary>
    Public Shared Function GetFaceEdgesToLineArc(ByVal face As Face) As Collection
        Dim objs As Collection = New Collection
        Dim faceiterator As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
        Dim edgs As EdgeArray
        While faceiterator.MoveNext()
            If TypeOf (faceiterator.Current) Is EdgeArray Then
                edgs = faceiterator.Current
                If edgs IsNot Nothing Then
                    For Each edg As Edge In edgs
                        Dim edgeCurve = edg.AsCurve
                        If TypeOf (edgeCurve) Is Line Then
                            objs.Add(CType(edgeCurve, Line))
                        ElseIf TypeOf (edgeCurve) Is Arc Then
                            objs.Add(CType(edgeCurve, Arc))
                        ElseIf TypeOf (edgeCurve) Is HermiteSpline Then
                            objs.Add(CType(edgeCurve, HermiteSpline))
                        End If
                    Next
                End If
            End If

            ' This check runs after each whole loop, so a loop is always read completely before
            ' returning.
            If (objs.Count > 0) Then
                Return objs
            End If
        End While
        Return objs
    End Function


    ''' <summary>
    ''' Converts a 1-based VB Collection of Revit curves into graphics blocks. An empty or null
    ''' collection gives an empty list, and items that are not a Line, Arc or HermiteSpline are left
    ''' out. The single-item and multi-item branches convert in the same way.
    ''' </summary>
    Public Shared Function GetGraphyByObjs(ByVal ObjCol As Collection) As List(Of GraphicsBlock)
        Dim lb As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then Return lb
        If ObjCol.Count = 1 Then
            If TypeOf (ObjCol(1)) Is Line Then
                Dim lineObj As Line = CType(ObjCol(1), Line)
                Dim pts(1) As PointDouble
                ' Line endpoints are converted to millimetres using X and Y only, so a line rising
                ' in Z is flattened onto the plan.
                pts(0).X = Unit.CovertToMilliMeters(lineObj.GetEndPoint(0).X)
                pts(0).Y = Unit.CovertToMilliMeters(lineObj.GetEndPoint(0).Y)
                pts(1).X = Unit.CovertToMilliMeters(lineObj.GetEndPoint(1).X)
                pts(1).Y = Unit.CovertToMilliMeters(lineObj.GetEndPoint(1).Y)
                lb.Add(CType(LayerObjectClass.ConstructGraphy(pts(0), pts(1)), CadLib.PolyLineBlock))
                Return lb
            ElseIf TypeOf (ObjCol(1)) Is Arc Then
                Dim arcObj As Arc = CType(ObjCol(1), Arc)
                Dim arcb As ArcBlock = New ArcBlock
                Dim pt As PointDouble
                pt.X = Unit.CovertToMilliMeters(arcObj.Center.X)
                pt.Y = Unit.CovertToMilliMeters(arcObj.Center.Y)
                ' Centre and radius are converted to millimetres. s and e start at zero and are
                ' handed, with the arc, to TransAngle before ConstructGraphy receives them.
                Dim r As Double = Unit.CovertToMilliMeters(arcObj.Radius)
                Dim s As Double = 0
                Dim e As Double = 0
                RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, s, e)
                If ComponentMath.IsPtDblNothing(pt) Then ComponentMath.ConstructPointdouble(pt)
                arcb = LayerObjectClass.ConstructGraphy(pt, r, s, e)
                lb.Add(arcb)
                Return lb
            ElseIf TypeOf (ObjCol(1)) Is HermiteSpline Then
                Dim doArc As ArcBlock = New ArcBlock
                Dim doline As HermiteSpline = CType(ObjCol(1), HermiteSpline)
                ' Splines go through GetLineOrArc_Curev, which builds a three-point graphic
                ' through the start, middle and end.
                doArc = GetLineOrArc_Curev(doline)
                lb.Add(doArc)
                Return lb
            End If
        Else
            Dim lines As CadLib.PolyLineBlock() = Nothing
            Dim arcs As ArcBlock() = Nothing
            Dim obj As GraphicsBlock() = Nothing
            ' VB Collection indexing starts at 1, hence the loop from 1 to Count.
            For i As Integer = 1 To ObjCol.Count
                If TypeOf (ObjCol(i)) Is Line Then
                    Dim lineObj As Line = CType(ObjCol(i), Line)
                    Dim pts(1) As PointDouble
                    pts(0).X = Unit.CovertToMilliMeters(lineObj.GetEndPoint(0).X)
                    pts(0).Y = Unit.CovertToMilliMeters(lineObj.GetEndPoint(0).Y)
                    pts(1).X = Unit.CovertToMilliMeters(lineObj.GetEndPoint(1).X)
                    pts(1).Y = Unit.CovertToMilliMeters(lineObj.GetEndPoint(1).Y)
                    lb.Add(LayerObjectClass.ConstructGraphy(pts(0), pts(1)))
                ElseIf TypeOf (ObjCol(i)) Is Arc Then
                    Dim arcObj = CType(ObjCol(i), Arc)
                    Dim arcb = New ArcBlock
                    Dim pt As PointDouble
                    pt.X = Unit.CovertToMilliMeters(arcObj.Center.X)
                    pt.Y = Unit.CovertToMilliMeters(arcObj.Center.Y)
                    Dim r As Double = Unit.CovertToMilliMeters(arcObj.Radius)
                    Dim s As Double = 0
                    Dim e As Double = 0
                    RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, s, e)
                    If ComponentMath.IsPtDblNothing(pt) Then ComponentMath.ConstructPointdouble(pt)
                    lb.Add(LayerObjectClass.ConstructGraphy(pt, r, s, e))
                ElseIf TypeOf (ObjCol(i)) Is HermiteSpline Then
                    Dim doArc = New ArcBlock
                    Dim doline As HermiteSpline = CType(ObjCol(i), HermiteSpline)
                    lb.Add(GetLineOrArc_Curev(doline))
                End If
            Next
        End If
        Return lb
    End Function


    ''' <summary>
    ''' Returns a single graphic for one curve, converting feet to millimetres with the factor
    ''' 304.8, so a 2 ft radius becomes 609.6 mm. Curve types other than Arc, Line, HermiteSpline
    ''' and Ellipse give Nothing.
    ''' </summary>
    Public Shared Function GetLineOrArc_Curev(ByVal Curve As Curve) As GraphicsBlock
        Dim obj As GraphicsBlock = Nothing
        If TypeOf (Curve) Is Arc Then
            Dim arcCurve As Arc = CType(Curve, Arc)
            Dim r As Double = arcCurve.Radius * 304.8
            Dim pt As XYZ = arcCurve.Center
            Dim xypt As PointDouble = New PointDouble(pt.X * 304.8, pt.Y * 304.8)
            ' A bound arc's end parameters pass through TransAngle before the angled arc is built;
            ' an unbound arc becomes a full circle from centre and radius.
            If arcCurve.IsBound Then
                Dim s As Double = arcCurve.GetEndParameter(0)
                Dim e As Double = arcCurve.GetEndParameter(1)
                RevitCXConversionLib.TransformGraphy.TransAngle(arcCurve, s, e)
                obj = LayerObjectClass.ConstructGraphy(xypt, r, s, e)
            Else
                obj = LayerObjectClass.ConstructGraphy(xypt, r)
            End If
        ElseIf TypeOf (Curve) Is Line Then
            Dim pt1 As PointDouble = New PointDouble(Curve.GetEndPoint(0).X * 304.8, Curve.GetEndPoint(0).Y * 304.8)
            Dim pt2 As PointDouble = New PointDouble(Curve.GetEndPoint(1).X * 304.8, Curve.GetEndPoint(1).Y * 304.8)
            obj = LayerObjectClass.ConstructGraphy(pt1, pt2)
        ElseIf TypeOf (Curve) Is HermiteSpline Then
            Dim hermiteSplineCurve As HermiteSpline = CType(Curve, HermiteSpline)
            Dim startPt As XYZ = hermiteSplineCurve.GetEndPoint(0)
            Dim endPt As XYZ = hermiteSplineCurve.GetEndPoint(1)
            ' Evaluate with normalized 0.5 takes the point halfway in parameter, which need not be
            ' halfway along the curve's length.
            Dim midPt As XYZ = hermiteSplineCurve.Evaluate(0.5, True)
            Dim doStart As PointDouble = XYZTransPoint(startPt)
            Dim doEnd As PointDouble = XYZTransPoint(endPt)
            Dim doMid As PointDouble = XYZTransPoint(midPt)
            obj = LayerObjectClass.ConstructGraphy(doStart, doEnd, doMid)
        ElseIf TypeOf (Curve) Is Ellipse Then
            ' An ellipse is replaced by the circular arc through its two endpoints and its
            ' parameter midpoint, so the result only approximates the ellipse's shape.
            Dim arcCurve As Arc = Arc.Create(Curve.GetEndPoint(0), Curve.GetEndPoint(1), Curve.Evaluate(0.5, True))
            Dim r As Double = arcCurve.Radius * 304.8
            Dim pt As XYZ = arcCurve.Center
            Dim xypt As PointDouble = New PointDouble(pt.X * 304.8, pt.Y * 304.8)

            If arcCurve.IsBound Then
                Dim s As Double = arcCurve.GetEndParameter(0)
                Dim e As Double = arcCurve.GetEndParameter(1)
                RevitCXConversionLib.TransformGraphy.TransAngle(arcCurve, s, e)
                obj = LayerObjectClass.ConstructGraphy(xypt, r, s, e)
            Else
                obj = LayerObjectClass.ConstructGraphy(xypt, r)
            End If
        End If
        Return obj
    End Function


    ''' <summary>
    ''' Projects onto the XY plane and converts feet to millimetres, so (1, 2, 3) becomes (304.8,
    ''' 609.6).
    ''' </summary>
    Public Shared Function XYZTransPoint(ByVal xyz As XYZ) As PointDouble
        Dim pt As PointDouble
        pt = New PointDouble(xyz.X * 304.8, xyz.Y * 304.8)
        Return pt
    End Function


End Class
