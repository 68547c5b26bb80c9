' Builds closed 2D outlines around a placed family instance and filters candidate elements down to
' those that meet a host element. For the outlines, the instance's family name picks one of five
' shapes. Each is laid out in millimetres around the instance's location point as a rectangle of
' width by height, extended by strips of depth mycWidth on some sides. Its vertices are then
' rotated by the instance's rotation about that point and handed to
' LayerObjectClass.ConstructGraphy. The intersection filters run three checks, cheapest first:
' elevation overlap, XY bounding-box overlap, then an optional solid test. All of them read the
' shared m_doc and V3D fields.
Imports CadLib
Imports GraphicsMathLib
Imports LockClass
Imports ComponentLib
Imports RevitGeometryLib
Imports ElevationLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 计算与扩展符号相连的角木Profile
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function ConstructGZZMYCAreaObj(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double, Optional ByRef extensionNum As Integer = 0) As GraphicsBlock
        ' Only family instances are handled. The checks run in order and the first substring found
        ' in the family name wins. extensionNum is set only on a match.
        If TypeOf curEle Is FamilyInstance Then
            ' The family name comes from the instance's type element, fetched through its type id.
            Dim symbolName As String = DirectCast(doc.GetElement(curEle.GetTypeId), FamilySymbol).FamilyName
            If symbolName.IndexOf("L-CFZ") <> -1 Then
                extensionNum = 2
                Return ConstructGZZMYCAreaObj1(doc, curEle, width, height, mycWidth)
            ElseIf symbolName.IndexOf("M-CFZ") <> -1 Then
                extensionNum = 4
                Return ConstructGZZMYCAreaObj2(doc, curEle, width, height, mycWidth)
            ElseIf symbolName.IndexOf("R-CFZ") <> -1 Then
                extensionNum = 4
                Return ConstructGZZMYCAreaObj3(doc, curEle, width, height, mycWidth)
            ElseIf symbolName.IndexOf("L-ZCFZ") <> -1 Then
                extensionNum = 6
                Return ConstructGZZMYCAreaObj4(doc, curEle, width, height, mycWidth)
            ElseIf symbolName.IndexOf("R-ZCFZ") <> -1 Then
                extensionNum = 8
                Return ConstructGZZMYCAreaObj5(doc, curEle, width, height, mycWidth)
            End If
        End If
        ' Returned for elements that are not family instances or whose family name matches no
        ' pattern; extensionNum then keeps whatever value the caller passed in.
        Return Nothing
    End Function

    ''' <summary>
    ''' Traces a plus-shaped outline: the central rectangle with a mycWidth arm on each of its four
    ''' sides, each arm as long as the side it sits on. Example with width 200, height 100, mycWidth
    ''' 50 at origin, before rotation: (-100,-50), (-100,-100), (100,-100), (100,-50), (150,-50),
    ''' (150,50), (100,50), (100,100), (-100,100), (-100,50), (-150,50), (-150,-50), then back to
    ''' the start.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Private Function ConstructGZZMYCAreaObj5(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double) As GraphicsBlock
        ' Twelve corners plus a thirteenth entry that repeats the first, so the polyline closes.
        Dim pts(12) As PointDouble
        Dim lp As LocationPoint = curEle.Location
        ' Location coordinates are in feet and are scaled by 304.8 into millimetres; Z is dropped
        ' because the outline is planar.
        Dim pt As PointDouble = New PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        ' The rotation is read in radians and converted to degrees for the rotation helper below.
        Dim rotateAngle As Double = lp.Rotation / Math.PI * 180
        Dim halfWidth As Double = width / 2
        Dim halfHeight As Double = height / 2
        pts(0) = New PointDouble(pt.X - halfWidth, pt.Y - halfHeight)
        pts(1) = New PointDouble(pts(0).X, pts(0).Y - mycWidth)
        pts(2) = New PointDouble(pts(1).X + width, pts(1).Y)
        pts(3) = New PointDouble(pts(2).X, pts(0).Y)
        pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
        pts(5) = New PointDouble(pts(4).X, pts(4).Y + height)
        pts(6) = New PointDouble(pts(3).X, pts(5).Y)
        pts(7) = New PointDouble(pts(6).X, pts(6).Y + mycWidth)
        pts(8) = New PointDouble(pts(0).X, pts(7).Y)
        pts(9) = New PointDouble(pts(8).X, pts(6).Y)
        pts(10) = New PointDouble(pts(9).X - mycWidth, pts(9).Y)
        pts(11) = New PointDouble(pts(10).X, pts(0).Y)
        pts(12) = pts(0)
        '旋转角度
        For i As Integer = 0 To pts.Length - 1
            ' Every vertex, including the closing duplicate, is turned about the instance point
            ' pt, so the closing point stays equal to the first.
            Call ComponentMath.RotatePoint(pts(i), rotateAngle, pt)
        Next
        Return LayerObjectClass.ConstructGraphy(pts)
    End Function

    ''' <summary>
    ''' The rectangle is widened by mycWidth on both left and right, plus one mycWidth strip on a
    ''' long side: below when not mirrored, above when mirrored. Example with width 200, height 100,
    ''' mycWidth 50, not mirrored: (-100,-50), (-100,-100), (100,-100), (100,-50), (150,-50),
    ''' (150,50), (-150,50), (-150,-50).
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Private Function ConstructGZZMYCAreaObj4(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double) As GraphicsBlock
        Dim pts(8) As PointDouble
        Dim lp As LocationPoint = curEle.Location
        Dim pt As PointDouble = New PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        Dim rotateAngle As Double = lp.Rotation / Math.PI * 180
        Dim halfWidth As Double = width / 2
        Dim halfHeight As Double = height / 2
        ' A mirrored instance flips the shape vertically by negating each Y offset. The rotation
        ' applied afterwards is the same in both cases.
        If DirectCast(curEle, FamilyInstance).Mirrored = True Then
            pts(0) = New PointDouble(pt.X - halfWidth, pt.Y + halfHeight)
            pts(1) = New PointDouble(pts(0).X, pts(0).Y + mycWidth)
            pts(2) = New PointDouble(pts(1).X + width, pts(1).Y)
            pts(3) = New PointDouble(pts(2).X, pts(0).Y)
            pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
            pts(5) = New PointDouble(pts(4).X, pts(4).Y - height)
            pts(6) = New PointDouble(pts(0).X - mycWidth, pts(5).Y)
            pts(7) = New PointDouble(pts(6).X, pts(0).Y)
            pts(8) = pts(0)
        Else
            pts(0) = New PointDouble(pt.X - halfWidth, pt.Y - halfHeight)
            pts(1) = New PointDouble(pts(0).X, pts(0).Y - mycWidth)
            pts(2) = New PointDouble(pts(1).X + width, pts(1).Y)
            pts(3) = New PointDouble(pts(2).X, pts(0).Y)
            pts(4) = New PointDouble(pts(3).X + mycWidth, pts(3).Y)
            pts(5) = New PointDouble(pts(4).X, pts(4).Y + height)
            pts(6) = New PointDouble(pts(0).X - mycWidth, pts(5).Y)
            pts(7) = New PointDouble(pts(6).X, pts(0).Y)
            pts(8) = pts(0)
        End If
        '旋转角度
        For i As Integer = 0 To pts.Length - 1
            Call ComponentMath.RotatePoint(pts(i), rotateAngle, pt)
        Next
        Return LayerObjectClass.ConstructGraphy(pts)
    End Function

    ''' <summary>
    ''' The rectangle is extended by mycWidth to the right only, plus a strip of rectangle width on
    ''' one long side. Example with width 200, height 100, mycWidth 50, not mirrored: (-100,50),
    ''' (150,50), (150,-50), (100,-50), (100,-100), (-100,-100). Mirrored starts at the bottom-left
    ''' and puts the strip on top.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Private Function ConstructGZZMYCAreaObj3(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double) As GraphicsBlock
        Dim pts(6) As PointDouble
        Dim lp As LocationPoint = curEle.Location
        Dim pt As PointDouble = New PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        Dim rotateAngle As Double = lp.Rotation / Math.PI * 180
        Dim halfWidth As Double = width / 2
        Dim halfHeight As Double = height / 2
        ' Mirroring swaps which long side carries the strip, by starting from the bottom corner
        ' instead of the top one.
        If DirectCast(curEle, FamilyInstance).Mirrored = True Then
            pts(0) = New PointDouble(pt.X - halfWidth, pt.Y - halfHeight)
            pts(1) = New PointDouble(pts(0).X + width + mycWidth, pts(0).Y)
            pts(2) = New PointDouble(pts(1).X, pts(1).Y + height)
            pts(3) = New PointDouble(pts(2).X - mycWidth, pts(2).Y)
            pts(4) = New PointDouble(pts(3).X, pts(3).Y + mycWidth)
            pts(5) = New PointDouble(pts(0).X, pts(4).Y)
            pts(6) = pts(0)
        Else
            pts(0) = New PointDouble(pt.X - halfWidth, pt.Y + halfHeight)
            pts(1) = New PointDouble(pts(0).X + width + mycWidth, pts(0).Y)
            pts(2) = New PointDouble(pts(1).X, pts(1).Y - height)
            pts(3) = New PointDouble(pts(2).X - mycWidth, pts(2).Y)
            pts(4) = New PointDouble(pts(3).X, pts(3).Y - mycWidth)
            pts(5) = New PointDouble(pts(0).X, pts(4).Y)
            pts(6) = pts(0)
        End If
        '旋转角度
        For i As Integer = 0 To pts.Length - 1
            Call ComponentMath.RotatePoint(pts(i), rotateAngle, pt)
        Next
        Return LayerObjectClass.ConstructGraphy(pts)
    End Function

    ''' <summary>
    ''' A plain rectangle widened by mycWidth on both ends. With width 200, height 100, mycWidth 50
    ''' it spans X from -150 to 150 and Y from -50 to 50 before rotation.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Private Function ConstructGZZMYCAreaObj2(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double) As GraphicsBlock
        Dim pts(4) As PointDouble
        Dim lp As LocationPoint = curEle.Location
        Dim pt As PointDouble = New PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        Dim rotateAngle As Double = lp.Rotation / Math.PI * 180
        Dim halfWidth As Double = width / 2
        Dim halfHeight As Double = height / 2
        pts(0) = New PointDouble(pt.X - halfWidth - mycWidth, pt.Y - halfHeight)
        pts(1) = New PointDouble(pts(0).X + width + mycWidth * 2, pts(0).Y)
        pts(2) = New PointDouble(pts(1).X, pts(1).Y + height)
        pts(3) = New PointDouble(pts(0).X, pts(2).Y)
        pts(4) = pts(0)
        '旋转角度
        For i As Integer = 0 To pts.Length - 1
            Call ComponentMath.RotatePoint(pts(i), rotateAngle, pt)
        Next
        Return LayerObjectClass.ConstructGraphy(pts)
    End Function

    ''' <summary>
    ''' Like the symmetric case, but the extra mycWidth is added on the right end only. With the
    ''' same numbers the rectangle spans X from -100 to 150.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Private Function ConstructGZZMYCAreaObj1(ByVal doc As Document, ByVal curEle As Element, ByVal width As Double, ByVal height As Double, ByVal mycWidth As Double) As GraphicsBlock
        Dim pts(4) As PointDouble
        Dim lp As LocationPoint = curEle.Location
        Dim pt As PointDouble = New PointDouble(lp.Point.X * 304.8, lp.Point.Y * 304.8)
        Dim rotateAngle As Double = lp.Rotation / Math.PI * 180
        Dim halfWidth As Double = width / 2
        Dim halfHeight As Double = height / 2
        pts(0) = New PointDouble(pt.X - halfWidth, pt.Y - halfHeight)
        pts(1) = New PointDouble(pts(0).X + width + mycWidth, pts(0).Y)
        pts(2) = New PointDouble(pts(1).X, pts(1).Y + height)
        pts(3) = New PointDouble(pts(0).X, pts(2).Y)
        pts(4) = pts(0)
        '旋转角度
        For i As Integer = 0 To pts.Length - 1
            Call ComponentMath.RotatePoint(pts(i), rotateAngle, pt)
        Next
        Return LayerObjectClass.ConstructGraphy(pts)
    End Function


    ''' <summary>
    ''' With a 3D view, the element's box is taken in that view. Otherwise the element's owner view
    ''' is looked up and passed instead. For a model element that lookup yields Nothing, and the
    ''' model-space box is returned. The box can be Nothing when the element has no geometry.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Sub GetElementBoundingBox(ByVal doc As Document, ByVal hostElem As Element, ByVal v As View3D, ByRef box As BoundingBoxXYZ)
        If v IsNot Nothing Then
            box = hostElem.get_BoundingBox(v)
            Exit Sub
        End If
        If v Is Nothing Then
            box = hostElem.get_BoundingBox(doc.GetElement(hostElem.OwnerViewId))
        End If
    End Sub

    ''' <summary>
    ''' Tests overlap in plan only; Z is ignored. Coordinates are in the model's internal units
    ''' (feet), so the first box is grown by 0.003 on every side. Boxes that merely touch therefore
    ''' count as crossing: a first box with max X 10 and a second with min X 10 pass, because 10
    ''' &lt; 10.003. Both X and Y must overlap.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function IsBoundingBoxCrossXY(ByVal bx1 As BoundingBoxXYZ, ByVal bx2 As BoundingBoxXYZ) As Boolean
        '返回是否相链
        If bx1 Is Nothing OrElse bx2 Is Nothing Then Return False
        Dim maxpoi As XYZ = bx1.Max + (New XYZ(0.003, 0.003, 0.003))
        Dim minpoi As XYZ = bx1.Min - (New XYZ(0.003, 0.003, 0.003))
        Dim maxpoi2 As XYZ = bx2.Max
        Dim minpoi2 As XYZ = bx2.Min
        If (minpoi.X < minpoi2.X AndAlso minpoi2.X < maxpoi.X) OrElse (minpoi2.X < minpoi.X AndAlso minpoi.X < maxpoi2.X) Then
            If (minpoi.Y < minpoi2.Y AndAlso minpoi2.Y < maxpoi.Y) OrElse (minpoi2.Y < minpoi.Y AndAlso minpoi.Y < maxpoi2.Y) Then
                Return True
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' 用于预埋件,过滤出与宿主构件相交的另外一类构件的列表
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function FilterIntersectElement(hostElem As Element, colInterElem As Collection, Optional ByVal flag As Boolean = True) As Collection
        ' Empty or missing input yields Nothing, not an empty collection, so callers must check
        ' for Nothing.
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return Nothing
        Dim col As Collection = New Collection
        Dim minElevation1 As Double = 0
        Dim maxElevation1 As Double = 0
        ' The host's elevation range is fetched once, outside the loop, and reused for every
        ' candidate.
        MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, minElevation1, maxElevation1)
        Dim bx1 As BoundingBoxXYZ = Nothing
        ' The host box is also computed once; it uses the shared V3D view when one is set.
        Call GetElementBoundingBox(m_doc, hostElem, V3D, bx1)
        For Each item As Element In colInterElem
            Dim minElevation2 As Double = 0
            Dim maxElevation2 As Double = 0
            Call MemoryProperDataClass.GetComponentElevation(m_doc, item, minElevation2, maxElevation2)
            ' The host range is narrowed by 50 at each end, and all four values are rounded to
            ' integers with CInt before the range check. This is the cheapest filter, so it runs
            ' first.
            If IsCross(CInt(minElevation1 + 50), CInt(maxElevation1 - 50), CInt(minElevation2), CInt(maxElevation2), 0) Then
                Dim bx2 As BoundingBoxXYZ = Nothing
                Call GetElementBoundingBox(m_doc, item, V3D, bx2)
                ' A missing box on either side skips the plan check rather than rejecting the
                ' item, so such items still reach the solid test.
                If bx1 Is Nothing OrElse bx2 Is Nothing OrElse IsBoundingBoxCrossXY(bx1, bx2) Then
                    ' flag is passed through, so face contact without shared volume can also
                    ' count.
                    If IsSolidIntersect(hostElem, item, flag) Then
                        col.Add(item)
                    End If
                End If
            End If
        Next
        Return col
    End Function

    ''' <summary>
    ''' Same pipeline as the plain filter, with an extra band check against the hole limits before
    ''' the elevation test.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function JsJFilterIntersectElement(hostElem As Element, ByVal holeUp As Double, ByVal holeDown As Double, ByVal colInterElem As Collection, Optional ByVal flag As Boolean = True) As Collection
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return Nothing
        Dim col As Collection = New Collection
        Dim minElevation1 As Double = 0
        Dim maxElevation1 As Double = 0
        MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, minElevation1, maxElevation1)
        Dim bx1 As BoundingBoxXYZ = Nothing
        Call GetElementBoundingBox(m_doc, hostElem, V3D, bx1)
        For Each item As Element In colInterElem
            Dim minElevation2 As Double = 0
            Dim maxElevation2 As Double = 0
            Call MemoryProperDataClass.GetComponentElevation(m_doc, item, minElevation2, maxElevation2)
            ' Both hole limits are rounded to six decimals. Together with the next line, an item
            ' is skipped when holeUp is at or below its minimum elevation and holeDown is at or
            ' above its maximum, unless both are exact equalities. For example, with holeUp 100
            ' and holeDown 500, an item spanning 200 to 400 is skipped, but one spanning exactly
            ' 100 to 500 is kept.
            If Math.Round(holeUp, 6, MidpointRounding.AwayFromZero) <= minElevation2 AndAlso Math.Round(holeDown, 6, MidpointRounding.AwayFromZero) > maxElevation2 Then Continue For
            If Math.Round(holeUp, 6, MidpointRounding.AwayFromZero) < minElevation2 AndAlso Math.Round(holeDown, 6, MidpointRounding.AwayFromZero) >= maxElevation2 Then Continue For
            If IsCross(CInt(minElevation1 + 50), CInt(maxElevation1 - 50), CInt(minElevation2), CInt(maxElevation2), 0) Then
                Dim bx2 As BoundingBoxXYZ = Nothing
                Call GetElementBoundingBox(m_doc, item, V3D, bx2)
                If bx1 Is Nothing OrElse bx2 Is Nothing OrElse IsBoundingBoxCrossXY(bx1, bx2) Then
                    If IsSolidIntersect(hostElem, item, flag) Then
                        col.Add(item)
                    End If
                End If
            End If
        Next
        Return col
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function FilterIntersectElement1(hostElem As Element, colInterElem As Collection) As Collection
        '不需要层信息
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return New Collection
        Dim col As Collection = New Collection
        Dim minElevation1 As Double = 0
        Dim maxElevation1 As Double = 0
        MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, minElevation1, maxElevation1)
        Dim bx1 As BoundingBoxXYZ = Nothing
        Call GetElementBoundingBox(m_doc, hostElem, V3D, bx1)
        For Each item As Element In colInterElem
            Dim minElevation2 As Double = 0
            Dim maxElevation2 As Double = 0
            Call MemoryProperDataClass.GetComponentElevation(m_doc, item, minElevation2, maxElevation2)
            If IsCross(CInt(minElevation1 + 50), CInt(maxElevation1 - 50), CInt(minElevation2), CInt(maxElevation2), 0) Then
                Dim bx2 As BoundingBoxXYZ = Nothing
                Call GetElementBoundingBox(m_doc, item, V3D, bx2)
                If bx1 Is Nothing OrElse bx2 Is Nothing OrElse IsBoundingBoxCrossXY(bx1, bx2) Then
                    col.Add(item)
                End If
            End If
        Next
        Return col
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function IsSolidIntersect(elem1 As Element, elem2 As Element, Optional ByVal flag As Boolean = True) As Boolean
        '增加判定相互之间是否有重叠面，有一个重叠面就认为进入相交
        '用于预埋操作	暂时不同于IsSolidIntersect2
        Dim ExtractSolid1 As Solid = CalcGeometry3D.ExtraSolid(elem1)
        Dim ExtractSolid2 As Solid = CalcGeometry3D.ExtraSolid(elem2)
        If ExtractSolid1 Is Nothing OrElse ExtractSolid2 Is Nothing Then Return False
        Try '相交返回零的情况
            ' The intersection solid decides the common case: any positive volume means the
            ' elements overlap.
            Dim sd As Solid = Intersect.GetIntersectSolid1(ExtractSolid1, ExtractSolid2)
            If sd IsNot Nothing Then
                If sd.Volume > 0 Then Return True
                ' With zero volume and flag set, each face of the first solid is checked against
                ' the second through GetNeedDedctionFace. The first face that yields any matching
                ' faces makes the elements count as touching.
                If flag = True Then
                    For Each f As Face In ExtractSolid1.Faces
                        Dim faces1 As List(Of Face) = GetNeedDedctionFace(f, ExtractSolid2)
                        If faces1.Count > 0 Then
                            Return True
                        End If
                    Next
                End If
            Else
                ' When no intersection solid is produced, the same face scan still runs if flag is
                ' set; otherwise the result is False.
                If flag = True Then
                    For Each f As Face In ExtractSolid1.Faces
                        Dim faces1 As List(Of Face) = GetNeedDedctionFace(f, ExtractSolid2)
                        If faces1.Count > 0 Then
                            Return True
                        End If
                    Next
                End If
                Return False
            End If
        Catch ex As Exception
            ' A failed geometry operation is treated as an intersection, so the item is kept
            ' rather than dropped.
            Return True
        End Try
        ' Reached when the intersection has zero volume and either flag is off or no face matched.
        Return False
    End Function

    ''' <summary>
    ''' Same three-stage filter as the plain version, but the final check counts shared volume only,
    ''' never face contact.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function FilterIntersectElement2(hostElem As Element, colInterElem As Collection) As Collection
        If hostElem Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return Nothing
        Dim col As Collection = New Collection
        Dim minElevation1 As Double = 0
        Dim maxElevation1 As Double = 0
        MemoryProperDataClass.GetComponentElevation(m_doc, hostElem, minElevation1, maxElevation1)
        Dim bx1 As BoundingBoxXYZ = Nothing
        Call GetElementBoundingBox(m_doc, hostElem, V3D, bx1)
        For Each item As Element In colInterElem
            Dim minElevation2 As Double = 0
            Dim maxElevation2 As Double = 0
            Call MemoryProperDataClass.GetComponentElevation(m_doc, item, minElevation2, maxElevation2)
            If IsCross(CInt(minElevation1 + 50), CInt(maxElevation1 - 50), CInt(minElevation2), CInt(maxElevation2), 0) Then
                Dim bx2 As BoundingBoxXYZ = Nothing
                Call GetElementBoundingBox(m_doc, item, V3D, bx2)
                If bx1 Is Nothing OrElse bx2 Is Nothing OrElse IsBoundingBoxCrossXY(bx1, bx2) Then
                    If IsSolidIntersect2(hostElem, item) Then
                        col.Add(item)
                    End If
                End If
            End If
        Next
        Return col
    End Function

    ''' <summary>
    ''' Volume-only solid test: True only for a positive-volume intersection. A missing solid gives
    ''' False, and an exception gives True.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> Public Function IsSolidIntersect2(elem1 As Element, elem2 As Element) As Boolean
        Dim ExtractSolid1 As Solid = CalcGeometry3D.ExtraSolid(elem1)
        Dim ExtractSolid2 As Solid = CalcGeometry3D.ExtraSolid(elem2)
        If ExtractSolid1 Is Nothing OrElse ExtractSolid2 Is Nothing Then Return False
        Try '相交返回零的情况
            Dim sd As Solid = Intersect.GetIntersectSolid1(ExtractSolid1, ExtractSolid2)
            If sd IsNot Nothing AndAlso sd.Volume > 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function


End Class
