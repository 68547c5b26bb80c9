' Collects height and plan-geometry data from the elements around a beam, and picks a height for
' that beam. GetYXParam cuts each crossing element's solids against the beam solid. It turns each
' suitable vertical face into a LevelLineGraphy band: a bottom and top height in millimetres plus
' a plan line or arc. GetParallelGirderParam keeps the crossing beams that run parallel to the
' beam in plan, reach its height range and overlap its area. GetZcUpHeight and GetZcUpHeightQD
' choose a height by a configured mode, several modes using the crossing slabs. All of these read
' shared members such as m_doc and m_app, and the height methods also read UpHeight, downheight,
' CurGraphy and curEle.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports CptLib.clsPub
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns every band found on the crossing elements' vertical faces. Through YXParmInter it
    ''' also returns the bands that either come from a solid not sharing volume with curSolid, or
    ''' lie on no vertical face of the crossing element's own solid.
    ''' </summary>
    Private Function GetYXParam(ByVal curEle As Element, ByVal curSolid As Solid, ByVal colCrossYX As Collection, ByRef YXParmInter As Collection) As Collection
        ' Returning here leaves the caller's YXParmInter untouched, because it is only replaced
        ' with a new Collection on the next lines.
        If colCrossYX Is Nothing OrElse colCrossYX.Count = 0 Then Return Nothing
        Dim list As Collection = New Collection
        YXParmInter = New Collection
        Dim QFh As Integer = 0
        ' GetGriderHeight fills QFh by reference. Half of it is passed to GetAreaObj, and because
        ' "/" gives a Double, an odd value such as 301 gives 150.5.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curEle, 0, QFh, m_app)
        Dim g2dSolid As GraphicsBlock = BaseGraphy.GetAreaObj(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle), QFh / 2)
        ' g2dSolid serves only as this gate: without an area object the result is an empty list
        ' rather than Nothing, and YXParmInter is already a new empty Collection.
        If g2dSolid Is Nothing Then Return list
        For Each ele As Element In colCrossYX
            Dim InterSolid As Boolean = False
            Dim solids As Solid() = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            For Each solid As Solid In solids
                ' faceArr holds the faces of the crossing element's own solid, not of the cut
                ' solid. They are used below to test whether a band lies on one of the element's
                ' outer vertical faces.
                Dim faceArr As FaceArray = solid.Faces
                Dim curCuttingSolid As Solid = Intersect.GetIntersectSolid(curSolid, solid)
                ' If the beam solid and this solid share no volume above PRECISION, the whole
                ' crossing solid is used and InterSolid is set. It is cleared again for each of
                ' the element's solids, so only bands from such a solid go straight into
                ' YXParmInter.
                InterSolid = False
                If curCuttingSolid Is Nothing OrElse curCuttingSolid.Volume < PRECISION Then
                    curCuttingSolid = solid
                    InterSolid = True
                End If
                For Each curFace As Face In curCuttingSolid.Faces '取得垂直的面进行高程计算
                    If TypeOf curFace Is PlanarFace Then
                        ' A face counts as vertical when its normal, sampled at parameter (0.5,
                        ' 0.5), has a Z part under 0.1 in size.
                        If Math.Abs(CType(curFace, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then
                            ' These start values are sentinels. A band is only stored when curline
                            ' was set, which happens only after at least one horizontal edge has
                            ' replaced them.
                            Dim abcMinheight As Double = 2.147483647E+09
                            Dim abcMaxheight As Double = -2.147483647E+09
                            Dim curline As PolyLineBlock = Nothing
                            ' curInt counts every straight edge of the face, whatever its
                            ' direction. Curved edges are not counted, so a face with four
                            ' straight edges plus an arc still passes the check below.
                            Dim curInt As Integer = 0
                            For Each curEdgeArr As EdgeArray In curFace.EdgeLoops
                                For Each curEdge As Edge In curEdgeArr
                                    Dim curline1 As Curve = curEdge.AsCurve
                                    If TypeOf curline1 Is Line Then
                                        Dim line1 As Line = CType(curline1, Line)
                                        curInt = curInt + 1
                                        If Math.Abs(line1.Direction.Z) < 0.1 Then
                                            ' A horizontal edge has the same Z at both ends, so
                                            ' its start point is enough. Multiplying by 304.8
                                            ' turns feet into millimetres: edges at Z 10 ft and 11
                                            ' ft give 3048 and 3352.8.
                                            Dim abchei As Double = line1.GetEndPoint(0).Z * 304.8
                                            If abcMinheight > abchei Then
                                                abcMinheight = abchei
                                            End If
                                            If abcMaxheight < abchei Then
                                                abcMaxheight = abchei
                                            End If
                                            ' Only the first horizontal edge found gives the plan
                                            ' line. Its X and Y go through
                                            ' Unit.CovertToMilliMeters, while Z above is scaled by
                                            ' 304.8 directly.
                                            If curline Is Nothing Then
                                                Dim ptarr(1) As PointDouble
                                                ptarr(0).X = Unit.CovertToMilliMeters(line1.GetEndPoint(0).X)
                                                ptarr(0).Y = Unit.CovertToMilliMeters(line1.GetEndPoint(0).Y)
                                                ptarr(1).X = Unit.CovertToMilliMeters(line1.GetEndPoint(1).X)
                                                ptarr(1).Y = Unit.CovertToMilliMeters(line1.GetEndPoint(1).Y)
                                                curline = LayerObjectClass.ConstructGraphy(ptarr(0), ptarr(1))
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' A band is kept only for a face bounded by exactly four straight
                            ' edges, such as a rectangle. For example, a vertical rectangle whose
                            ' edges lie at 3048 and 3352.8 yields downheight 3048 and upheight
                            ' 3352.8.
                            If curInt = 4 AndAlso curline IsNot Nothing Then
                                Dim structframpar As LevelLineGraphy
                                structframpar.downheight = abcMinheight
                                structframpar.upheight = abcMaxheight
                                structframpar.elem = ele
                                structframpar.lineGraphy = curline
                                list.Add(structframpar)
                                If InterSolid Then
                                    YXParmInter.Add(structframpar)
                                Else
                                    ' bv turns True if any vertical planar face of the crossing
                                    ' solid meets this face along a curve that IsCurveOnFacePath
                                    ' places on that face. Such bands stay out of YXParmInter.
                                    Dim bv As Boolean = False
                                    For Each facef As Face In faceArr
                                        Dim resultCurve As Curve = Nothing
                                        If TypeOf facef Is PlanarFace AndAlso Math.Abs(CType(facef, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then
                                            ' Intersect fills resultCurve by reference; the check
                                            ' on the next line decides whether the curve found
                                            ' counts.
                                            facef.Intersect(curFace, resultCurve)
                                            If UnregularGirder.IsCurveOnFacePath(resultCurve, facef) Then
                                                bv = True
                                            End If
                                        End If
                                    Next
                                    If Not bv Then
                                        YXParmInter.Add(structframpar)
                                    End If
                                End If
                            End If
                        End If
                    ElseIf TypeOf curFace Is CylindricalFace Then
                        ' Curved vertical faces are handled like the planar ones, but their plan
                        ' shape is an arc taken from the horizontal arc edges.
                        Dim abcMinheight As Double = 2.147483647E+09
                        Dim abcMaxheight As Double = -2.147483647E+09
                        Dim GirderArcblock As ArcBlock = Nothing
                        Dim curInt As Integer = 0
                        For Each curEdgeArr As EdgeArray In curFace.EdgeLoops
                            For Each curEdge As Edge In curEdgeArr
                                Dim curline As Curve = curEdge.AsCurve
                                ' Unlike the planar branch, every edge is counted here, straight
                                ' or curved, before the arc test.
                                curInt = curInt + 1
                                If TypeOf curline Is Arc Then
                                    Dim arc As Arc = CType(curline, Arc)
                                    ' Only arcs whose normal is vertical within 1e-5, that is arcs in a
                                    ' horizontal plane, give heights. Every edge still counts
                                    ' toward curInt, so the face needs exactly four edges in all.
                                    If Math.Abs(arc.Normal.Z) < 1 - 0.00001 Then Continue For
                                    Dim abchei As Double = arc.GetEndPoint(0).Z * 304.8
                                    If abcMinheight > abchei Then
                                        abcMinheight = abchei
                                    End If
                                    If abcMaxheight < abchei Then
                                        abcMaxheight = abchei
                                    End If
                                    ' Only the first horizontal arc gives the plan shape. Its
                                    ' centre and radius go through Unit.CovertToMilliMeters.
                                    If GirderArcblock Is Nothing Then
                                        Dim CentPoint As PointDouble
                                        Dim StartAngle As Double
                                        Dim EndAngle As Double
                                        GirderArcblock = New ArcBlock
                                        CentPoint.X = Unit.CovertToMilliMeters(arc.Center.X)
                                        CentPoint.Y = Unit.CovertToMilliMeters(arc.Center.Y)
                                        Dim RadiL As Double = Unit.CovertToMilliMeters(arc.Radius)
                                        StartAngle = 0 : EndAngle = 0
                                        ' TransAngle fills StartAngle and EndAngle by reference
                                        ' from the Revit arc, before the ArcBlock is built from
                                        ' centre, radius and those angles.
                                        RevitCXConversionLib.TransformGraphy.TransAngle(arc, StartAngle, EndAngle)
                                        GirderArcblock = LayerObjectClass.ConstructGraphy1(CentPoint, RadiL, StartAngle, EndAngle)
                                    End If
                                End If
                            Next
                        Next
                        ' As in the planar branch, the face needs exactly four edges in total, and
                        ' at least one horizontal arc.
                        If curInt = 4 AndAlso GirderArcblock IsNot Nothing Then
                            Dim structframpar As LevelLineGraphy
                            structframpar.downheight = abcMinheight
                            structframpar.upheight = abcMaxheight
                            structframpar.elem = ele
                            structframpar.lineGraphy = GirderArcblock
                            list.Add(structframpar)
                            If InterSolid Then
                                YXParmInter.Add(structframpar)
                            Else
                                ' Same rule as for planar faces: the band goes into YXParmInter
                                ' unless it lies on a vertical face of the crossing element's own
                                ' solid.
                                Dim bv As Boolean = False
                                For Each facef As Face In faceArr
                                    Dim resultCurve As Curve = Nothing
                                    If TypeOf facef Is PlanarFace AndAlso Math.Abs(CType(facef, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then
                                        facef.Intersect(curFace, resultCurve)
                                        If UnregularGirder.IsCurveOnFacePath(resultCurve, facef) Then
                                            bv = True
                                        End If
                                    End If
                                Next
                                If Not bv Then
                                    YXParmInter.Add(structframpar)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Next
        ' A crossing element can add several bands, one per suitable face of each of its solids,
        ' so the list may hold more entries than colCrossYX.
        Return list
    End Function
    ''' <summary>
    ''' 获取平行的梁的信息
    ''' </summary>
    ''' <param name="curEle">当前梁</param>
    ''' <param name="colCrossGirder">与当前梁有交集的梁集合</param>
    ''' <param name="colParallelGirder">平行梁ID集合</param>
    ''' <returns>集合类型 Collection（Of OverObjClass)</returns>
    ''' <remarks></remarks>
    Private Function GetParallelGirderParam(ByVal curEle As Element, ByVal colCrossGirder As Collection, ByRef colParallelGirder As Collection) As Collection
        If colCrossGirder Is Nothing Then Return Nothing
        Dim retColl As New Collection
        Dim curUHei As Double = 0
        Dim curDHei As Double = 0
        ' GetQFAbsoluteUDHeight fills the bottom (curDHei) and top (curUHei) of the current beam
        ' by reference.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, curDHei, curUHei)
        Dim curModelBlock As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
        If curModelBlock Is Nothing Then Return Nothing
        Dim textPt As PointDouble = New CadLib.PointDouble
        Dim textPt2 As PointDouble = New CadLib.PointDouble
        ' The begin and end points of the beam's plan graphic give its direction for the parallel
        ' test below.
        curModelBlock.GetBegEndPoint(textPt, textPt2)
        Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(curEle)
        For Each crossGirder As Element In colCrossGirder
            Dim crosstextPt As PointDouble = New CadLib.PointDouble
            Dim crosstextPt2 As PointDouble = New CadLib.PointDouble
            Dim CrossUPHei As Double = 0
            Dim crossDHei As Double = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirder, crossDHei, CrossUPHei)
            Dim Height As Double = 0
            Dim bv = IsCross(curUHei, curDHei, CrossUPHei, crossDHei, Height)
            ' A crossing beam is considered when IsCross reports an overlap of height ranges. It
            ' is also considered when the current beam's bottom is at or below the crossing beam's
            ' top, so crossing beams lying wholly above the current beam are still considered.
            If bv OrElse curDHei <= CrossUPHei Then
                Dim crModelBlock As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder)
                If crModelBlock Is Nothing Then Continue For
                crModelBlock.GetBegEndPoint(crosstextPt, crosstextPt2)
                ' Plan direction is compared only from the two end points of each graphic, so the
                ' parallel test ignores the graphic's shape between them.
                If ComponentMath.IsParallel(textPt, textPt2, crosstextPt, crosstextPt2) Then
                    Dim crossGirderAreaObj As GraphicsBlock = ConstructGirderAreaObj(crossGirder)
                    If crossGirderAreaObj IsNot Nothing Then
                        ' Both area objects come from ConstructGirderAreaObj, so overlap is judged
                        ' on the same kind of outline for both beams.
                        If OverlayClass.IsOverGraphy(girderAreaObj, crossGirderAreaObj) Then
                            Dim obj As New CptLib.OverObjClass
                            obj.id = crossGirder.Id.IntegerValue
                            obj.obj = crossGirderAreaObj
                            obj.upHeight = CrossUPHei
                            obj.downHeight = crossDHei
                            ' Both collections are keyed by the element id. Adding a key already
                            ' present raises an error, so a beam listed twice in colCrossGirder,
                            ' or an id already in colParallelGirder, stops the method.
                            ' colParallelGirder must already exist, because it is never created
                            ' here.
                            retColl.Add(obj, crossGirder.Id.IntegerValue)
                            colParallelGirder.Add(crossGirder.Id.IntegerValue, crossGirder.Id.IntegerValue)
                        End If
                    End If
                End If
            End If
        Next
        Return retColl
    End Function
    ''' <summary>
    ''' Picks a height for elem by the mode stored under Name_zcbgz. Several modes read UpHeight,
    ''' downheight, CurGraphy and curEle, which are class members rather than values derived from
    ''' elem. The Double results are narrowed to Integer on return, which rounds to the nearest
    ''' whole millimetre.
    ''' </summary>
    Private Function GetZcUpHeight(ByVal elem As Element, ByVal colCrossFloor As Collection, ByVal listLevels As List(Of Element)) As Integer
        ' Elements for which IsDLL is true skip mode handling and always get downheight.
        If IsDLL(elem) Then Return downheight
        Dim zcbgzValue As CptLib.CalcMethod = GetMethodValue(Name_zcbgz)
        ' AreaObj is built even for modes that never use it; only the Name_beamTop case tests slab
        ' overlap against it.
        Dim AreaObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        Select Case zcbgzValue.mode
            Case Name_beamTop
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return downheight
                Dim boardBottomArea As GraphicsBlock = Nothing
                Dim totalZcbg As Double = 0
                Dim Num As Integer = 0
                ' Each slab must pass the height overlap test with IsCross and then the plan
                ' overlap test against its bottom area, before it adds a value.
                For Each boardElem As Element In colCrossFloor
                    Dim bottomHeight As Double = 0
                    Dim upperHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardElem, bottomHeight, upperHeight)
                    Dim Height As Integer = 0
                    Dim bv = IsCross(UpHeight, downheight, bottomHeight, upperHeight, Height)
                    If bv Then
                        boardBottomArea = BaseGraphy.GetBoardBottomAreaObj(boardElem)
                        If boardBottomArea Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy1(AreaObj, boardBottomArea) Then
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, boardElem, False)
                            Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, boardElem)
                            Dim tmpZCBG As Double = 0
                            ' A factor xs of 1 (within 1e-5) uses the slab top. Any other factor
                            ' needs a real solid intersection with curEle, and then uses the
                            ' mid-height minus ply / xs / 2.
                            If Math.Abs(xs - 1) < 0.00001 Then
                                tmpZCBG = upperHeight
                            Else
                                If Intersect.IsSolidIntersect(curEle, boardElem) = False Then Continue For
                                ' Example: bottom 2880, top 3000, ply 120, xs 2 gives 2940 − 30 =
                                ' 2910. With a second slab whose xs is 1 and top is 3000, the
                                ' average is 2955.
                                tmpZCBG = (upperHeight + bottomHeight) / 2 - ply / xs / 2
                            End If
                            Num = Num + 1
                            totalZcbg = totalZcbg + tmpZCBG
                        End If
                    End If
                Next
                ' When no slab qualified, the result falls back to downheight, as it does when
                ' colCrossFloor is empty.
                If Num = 0 Then Return downheight
                Return totalZcbg / Num
            Case Name_membotton
                Return UpHeight
            Case Name_beamelevation
                Return downheight
            Case Name_beamBotton
                ' Reads a built-in parameter from the element that Elevation.GetElementElevation
                ' returns for elem and listLevels. The value is converted from feet to millimetres
                ' by 304.8.
                Return Elevation.GetElementElevation(m_doc, elem, listLevels).Parameter(CType(-1007102, BuiltInParameter)).AsDouble * 304.8
            Case Name_membotton1
                ' An empty or missing slab collection gives UpHeight here, whereas the
                ' Name_beamTop case falls back to downheight.
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return UpHeight
                ' The highest value wins. If no slab qualifies, the result is UpHeight.
                Dim maxbcxg As Double = Double.MinValue
                Dim boardBottomArea As GraphicsBlock = Nothing
                For Each boardElem As Element In colCrossFloor
                    Dim bottomHeight As Double = 0
                    Dim upperHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardElem, bottomHeight, upperHeight)
                    Dim Height As Integer = 0
                    Dim bv = IsCross(UpHeight, downheight, bottomHeight, upperHeight, Height)
                    If bv Then
                        boardBottomArea = BaseGraphy.GetBoardBottomAreaObj(boardElem)
                        If boardBottomArea Is Nothing Then Continue For
                        ' This case tests plan overlap against CurGraphy, not against AreaObj as
                        ' the Name_beamTop case does.
                        If OverlayClass.IsOverGraphy1(CurGraphy, boardBottomArea) Then
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, boardElem, False)
                            Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, boardElem)
                            Dim tmpbcxg As Double = 0
                            ' The factor rule mirrors Name_beamTop but on the other side. A factor
                            ' of 1 uses the slab bottom; otherwise the mid-height plus ply / xs /
                            ' 2 is used. For bottom 2880, top 3000, ply 120, xs 2 that gives 2940
                            ' + 30 = 2970.
                            If Math.Abs(xs - 1) < 0.00001 Then
                                tmpbcxg = bottomHeight
                            Else
                                If Intersect.IsSolidIntersect(curEle, boardElem) = False Then Continue For
                                tmpbcxg = (upperHeight + bottomHeight) / 2 + ply / xs / 2
                            End If
                            If tmpbcxg > maxbcxg Then
                                maxbcxg = tmpbcxg
                            End If
                        End If
                    End If
                Next
                If maxbcxg = Double.MinValue Then Return UpHeight
                Return maxbcxg
            ' A mode matching none of the named cases yields 0.
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Same height selection as GetZcUpHeight, case for case. The only difference is that the mode
    ''' is read through GetMethodQDValue, so the two can give different results for the same
    ''' element.
    ''' </summary>
    Private Function GetZcUpHeightQD(ByVal elem As Element, ByVal colCrossFloor As Collection, ByVal listLevels As List(Of Element)) As Integer
        If IsDLL(elem) Then Return downheight
        ' The mode comes from GetMethodQDValue, under the same Name_zcbgz key used by
        ' GetZcUpHeight.
        Dim zcbgzValue As CptLib.CalcMethod = GetMethodQDValue(Name_zcbgz)
        Dim AreaObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        Select Case zcbgzValue.mode
            Case Name_beamTop
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return downheight
                Dim boardBottomArea As GraphicsBlock = Nothing
                Dim totalZcbg As Double = 0
                Dim Num As Integer = 0
                For Each boardElem As Element In colCrossFloor
                    Dim bottomHeight As Double = 0
                    Dim upperHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardElem, bottomHeight, upperHeight)
                    Dim Height As Integer = 0
                    Dim bv = IsCross(UpHeight, downheight, bottomHeight, upperHeight, Height)
                    If bv Then
                        boardBottomArea = BaseGraphy.GetBoardBottomAreaObj(boardElem)
                        If boardBottomArea Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy1(AreaObj, boardBottomArea) Then
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, boardElem, False)
                            Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, boardElem)
                            Dim tmpZCBG As Double = 0
                            If Math.Abs(xs - 1) < 0.00001 Then
                                tmpZCBG = upperHeight
                            Else
                                ' As in GetZcUpHeight, a slab whose factor is not 1 counts only if
                                ' its solid really intersects curEle.
                                If Intersect.IsSolidIntersect(curEle, boardElem) = False Then Continue For
                                tmpZCBG = (upperHeight + bottomHeight) / 2 - ply / xs / 2
                            End If
                            Num = Num + 1
                            totalZcbg = totalZcbg + tmpZCBG
                        End If
                    End If
                Next
                If Num = 0 Then Return downheight
                Return totalZcbg / Num
            Case Name_membotton
                Return UpHeight
            Case Name_beamelevation
                Return downheight
            Case Name_beamBotton
                Return Elevation.GetElementElevation(m_doc, elem, listLevels).Parameter(CType(-1007102, BuiltInParameter)).AsDouble * 304.8
            Case Name_membotton1
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return UpHeight
                Dim maxbcxg As Double = Double.MinValue
                Dim boardBottomArea As GraphicsBlock = Nothing
                For Each boardElem As Element In colCrossFloor
                    Dim bottomHeight As Double = 0
                    Dim upperHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardElem, bottomHeight, upperHeight)
                    Dim Height As Integer = 0
                    Dim bv = IsCross(UpHeight, downheight, bottomHeight, upperHeight, Height)
                    If bv Then
                        boardBottomArea = BaseGraphy.GetBoardBottomAreaObj(boardElem)
                        If boardBottomArea Is Nothing Then Continue For
                        ' Plan overlap is tested against CurGraphy here as well, and slabs that
                        ' fail it are skipped without affecting maxbcxg.
                        If OverlayClass.IsOverGraphy1(CurGraphy, boardBottomArea) Then
                            Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, boardElem, False)
                            Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, boardElem)
                            Dim tmpbcxg As Double = 0
                            If Math.Abs(xs - 1) < 0.00001 Then
                                tmpbcxg = bottomHeight
                            Else
                                If Intersect.IsSolidIntersect(curEle, boardElem) = False Then Continue For
                                tmpbcxg = (upperHeight + bottomHeight) / 2 + ply / xs / 2
                            End If
                            If tmpbcxg > maxbcxg Then
                                maxbcxg = tmpbcxg
                            End If
                        End If
                    End If
                Next
                ' If no slab passed every test, maxbcxg is still Double.MinValue and the result is
                ' UpHeight.
                If maxbcxg = Double.MinValue Then Return UpHeight
                Return maxbcxg
            Case Else
                Return 0
        End Select
    End Function
End Class
