' Turns Revit element and solid geometry into 2D GraphicsBlock shapes and answers layout questions
' about them. The height-based functions share one pipeline.
' CalcGeometry3D.GetAllTopBottomEdgeColCol yields edge loops, and GetGraphyAndZValueByEdgeColCol
' turns each loop into a shape, storing it in a flat 1-based Collection as alternating shape, Z
' pairs that the Retrive functions scan two items at a time. Other functions pick a top or bottom
' planar face by its normal, and rebuild closed areas by passing pieces through
' GraphicsBlockDataClass and CloseClassNew in a fixed order: DrawObj, DelSameObj, SetData,
' GetMaxCloseArea, UnionPsToUnion. The rest merge collinear edges, widen lines and arcs into
' bands, and test whether a shape lies along a line or arc. All methods are Shared and keep no
' state between calls.
Imports CadLib
Imports Autodesk.Revit.DB
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports GraphicsMathLib
Imports Graphics2DLib

Public Class CalcGeometry2D
    Public Const PRECISION As Double = 0.001

    ''' <summary>
    ''' Result of the two GetLowestTopestAreaGraphy overloads; when no edge loops are found every
    ''' field keeps its default, so callers can test for count = 0 or a Nothing shape.
    ''' </summary>
    Public Structure BoundaryGraphyHeight
        Public topestZvalue As Double
        Public lowestZvalue As Double
        Public topestGraphy As GraphicsBlock
        Public lowestGraphy As GraphicsBlock
        ''' <summary>
        ''' Number of loops that produced a shape, not the number of Collection items, which is
        ''' twice that.
        ''' </summary>
        Public count As Integer
    End Structure

    ''' <summary>
    ''' 得到一个element最高面最低面边界的平面坐标系2D图形，转化完坐标变换后的。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLowestTopestAreaGraphy(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Autodesk.Revit.DB.Element) As BoundaryGraphyHeight
        ' Returned as is when no edges are found: Nothing shapes, zero heights, count 0.
        Dim boundary As New BoundaryGraphyHeight
        Dim topBottomEdgeColCol As Microsoft.VisualBasic.Collection = CalcGeometry3D.GetAllTopBottomEdgeColCol(doc, elem)
        If topBottomEdgeColCol Is Nothing OrElse topBottomEdgeColCol.Count = 0 Then Return boundary
        Dim count As Integer = 0
        ' count is passed ByRef and raised once per shape built; it is stored afterwards because
        ' RetriveBoundaryGraphyAndZValue returns a fresh structure whose count is 0.
        boundary = RetriveBoundaryGraphyAndZValue(CalcGeometry2D.GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol, count))
        boundary.count = count
        Return boundary
    End Function
    ''' <summary>
    ''' 得到一个实体最高面最低面边界的平面坐标系2D图形，转化完坐标变换后的。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLowestTopestAreaGraphy(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal s As Autodesk.Revit.DB.Solid) As BoundaryGraphyHeight
        ' Same flow as the Element overload, starting from a solid the caller already has.
        Dim boundary As New BoundaryGraphyHeight
        Dim topBottomEdgeColCol As Microsoft.VisualBasic.Collection = CalcGeometry3D.GetAllTopBottomEdgeColCol(doc, s)
        If topBottomEdgeColCol Is Nothing OrElse topBottomEdgeColCol.Count = 0 Then Return boundary
        Dim count As Integer = 0
        boundary = RetriveBoundaryGraphyAndZValue(CalcGeometry2D.GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol, count))
        boundary.count = count
        Return boundary
    End Function
    ''' <summary>
    ''' Nothing or an empty collection gives the default result; otherwise items 1 and 2 are read
    ''' before the loop. Both comparisons are strict, so on equal heights the earlier entry is kept.
    ''' </summary>
    Public Shared Function RetriveBoundaryGraphyAndZValue(ByVal topBottomZValueGraphy As Collection) As BoundaryGraphyHeight
        Dim boundary As New BoundaryGraphyHeight
        If topBottomZValueGraphy Is Nothing OrElse topBottomZValueGraphy.Count = 0 Then Return boundary
        ' Seeding from the first pair means the first pass of the loop compares that pair with
        ' itself and changes nothing.
        boundary.topestGraphy = topBottomZValueGraphy(1)
        boundary.lowestGraphy = topBottomZValueGraphy(1)
        boundary.topestZvalue = topBottomZValueGraphy(2)
        boundary.lowestZvalue = topBottomZValueGraphy(2)
        ' index visits the shape slots 1, 3, 5 and index + 1 is the matching Z, so an even item
        ' count is assumed, as GetGraphyAndZValueByEdgeColCol produces. Example: pairs (A, 0), (B,
        ' 10), (C, -2) give lowest C at -2 and topest B at 10.
        For index As Integer = 1 To topBottomZValueGraphy.Count Step 2
            If boundary.lowestZvalue > topBottomZValueGraphy(index + 1) Then
                boundary.lowestZvalue = topBottomZValueGraphy(index + 1)
                boundary.lowestGraphy = topBottomZValueGraphy(index)
            End If
            If boundary.topestZvalue < topBottomZValueGraphy(index + 1) Then
                boundary.topestZvalue = topBottomZValueGraphy(index + 1)
                boundary.topestGraphy = topBottomZValueGraphy(index)
            End If
        Next
        Return boundary
    End Function
    ''' <summary>
    ''' Picks the reference shape with RetriveMaxGraphyAndZValue, the largest-area loop with
    ''' near-ties going to the lower one, then returns the other loops as triples through
    ''' RetriveNotContainLowestGraphyParam.
    ''' </summary>
    Public Shared Function GetAllNotContainLowestGraphyParam(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Autodesk.Revit.DB.Element) As Microsoft.VisualBasic.Collection
        '当顶面有挑出的情况，这种情况这种解法不适合的，这样得到的参数将是不完整，所以要滤掉最高面，
        ' 这里必须先滤掉最高Graphy再得到最高面的标高的。
        '得到参数：（O-1）最高图形高度，（O-2）高图形，
        '（1-2）等边图形宽度，低图形2高度，底图形2 （2-3）高差，低图形3宽度，底图形3
        ' ...,底图形n，（N-n+1）高差，第n低图形宽度， 底图形n
        'n 类型Gn 宽度Wn 高差Dn 标高Zn
        'Z1=O-1-D2-G1 
        Dim topBottomEdgeColCol As Microsoft.VisualBasic.Collection = CalcGeometry3D.GetAllTopBottomEdgeColCol(doc, elem)
        ' Returns Nothing here, whereas RetriveNotContainLowestGraphyParam returns an empty
        ' Collection for a Nothing list.
        If topBottomEdgeColCol Is Nothing OrElse topBottomEdgeColCol.Count = 0 Then Return Nothing
        Dim count As Integer = 0
        Dim topBottomZValueGraphy As Microsoft.VisualBasic.Collection = CalcGeometry2D.GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol, count)
        Dim maxGraphy As GraphicsBlock = Nothing
        Dim maxGraphy_Z As Double = 0

        ' On an empty list maxGraphy stays Nothing and maxGraphy_Z stays 0, so the filter then
        ' compares against height 0.
        RetriveMaxGraphyAndZValue(topBottomZValueGraphy, maxGraphy, maxGraphy_Z)
        Return RetriveNotContainLowestGraphyParam(topBottomZValueGraphy, maxGraphy, maxGraphy_Z)
    End Function
    ''' <summary>
    ''' Output is a flat Collection of triples: shape, its Z, and the reference Z, so its count is a
    ''' multiple of 3.
    ''' </summary>
    Public Shared Function RetriveNotContainLowestGraphyParam(ByVal topBottomZValueGraphy As Collection, ByVal maxGraphy As GraphicsBlock, ByVal maxGraphy_Z As Double) As Collection
        Dim dataC As New Microsoft.VisualBasic.Collection
        If topBottomZValueGraphy Is Nothing Then Return dataC
        For index As Integer = 1 To topBottomZValueGraphy.Count Step 2
            ' The square root makes the test one-sided. For Z below maxGraphy_Z the argument is
            ' negative, Sqrt gives NaN, NaN < 1 is False, and the entry is kept. Only entries at
            ' or above the reference by less than 1 are dropped. Example with maxGraphy_Z = 10: Z
            ' 10 and 10.5 are dropped, Z 11 and 8 are kept.
            If Not (Math.Sqrt(topBottomZValueGraphy(index + 1) - maxGraphy_Z) < 1) Then
                dataC.Add(topBottomZValueGraphy(index))
                dataC.Add(topBottomZValueGraphy(index + 1))
                dataC.Add(maxGraphy_Z)
            End If
        Next
        Return dataC
    End Function
    ''' <summary>
    ''' 得到一个element的最大面面积的graphy，自动转化完坐标变换后的。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxAreaGraphy(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Autodesk.Revit.DB.Element) As GraphicsBlock
        ' Same pipeline as above; Nothing results when no loops exist or none could be turned into
        ' a shape, otherwise the shape RetriveMaxGraphyAndZValue selects is returned.
        Dim topBottomEdgeColCol As Microsoft.VisualBasic.Collection = CalcGeometry3D.GetAllTopBottomEdgeColCol(doc, elem)
        If topBottomEdgeColCol Is Nothing OrElse topBottomEdgeColCol.Count = 0 Then Return Nothing
        Dim count As Integer = 0
        Dim topBottomZValueGraphy As Microsoft.VisualBasic.Collection = CalcGeometry2D.GetGraphyAndZValueByEdgeColCol(topBottomEdgeColCol, count)
        Dim maxGraphy As GraphicsBlock = Nothing
        Dim maxGraphy_Z As Double = 0
        RetriveMaxGraphyAndZValue(topBottomZValueGraphy, maxGraphy, maxGraphy_Z)
        Return maxGraphy
    End Function

    ''' <summary>
    ''' Builds the flat shape, Z list that every Retrive function reads. count is only incremented,
    ''' never reset, so callers pass 0 to learn how many shapes were added.
    ''' </summary>
    Public Shared Function GetGraphyAndZValueByEdgeColCol(ByVal topBottomEdgeColCol As Collection, ByRef count As Integer) As Collection
        Dim topBottomZValueGraphy As New Collection
        Dim Z_value As Double
        Dim edgeCol As Collection
        Dim getGraphyResult As GraphicsBlock
        For Each edgeCol In topBottomEdgeColCol
            ' Empty or Nothing loops are skipped without touching count.
            If edgeCol Is Nothing OrElse edgeCol.Count = 0 Then Continue For
            ' The loop's height is read from the start point of its first curve, so the loop is
            ' taken to be horizontal; the value is stored without scaling.
            Z_value = CType(edgeCol(1), Autodesk.Revit.DB.Curve).GetEndPoint(0).Z
            getGraphyResult = Nothing
            Graphics2D.GetGraphyByObjCol(edgeCol, getGraphyResult)
            ' Shape and Z are added together or not at all, which keeps the pairs aligned for the
            ' index and index + 1 reads downstream.
            If getGraphyResult IsNot Nothing Then
                topBottomZValueGraphy.Add(getGraphyResult)
                topBottomZValueGraphy.Add(Z_value)
                count += 1
            End If
        Next
        Return topBottomZValueGraphy
    End Function
    ''' <summary>
    ''' Leaves maxGraphy and maxGraphy_Z untouched on an empty list, so callers must initialise them
    ''' first.
    ''' </summary>
    Public Shared Sub RetriveMaxGraphyAndZValue(ByVal topBottomZValueGraphy As Collection, ByRef maxGraphy As GraphicsBlock, ByRef maxGraphy_Z As Double)
        If topBottomZValueGraphy Is Nothing OrElse topBottomZValueGraphy.Count = 0 Then Return
        maxGraphy = topBottomZValueGraphy(1)
        maxGraphy_Z = topBottomZValueGraphy(2)
        For index As Integer = 1 To topBottomZValueGraphy.Count Step 2
            ' A strictly larger area always wins; otherwise an area within 1 unit counts as equal
            ' and the lower Z wins. Example: A (area 100, Z 10), then B (100.5, Z 0) wins on area,
            ' then C (100.2, Z -5) is within 1 of B and lower, so C is the result.
            If maxGraphy.CalcArea < CType(topBottomZValueGraphy(index), GraphicsBlock).CalcArea Then
                maxGraphy = topBottomZValueGraphy(index)
                maxGraphy_Z = topBottomZValueGraphy(index + 1)
            ElseIf Math.Abs(maxGraphy.CalcArea - CType(topBottomZValueGraphy(index), GraphicsBlock).CalcArea) < 1 Then
                '面积相差小于1，则面积相等。
                If topBottomZValueGraphy(index + 1) < maxGraphy_Z Then
                    maxGraphy_Z = topBottomZValueGraphy(index + 1)
                    maxGraphy = topBottomZValueGraphy(index)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' 只有直墙是可行，有离墙等其它类型范围在3d视口下，是复制的而不是遮挡。
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSectionGraphy(ByVal doc As Document, ByVal elm As Element) As GraphicsBlock
        '这个切面也就是不算柱子的
        Dim result As GraphicsBlock = Nothing
        ' Geometry is read at Fine detail and all solids are merged into one before any face is
        ' examined.
        Dim solids() As Solid = CalcGeometry3D.GetSolids(elm, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return result
        Dim sBodyNoColumn As Solid = Intersect.GetUnionSolid(solids)
        If sBodyNoColumn Is Nothing Then Return result
        Dim faceIt As FaceArrayIterator = sBodyNoColumn.Faces.ForwardIterator
        While faceIt.MoveNext()
            If Not TypeOf (faceIt.Current) Is PlanarFace Then Continue While
            Dim pf As PlanarFace = TryCast(faceIt.Current, PlanarFace)
            ' A planar face has a single normal, so sampling at UV (0.5, 0.5) suffices; only faces
            ' whose normal points along +X within 0.00001 are used, and the first one that yields
            ' a shape is returned.
            If Not (Math.Abs(pf.ComputeNormal(New UV(0.5, 0.5)).X - 1) < 0.00001) Then Continue While
            result = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GetPlanarFace2DPoints(pf))
            If result IsNot Nothing Then Return result
        End While
        Return result
    End Function

    Public Shared Function GetPlanarFace2DPoints(ByVal pf As PlanarFace) As PointDouble()
        Dim xyzs As New List(Of XYZ)
        ' The points come from the vertices of the face's triangulated mesh.
        xyzs = CType(pf.Triangulate.Vertices, List(Of XYZ))
        ' VB array bounds are inclusive, so this holds Count + 1 points and the extra slot closes
        ' the ring. Example: 4 vertices give 5 points, with points(4) = points(0).
        Dim points(xyzs.Count) As PointDouble
        For index As Integer = 0 To xyzs.Count - 1
            points(index) = TransformGraphy.YZToPointDouble(xyzs(index))
        Next
        points(points.Length - 1) = points(0)
        Return points
    End Function
    ''' <summary>
    ''' Merges the given shapes into closed areas and returns one UnionBlock per area, or Nothing
    ''' when no area is found.
    ''' </summary>
    Public Shared Function GetMaxCloseAreaObj(ByVal closeObjs() As GraphicsBlock) As GraphicsBlock()
        Dim Allobjs() As GraphicsBlock = Nothing
        Dim blockDataClass As New GraphicsBlockDataClass()
        Dim getObj As GraphicsBlock
        For Each getObj In closeObjs
            ' Every shape is registered with the same 100010 argument.
            blockDataClass.DrawObj(getObj, 100010)
        Next
        Dim outAreaCol() As Collection = Nothing
        Dim outLineObjName() As Collection = Nothing
        Dim CloseClass As New CloseClassNew
        ' Duplicates are removed before SetData so the closed-area search sees each piece once.
        blockDataClass.DelSameObj()

        CloseClass.SetData(blockDataClass.Tkeylist, blockDataClass.BlockInfoDic)
        CloseClass.GetMaxCloseArea(outAreaCol, outLineObjName)

        If outAreaCol Is Nothing Then
            ' Acquires and at once releases the shared lock, so this return waits for any thread
            ' that currently holds it.
            SyncLock GraphicsMathLib.PubModule.CadObj.threadLock
            End SyncLock
            Return Allobjs
        End If

        For index As Integer = 0 To outAreaCol.Length - 1
            Dim unionbl As UnionBlock = Nothing
            CloseClass.UnionPsToUnion(outAreaCol(index), unionbl)
            ' The array grows by one slot per area: the first pass creates index 0, later passes
            ' raise the upper bound to the old length, and UBound then names the new slot.
            If Allobjs Is Nothing Then
                ReDim Allobjs(0 To 0)
            Else
                ReDim Preserve Allobjs(0 To Allobjs.Length)
            End If
            Allobjs(UBound(Allobjs)) = unionbl
        Next
        SyncLock GraphicsMathLib.PubModule.CadObj.threadLock
        End SyncLock
        Return Allobjs
    End Function
    Public Shared Function ConstructUserDefinedAreaGraphy(ByVal doc As Document, ByVal elem As Element) As GraphicsBlock
        Dim area As GraphicsBlock = Nothing
        Dim XYZ_max As XYZ = Nothing
        Dim XYZ_min As XYZ = Nothing
        ' XYZ_max and XYZ_min are filled ByRef; if either stays Nothing there is no box and
        ' Nothing is returned.
        CalcGeometry3D.GetBoundingBoxMaxMin(doc, elem, XYZ_max, XYZ_min)
        If XYZ_max Is Nothing OrElse XYZ_min Is Nothing Then Return area
        ' 304.8 converts Revit's internal feet to millimetres. The box is flattened to its XY
        ' footprint, four corners in min-min, max-min, max-max, min-max order without repeating
        ' the first. Example: min (0, 0), max (1, 2) gives (0, 0), (304.8, 0), (304.8, 609.6), (0,
        ' 609.6).
        area = LayerObjectClass.ConstructGraphy(New PointDouble() {New PointDouble(XYZ_min.X * 304.8, XYZ_min.Y * 304.8),
                                                                   New PointDouble(XYZ_max.X * 304.8, XYZ_min.Y * 304.8),
                                                                   New PointDouble(XYZ_max.X * 304.8, XYZ_max.Y * 304.8),
                                                                   New PointDouble(XYZ_min.X * 304.8, XYZ_max.Y * 304.8)})
        Return area
    End Function

    Public Shared Function ConstructUserDefinedLinearGraphy(ByVal doc As Document, ByVal elem As Element)
        Dim linear As GraphicsBlock = Nothing
        Dim XYZ_max As XYZ = Nothing
        Dim XYZ_min As XYZ = Nothing
        CalcGeometry3D.GetBoundingBoxMaxMin(doc, elem, XYZ_max, XYZ_min)
        If XYZ_max Is Nothing OrElse XYZ_min Is Nothing Then Return linear
        ' Builds one segment along the box's XY diagonal, from the min corner to the max corner,
        ' in the same millimetre scale.
        linear = LayerObjectClass.ConstructGraphy(New PointDouble(XYZ_min.X * 304.8,
                                                                  XYZ_min.Y * 304.8),
                                                  New PointDouble(XYZ_max.X * 304.8,
                                                                  XYZ_max.Y * 304.8))
        Return linear
    End Function

    ''' <summary>
    ''' Returns the element's bottom outline: the first planar face whose normal Z is within
    ''' PRECISION of -1.
    ''' </summary>
    Public Shared Function GetBottomFace(ByVal elm As Autodesk.Revit.DB.Element) As CadLib.GraphicsBlock
        Dim slid As Autodesk.Revit.DB.Solid = CalcGeometry3D.ExtraSolid(elm)
        ' A missing or zero-volume solid gives Nothing before any face is examined.
        If slid Is Nothing OrElse slid.Volume <= 0 Then Return Nothing

        Dim bottomFace As Autodesk.Revit.DB.Face = Nothing
        ' Exit For keeps the first match, so with several downward faces, as on a stepped base,
        ' face order decides which one is returned.
        For Each f As Autodesk.Revit.DB.Face In slid.Faces
            If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                bottomFace = f
                Exit For
            End If
        Next

        If bottomFace Is Nothing Then Return Nothing

        Return CalcTransform.TransformFaceToAreaGraphy1(bottomFace)

    End Function
    ''' <summary>
    ''' Same search as GetBottomFace, applied to a solid the caller supplies.
    ''' </summary>
    Public Shared Function GetSolidBottomFace(ByVal s As Autodesk.Revit.DB.Solid) As CadLib.GraphicsBlock
        If s Is Nothing OrElse s.Volume <= 0 Then Return Nothing

        Dim bottomFace As Autodesk.Revit.DB.Face = Nothing
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                bottomFace = f
                Exit For
            End If
        Next

        If bottomFace Is Nothing Then Return Nothing

        Return CalcTransform.TransformFaceToAreaGraphy1(bottomFace)

    End Function

    ''' <summary>
    ''' Collects every planar face that faces upward, converts each to 2D pieces, merges them into
    ''' closed areas and returns the first area after its collinear edges are joined.
    ''' </summary>
    Public Shared Function GetSolidLowBottomFace(ByVal s As Autodesk.Revit.DB.Solid) As CadLib.GraphicsBlock
        If s Is Nothing OrElse s.Volume <= 0 Then Return Nothing
        Dim blockDataClass As New GraphicsBlockDataClass()
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            ' Any positive normal Z passes, so sloped upward faces count as well as flat tops.
            If TypeOf f Is PlanarFace AndAlso f.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                Dim giss() As GraphicsBlock = Nothing
                CalcTransform.TransformFaceToAreaGraphy(f, giss)
                If giss IsNot Nothing Then
                    For Each gis As GraphicsBlock In giss
                        ' All pieces are registered with argument 1, then duplicates are removed
                        ' and SetData hands the keys and data to CloseClassNew.
                        blockDataClass.DrawObj(gis, 1)
                    Next
                End If
            End If
        Next
        Dim CloseClass As New CloseClassNew
        Dim outAreaCol() As Collection = Nothing
        Dim outLineObjName() As Collection = Nothing
        blockDataClass.DelSameObj()

        CloseClass.SetData(blockDataClass.Tkeylist, blockDataClass.BlockInfoDic)
        CloseClass.GetMaxCloseArea(outAreaCol, outLineObjName)

        If outAreaCol Is Nothing Then
            Return Nothing
        End If

        For index As Integer = 0 To outAreaCol.Length - 1
            Dim unionbl As UnionBlock = Nothing
            CloseClass.UnionPsToUnion(outAreaCol(index), unionbl)
            ' UnionAreaGraphyCollinearLines takes a ByRef GraphicsBlock and may replace the
            ' object, so the union passes through a variable of that type.
            Dim tmpG As GraphicsBlock = unionbl
            UnionAreaGraphyCollinearLines(tmpG)
            unionbl = tmpG
            ' Only the first area that yields a shape is returned; later areas are ignored.
            If unionbl IsNot Nothing Then Return unionbl
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 删除一个面图形的共线的线点，将共线的线段连接起来。
    ''' </summary>
    ''' <param name="areaObj"></param>
    ''' <remarks></remarks>
    Public Shared Sub UnionAreaGraphyCollinearLines(ByRef areaObj As GraphicsBlock)
        ' Nothing is returned unchanged.
        If areaObj Is Nothing Then Return
        If TypeOf areaObj Is PolyLineBlock Then
            UnionAreaGraphyCollinearLines1(areaObj)
        ElseIf TypeOf areaObj Is UnionBlock Then
            UnionAreaGraphyCollinearLines2(areaObj)
        End If
        Dim LayerObject As GraphicsBlock = Nothing
        ' After merging, the shape is regrouped with UionObjToUnion; areaObj is replaced only when
        ' that call produces a shape.
        GraphicsMathLib.LayerObjectClass.UionObjToUnion(areaObj, LayerObject)
        If LayerObject IsNot Nothing Then areaObj = LayerObject
    End Sub
    ''' <summary>
    ''' Rebuilds a polyline area, replacing each run of consecutive segments that
    ''' ComponentMath.IsParallel accepts with one segment from the run's first to its last ordered
    ''' point. Polylines with two or fewer points are left alone.
    ''' </summary>
    Private Shared Sub UnionAreaGraphyCollinearLines1(ByRef areaObj1 As GraphicsBlock)
        If TypeOf areaObj1 IsNot PolyLineBlock OrElse CType(areaObj1, PolyLineBlock).ps.Length <= 2 Then Return
        Dim areaObj = CType(areaObj1, PolyLineBlock)
        Dim polylines() As PolyLineBlock = Nothing
        Dim collinearPoints() As PointDouble = Nothing
        Dim linePt1 As PointDouble = Nothing
        Dim linePt2 As PointDouble = Nothing
        Dim breakPolylineEndIndex As Integer = 0
        For index As Integer = 0 To areaObj.ps.Length - 2
            If index + 1 > areaObj.ps.Length - 1 Then Continue For
            ' breakPolylineEndIndex is the vertex where the last merged run ended, and segments
            ' starting before it were absorbed. Example: if segments 0 and 1 merge it becomes 2,
            ' so segment 1 is skipped and work resumes at segment 2.
            If breakPolylineEndIndex <> 0 AndAlso index < breakPolylineEndIndex Then Continue For
            linePt1 = areaObj.ps(index)
            linePt2 = areaObj.ps(index + 1)
            If collinearPoints Is Nothing Then
                ReDim collinearPoints(0 To 1)
            Else
                ReDim Preserve collinearPoints(0 To collinearPoints.Length + 1)
            End If
            collinearPoints(collinearPoints.Length - 1) = linePt1
            collinearPoints(collinearPoints.Length - 2) = linePt2
            Dim isCollinear As Boolean = False
            For j As Integer = index + 1 To areaObj.ps.Length - 2
                If j + 1 > areaObj.ps.Length - 1 Then Exit For
                ' Each test compares the next segment with the most recently absorbed one, so a
                ' run continues only while consecutive segments keep passing and stops at the
                ' first that does not.
                If ComponentMath.IsParallel(linePt1, linePt2, areaObj.ps(j), areaObj.ps(j + 1)) Then
                    isCollinear = True
                    linePt1 = areaObj.ps(j)
                    linePt2 = areaObj.ps(j + 1)
                    breakPolylineEndIndex = j + 1
                    ' Each absorbed segment adds its two endpoints, so the list holds two points
                    ' per segment in the run.
                    ReDim Preserve collinearPoints(0 To collinearPoints.Length + 1)
                    collinearPoints(collinearPoints.Length - 1) = linePt1
                    collinearPoints(collinearPoints.Length - 2) = linePt2
                Else
                    Exit For
                End If
            Next
            If Not isCollinear Then
                '                直接放图元
                If polylines Is Nothing Then
                    ReDim polylines(0 To 0)
                Else
                    ReDim Preserve polylines(0 To polylines.Length)
                End If
                ' With no run, linePt1 and linePt2 still hold this segment's own endpoints, so it
                ' is copied as a new segment.
                polylines(polylines.Length - 1) = LayerObjectClass.ConstructGraphy(linePt1, linePt2)
            Else
                ' OrderLineArc arranges the collected points using the run's first segment as
                ' reference; the first and last points then become the merged segment.
                ComponentMath.OrderLineArc(collinearPoints, LayerObjectClass.ConstructGraphy(areaObj.ps(index), areaObj.ps(index + 1)))
                If collinearPoints IsNot Nothing AndAlso collinearPoints.Length >= 2 Then
                    If polylines Is Nothing Then
                        ReDim polylines(0 To 0)
                    Else
                        ReDim Preserve polylines(0 To polylines.Length)
                    End If
                    polylines(polylines.Length - 1) = LayerObjectClass.ConstructGraphy(collinearPoints(0), collinearPoints(collinearPoints.Length - 1))
                End If
            End If
            ' Cleared so the next run starts with a fresh point list.
            collinearPoints = Nothing

        Next
        ' If no segments were produced or ConstructAreaGraphy returns Nothing, the input area is
        ' left as it was.
        If polylines IsNot Nothing Then
            Dim areaObj_ As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(polylines, Nothing)
            If areaObj_ Is Nothing Then Return
            areaObj1 = areaObj_
        End If
    End Sub
    ''' <summary>
    ''' Same run merging for a UnionBlock whose members are read 1-based from data. Arcs are
    ''' collected unchanged and also end a run, so only line members between arcs are merged; unions
    ''' with two or fewer members are left alone.
    ''' </summary>
    Private Shared Sub UnionAreaGraphyCollinearLines2(ByRef areaObj1 As GraphicsBlock)
        If TypeOf areaObj1 IsNot UnionBlock OrElse CType(areaObj1, UnionBlock).data.Count <= 2 Then Return
        Dim areaObj = CType(areaObj1, UnionBlock)
        Dim polylines() As PolyLineBlock = Nothing
        Dim arcs() As ArcBlock = Nothing
        Dim collinearPoints() As PointDouble = Nothing
        Dim linePt1 As PointDouble = Nothing
        Dim linePt2 As PointDouble = Nothing
        Dim breakPolylineEndIndex As Integer = 0
        If areaObj.data Is Nothing OrElse areaObj.data.Count <= 0 Then Return
        For index As Integer = 1 To areaObj.data.Count
            If TypeOf areaObj.data(index) Is ArcBlock Then
                If arcs Is Nothing Then
                    ReDim arcs(0 To 0)
                Else
                    ReDim Preserve arcs(0 To arcs.Length)
                End If
                arcs(arcs.Length - 1) = areaObj.data(index)
                Continue For
            End If
            ' Here breakPolylineEndIndex is the member index of the last absorbed segment, so the
            ' skip uses <= rather than the < of the polyline version.
            If breakPolylineEndIndex <> 0 AndAlso index <= breakPolylineEndIndex Then Continue For
            CType(areaObj.data(index), GraphicsBlock).GetBegEndPoint(linePt1, linePt2)
            If collinearPoints Is Nothing Then
                ReDim collinearPoints(0 To 1)
            Else
                ReDim Preserve collinearPoints(0 To collinearPoints.Length + 1)
            End If
            collinearPoints(collinearPoints.Length - 1) = linePt1
            collinearPoints(collinearPoints.Length - 2) = linePt2

            Dim isCollinear As Boolean = False
            ' The scan only moves forward, so a run is never continued from the last member back
            ' to the first.
            For j As Integer = index + 1 To areaObj.data.Count
                If j > areaObj.data.Count Then Exit For
                Dim ptBeg As PointDouble = Nothing
                Dim ptEnd As PointDouble = Nothing
                CType(areaObj.data(j), GraphicsBlock).GetBegEndPoint(ptBeg, ptEnd)
                If ComponentMath.IsParallel(linePt1, linePt2, ptBeg, ptEnd) AndAlso Not TypeOf areaObj.data(j) Is ArcBlock Then
                    isCollinear = True
                    linePt1 = ptBeg
                    linePt2 = ptEnd
                    breakPolylineEndIndex = j
                    ReDim Preserve collinearPoints(0 To collinearPoints.Length + 1)
                    collinearPoints(collinearPoints.Length - 1) = linePt1
                    collinearPoints(collinearPoints.Length - 2) = linePt2
                Else
                    Exit For
                End If
            Next
            If Not isCollinear Then
                '                    直接放图元
                If TypeOf areaObj.data(index) Is PolyLineBlock Then
                    If polylines Is Nothing Then
                        ReDim polylines(0 To 0)
                    Else
                        ReDim Preserve polylines(0 To polylines.Length)
                    End If
                    polylines(polylines.Length - 1) = areaObj.data(index)
                ElseIf TypeOf areaObj.data(index) Is ArcBlock Then
                    If arcs Is Nothing Then
                        ReDim arcs(0 To 0)
                    Else
                        ReDim Preserve arcs(0 To arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = areaObj.data(index)
                End If
            Else
                ComponentMath.OrderLineArc(collinearPoints, CType(areaObj.data(index), GraphicsBlock))
                If collinearPoints IsNot Nothing AndAlso collinearPoints.Length >= 2 Then
                    If polylines Is Nothing Then
                        ReDim polylines(0 To 0)
                    Else
                        ReDim Preserve polylines(0 To polylines.Length)
                    End If
                    polylines(polylines.Length - 1) = LayerObjectClass.ConstructGraphy(collinearPoints(0), collinearPoints(collinearPoints.Length - 1))
                End If
            End If

            collinearPoints = Nothing
        Next
        If polylines IsNot Nothing Then
            ' Merged lines and the untouched arcs are rebuilt into one area; a Nothing result
            ' leaves the input as it was.
            Dim areaObj_ As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(polylines, arcs)
            If areaObj_ Is Nothing Then Return
            areaObj1 = areaObj_
        End If
    End Sub
    ''' <summary>
    ''' Splits an area into separate edge objects; any other type gives Nothing.
    ''' </summary>
    Public Shared Function TransAreaobjToLineObj(ByVal areaObj As GraphicsBlock) As List(Of GraphicsBlock)
        If areaObj Is Nothing Then Return Nothing
        If TypeOf areaObj Is PolyLineBlock Then
            Dim pl As PolyLineBlock = CType(areaObj, PolyLineBlock)
            Dim lineObjList As New List(Of GraphicsBlock)
            ' The point list is treated as closed: Length - 1 segments are built, the last from
            ' ps(Length - 2) back to ps(0). Example: P0, P1, P2, P3, P0 gives P0-P1, P1-P2, P2-P3,
            ' P3-P0.
            For index1 As Integer = 0 To pl.ps.Length - 2
                Dim thisLine As GraphicsBlock
                If index1 < pl.ps.Length - 2 Then
                    thisLine = LayerObjectClass.ConstructGraphy(pl.ps(index1), pl.ps(index1 + 1))
                Else
                    thisLine = LayerObjectClass.ConstructGraphy(pl.ps(index1), pl.ps(0))
                End If
                lineObjList.Add(thisLine)
            Next
            Return lineObjList
        ElseIf TypeOf areaObj Is UnionBlock Then
            Dim unionB As UnionBlock = CType(areaObj, UnionBlock)
            Dim lineObjList As New List(Of GraphicsBlock)
            ' Union members are listed one per item, in data order.
            For Each obj As GraphicsBlock In unionB.data
                lineObjList.Add(obj)
            Next
            Return lineObjList
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Widens a line or an arc into a closed band extending ply to each side; any other type gives
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetAreaObj(ByVal LineObj As CadLib.GraphicsBlock, ByVal ply As Integer) As CadLib.GraphicsBlock
        If LineObj Is Nothing Then Return Nothing
        If TypeOf LineObj Is PolyLineBlock Then
            Dim pt1 As PointDouble = Nothing
            Dim pt2 As PointDouble = Nothing
            LineObj.GetBegEndPoint(pt1, pt2)
            Dim pts1(0 To 1) As PointDouble
            pts1(0) = pt1
            pts1(1) = pt2
            Dim pts2(0 To 1) As PointDouble
            pts2(0) = pt1
            pts2(1) = pt2
            ' The two copies of the line's end points are moved by ComponentMath.MoveByCross, one
            ' by +ply and one by -ply, giving the band's two long sides.
            ComponentMath.MoveByCross(pts1(0), pts1(1), ply)
            ComponentMath.MoveByCross(pts2(0), pts2(1), -ply)
            ' The corners go along one side and back along the other, and the first corner is
            ' repeated to close the ring.
            Dim areaPts(0 To 4) As PointDouble
            areaPts(0) = pts1(0)
            areaPts(1) = pts2(0)
            areaPts(2) = pts2(1)
            areaPts(3) = pts1(1)
            areaPts(4) = areaPts(0)

            Return LayerObjectClass.ConstructGraphy(areaPts)
        ElseIf TypeOf LineObj Is ArcBlock Then
            Dim plines(0 To 1) As PolyLineBlock
            Dim arcs(0 To 1) As ArcBlock
            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(LineObj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(LineObj.DblMbr)
            ' Angles are taken as 360 minus the stored value with start and end swapped, the same
            ' conversion IsOnObjPath uses. Example: StartAng 30 and EndAng 90 give angle1 270 and
            ' angle2 330.
            Dim angle1 As Double = 360 - CType(LineObj, ArcBlock).EndAng
            Dim angle2 As Double = 360 - CType(LineObj, ArcBlock).StartAng
            ' Each end gets a cap from the point at radius r + ply to the one at r - ply along
            ' that end's angle, and the curved sides are arcs of those two radii over the same
            ' angles.
            Dim pt1 As PointDouble = ComponentMath.GetExtendPt(centerPt, angle1, r + ply)
            Dim pt2 As PointDouble = ComponentMath.GetExtendPt(centerPt, angle1, r - ply)
            plines(0) = LayerObjectClass.ConstructGraphy(pt1, pt2)

            pt1 = ComponentMath.GetExtendPt(centerPt, angle2, r + ply)
            pt2 = ComponentMath.GetExtendPt(centerPt, angle2, r - ply)
            plines(1) = LayerObjectClass.ConstructGraphy(pt1, pt2)

            arcs(0) = LayerObjectClass.ConstructGraphy1(centerPt, r + ply, angle1, angle2)
            arcs(1) = LayerObjectClass.ConstructGraphy1(centerPt, r - ply, angle1, angle2)
            Return LayerObjectClass.ConstructGraphy(plines, arcs)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the element's top outline: the first planar face whose normal Z is within PRECISION
    ''' of +1; as in GetBottomFace, face order decides among several.
    ''' </summary>
    Public Shared Function GetTopFace(ByVal elm As Autodesk.Revit.DB.Element) As CadLib.GraphicsBlock

        Dim slid As Autodesk.Revit.DB.Solid = CalcGeometry3D.ExtraSolid(elm)
        If slid Is Nothing OrElse slid.Volume <= 0 Then Return Nothing

        Dim topFace As Autodesk.Revit.DB.Face = Nothing
        For Each f As Autodesk.Revit.DB.Face In slid.Faces
            If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                topFace = f
                Exit For
            End If
        Next

        If topFace Is Nothing Then Return Nothing

        Return CalcTransform.TransformFaceToAreaGraphy1(topFace)
    End Function
    ''' <summary>
    ''' Same search as GetTopFace, applied to a solid the caller supplies.
    ''' </summary>
    Public Shared Function GetSolidTopFace(ByVal s As Autodesk.Revit.DB.Solid) As CadLib.GraphicsBlock
        If s Is Nothing OrElse s.Volume <= 0 Then Return Nothing

        Dim topFace As Autodesk.Revit.DB.Face = Nothing
        For Each f As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf f Is PlanarFace AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                topFace = f
                Exit For
            End If
        Next
        If topFace Is Nothing Then Return Nothing
        Return CalcTransform.TransformFaceToAreaGraphy1(topFace)
    End Function
    ''' <summary>
    ''' 判断一个面对象是否在一个线的路径上,
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="Lineobj"></param>
    ''' <param name="ply"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsOnObjPath(ByVal obj As GraphicsBlock, ByVal Lineobj As GraphicsBlock, ByVal ply As Double)
        If obj Is Nothing Then Return False
        If Lineobj Is Nothing Then Return False
        If TypeOf Lineobj Is PolyLineBlock Then
            Dim pt1 As PointDouble, pt2 As PointDouble
            ' Only the path line's begin and end points are used.
            Lineobj.GetBegEndPoint(pt1, pt2)
            If TypeOf obj Is PolyLineBlock Then
                Dim line1s() As PointDouble = CType(obj, PolyLineBlock).ps
                If line1s Is Nothing Then Return False
                ' Cloned so that the snapping below changes a copy, not obj's own points.
                line1s = CType(line1s.Clone(), PointDouble())
                For index As Integer = 0 To line1s.Length - 2
                    ' Vertices closer to the path than half of ply are moved onto it with
                    ' NormalLineInterSect before the on-segment test. Example: with ply 10 the
                    ' limit is 5, so a vertex 3 away is snapped and one 6 away is not.
                    If ComponentMath.GetPtToLine(pt1, pt2, line1s(index)) < ply / 2 Then
                        line1s(index) = ComponentMath.NormalLineInterSect(line1s(index), pt1, pt2)
                    End If
                    If ComponentMath.GetPtToLine(pt1, pt2, line1s(index + 1)) < ply / 2 Then
                        line1s(index + 1) = ComponentMath.NormalLineInterSect(line1s(index + 1), pt1, pt2)
                    End If
                    ' True as soon as one snapped segment contains both path ends; a snapped end
                    ' point carries over into the next segment's test.
                    If ComponentMath.IsOnSect(pt1, line1s(index), line1s(index + 1)) AndAlso ComponentMath.IsOnSect(pt2, line1s(index), line1s(index + 1)) Then
                        Return True
                    End If
                Next
            ElseIf TypeOf obj Is ArcBlock Then
                Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                Dim angle1 As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim angle2 As Double = 360 - CType(obj, ArcBlock).StartAng
                ' For an arc piece, both path ends must pass ComponentMath.IsBreakArc on it.
                If ComponentMath.IsBreakArc(centerPt, r, angle1, angle2, pt1) AndAlso ComponentMath.IsBreakArc(centerPt, r, angle1, angle2, pt2) Then Return True
            ElseIf TypeOf obj Is UnionBlock Then
                Dim linex As GraphicsBlock = Nothing
                For index As Integer = 1 To CType(obj, UnionBlock).data.Count
                    linex = CType(obj, UnionBlock).data(index)
                    If TypeOf linex Is PolyLineBlock Then
                        ' Only the first two points of each line member are tested, and any member
                        ' that is not a PolyLineBlock is read as an ArcBlock.
                        Dim line1s() As PointDouble = CType(CType(linex, PolyLineBlock).ps.Clone(), PointDouble())

                        If ComponentMath.GetPtToLine(pt1, pt2, line1s(0)) < ply / 2 Then
                            line1s(0) = ComponentMath.NormalLineInterSect(line1s(0), pt1, pt2)
                        End If
                        If ComponentMath.GetPtToLine(pt1, pt2, line1s(1)) < ply / 2 Then
                            line1s(1) = ComponentMath.NormalLineInterSect(line1s(1), pt1, pt2)
                        End If
                        If ComponentMath.IsOnSect(pt1, line1s(0), line1s(1)) AndAlso ComponentMath.IsOnSect(pt2, line1s(0), line1s(1)) Then Return True

                    Else
                        Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(linex.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(linex.DblMbr)
                        Dim angle1 As Double = 360 - CType(linex, ArcBlock).EndAng
                        Dim angle2 As Double = 360 - CType(linex, ArcBlock).StartAng
                        If ComponentMath.IsBreakArc(centerPt, r, angle1, angle2, pt1) AndAlso ComponentMath.IsBreakArc(centerPt, r, angle1, angle2, pt2) Then Return True
                    End If
                Next
            Else
                Return False
            End If
        ElseIf TypeOf Lineobj Is ArcBlock Then
            Dim pt1 As PointDouble, pt2 As PointDouble
            Lineobj.GetBegEndPoint(pt1, pt2)
            Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(Lineobj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(Lineobj.DblMbr)
            Dim angle1 As Double = 360 - CType(Lineobj, ArcBlock).EndAng
            Dim angle2 As Double = 360 - CType(Lineobj, ArcBlock).StartAng
            ' A straight piece never counts as lying on an arc path.
            If TypeOf obj Is PolyLineBlock Then
                Return False
            ElseIf TypeOf obj Is ArcBlock Then
                Dim centerPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim r1 As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                Dim angle3 As Double = 360 - CType(obj, ArcBlock).EndAng
                Dim angle4 As Double = 360 - CType(obj, ArcBlock).StartAng
                ' Radii closer than half of ply are treated as equal before IsArcOnArc compares
                ' the two arcs.
                If Math.Abs(r1 - r) < ply / 2 Then
                    r = r1
                End If
                If ComponentMath.IsArcOnArc(centerPt1, r1, angle3, angle4, centerPt, r, angle1, angle2) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf TypeOf obj Is UnionBlock Then
                Dim linex As GraphicsBlock = Nothing
                For index As Integer = 1 To CType(obj, UnionBlock).data.Count
                    linex = CType(obj, UnionBlock).data(index)
                    ' Line members are skipped; r is not restored, so a radius snapped for one arc
                    ' stays in force for later members.
                    If TypeOf linex Is PolyLineBlock Then Continue For
                    Dim centerPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(linex.DblMbr)
                    Dim r1 As Double = ComponentMath.GetRadiusByMbr(linex.DblMbr)
                    Dim angle3 As Double = 360 - CType(linex, ArcBlock).EndAng
                    Dim angle4 As Double = 360 - CType(linex, ArcBlock).StartAng
                    If Math.Abs(r1 - r) < ply / 2 Then
                        r = r1
                    End If
                    If ComponentMath.IsArcOnArc(centerPt1, r1, angle3, angle4, centerPt, r, angle1, angle2) Then Return True
                Next

            Else
                Return False
            End If
        End If
        Return False
    End Function

End Class
