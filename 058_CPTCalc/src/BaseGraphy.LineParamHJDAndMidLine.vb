' Derives centre lines of building elements from Revit geometry, and records where a curve passes
' through element solids. It works both on Revit faces and edges and on the 2D GraphicsBlock
' outlines of the helper libraries. GetLineParamHJD turns each element's solid into curve pieces
' tagged with the element and a priority. The GetMidLine family reduces an element, a solid or a
' set of faces to midlines. Planar faces are flattened to area outlines, the enclosing outline and
' any hole are chosen, and the result is handed to GetMidLine overloads that take an outline and a
' top elevation in millimetres. Revit lengths are multiplied by 304.8 to turn internal feet into
' millimetres.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports CadLib
Imports CptLib
Imports ComponentLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib

Partial Public Class BaseGraphy

#Region "公共变量"

#End Region


#Region "根据提取的几何信息检测管线与其他物体的关系 2016.1.8"
    ''' <summary>
    ''' 根据提取的几何信息检测管线与其他物体的关系
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="priority"></param>in1%车库坡道,in2%车库房间
    ''' <param name="colInterElem"></param>
    ''' <param name="listInParam"></param>
    ''' <remarks></remarks>
    Public Sub GetLineParamHJD(curve As Curve, priority As Integer, colInterElem As Collection, ByRef listInParam As List(Of LineOverLineInfo3D))
        ' A Nothing or empty collection leaves listInParam untouched. listInParam must already
        ' exist, because results are appended to it and it is never replaced.
        If (colInterElem Is Nothing OrElse colInterElem.Count = 0) Then
            Exit Sub
        End If
        For Each elem As Element In colInterElem
            ' Elements for which GetHJDSolid returns no solid are skipped and add no entries.
            Dim hjdSolid As Solid = GetHJDSolid(elem)
            If (hjdSolid Is Nothing) Then Continue For
            ' Each curve returned by GetLineSolid becomes one record, and every record shares this
            ' element and the caller's priority value.
            Dim listC As List(Of Curve) = GetLineSolid(hjdSolid, curve)
            For Each c As Curve In listC
                Dim li As New LineOverLineInfo3D
                li.curve = c
                li.elem = elem
                li.priority = priority
                listInParam.Add(li)
            Next
        Next
    End Sub


#End Region


#Region "取所有Solid的中心线 CPT中使用 2016.1.4 --解析高度一样的solid,然后根据面反算"
    '获取构件的中线图形
    Protected Function GetMidLine(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As GraphicsBlock
        ' In the curve-based branch the result stays Nothing if the helper produces nothing. The
        ' area branch instead falls back to the whole outline.
        Dim midGraphy As GraphicsBlock = Nothing
        If (TypeOf (elem.Location) Is LocationCurve) Then
            ' Walls take their outline through GetDEdgeFromInstanceLocatioin; other curve-based
            ' elements use their location graphic directly.
            If (TypeOf (elem) Is Wall) Then
                Graphics2D.GetGraphyByObjCol(GetDEdgeFromInstanceLocatioin(doc, app, elem), midGraphy)
            Else
                midGraphy = Graphics2D.GetLocationGraphy(doc, app, elem)
            End If
        Else
            Dim areaGraphy As GraphicsBlock = Nothing
            Graphics2D.GetGraphy(doc, app, elem, areaGraphy)
            If (areaGraphy Is Nothing) Then
                Return Nothing
            End If
            Dim width As Double = 0
            Dim height As Double = 0
            ' width is filled ByRef and is used below to recognise the end edges. height is filled
            ' but not read here.
            MemoryProperDataClass.GetGriderHeight(doc, elem, height, width, app)
            Dim listLineObj As List(Of GraphicsBlock) = CalcGeometry2D.TransAreaobjToLineObj(areaGraphy)
            If (listLineObj Is Nothing OrElse listLineObj.Count = 0) Then
                Return areaGraphy
            End If
            Dim listSide As New List(Of GraphicsBlock)
            For Each lineObj As GraphicsBlock In listLineObj
                ' Edges within 2 of the width are treated as ends and dropped. For a 6000 by 300
                ' rectangle with width 300, the two 300 edges go and the two 6000 edges remain as
                ' sides.
                If Not (Abs(lineObj.CalcLen() - width) < 2) Then
                    listSide.Add(lineObj)
                End If
            Next
            ' Any outline that does not leave exactly two sides, such as an L shape or a square
            ' whose edges all match the width, is returned unchanged instead of a midline.
            If (listSide.Count <> 2) Then
                Return areaGraphy
            End If
            Dim side1 As GraphicsBlock = listSide(0)
            Dim side2 As GraphicsBlock = listSide(1)
            Dim ptBeg As PointDouble = Nothing
            Dim ptEnd As PointDouble = Nothing
            ' Only side2's start point is used, as the direction for the shift below; its end
            ' point is ignored.
            side2.GetBegEndPoint(ptBeg, ptEnd)
            Dim dist As Double = ComponentMath.GetTwoObjDist(side1, side2)
            If (dist <= 0) Then
                Return areaGraphy
            End If
            ' side1 is moved half the side spacing toward side2's start point. With sides 300
            ' apart it shifts 150 and lands on the centre line.
            midGraphy = LayerObjectClass.GetMoveObj(side1, dist / 2, ptBeg)
        End If
        Return midGraphy
    End Function

    '获取单个平面图solid生成的中线
    Private Function GetMidLine(colFace As Collection) As List(Of Curve)
        Dim listLine As New List(Of Curve)

        ' Nothing yields an empty list. Faces without qualifying parallel edge pairs also add
        ' nothing.
        If (colFace Is Nothing) Then Return listLine

        For Each curFace As Face In colFace
            ' dic groups parallel edge pairs by their spacing in whole millimetres. It is rebuilt
            ' for each face, so spacings from different faces never mix.
            Dim dic As New Dictionary(Of Integer, List(Of TrenchInfo))
            curFace.ComputeNormal(New UV(0.5, 0.5))
            Dim listEdge2D As New List(Of Edge)
            ' With exactly two loops, only pairs taking one edge from each loop are measured.
            ' listEdge2D stays empty in this branch, so the crossing test below has no edges to
            ' check.
            If (curFace.EdgeLoops.Size = 2) Then
                For Each face1 As Edge In curFace.EdgeLoops(0)
                    Dim c1 As Curve = face1.AsCurve
                    For Each face2 As Edge In curFace.EdgeLoops(1)
                        Dim c2 As Curve = face2.AsCurve
                        If (c1.GetType Is c2.GetType() AndAlso TypeOf (c1) Is Line) Then

                            Dim line1 As Line = c1
                            Dim line2 As Line = c2
                            ' A near-zero cross product means the directions are parallel or
                            ' opposite; both cases count.
                            If (line1.Direction.CrossProduct(line2.Direction).GetLength < GeometryMath.Precision2) Then
                                ' k1 is the parameter of the foot of the perpendicular from
                                ' line2's origin onto line1's infinite line. Example: line1 from
                                ' (0,0,0) with direction (1,0,0), line2 origin (3,0.5,0). Then k1
                                ' is 3, the foot is (3,0,0), and the gap is 0.5 ft, which is 152.4
                                ' mm.
                                Dim k1 As Double = line1.Direction.DotProduct(line2.Origin - line1.Origin) / line1.Direction.DotProduct(line1.Direction)
                                ' Assigning to Integer rounds the millimetre gap (152.4 becomes
                                ' 152), so gaps within a millimetre of each other usually share a
                                ' key.
                                Dim dis As Integer = (line1.Origin + line1.Direction * k1).DistanceTo(line2.Origin) * 304.8
                                ' A zero gap means the edges are collinear and enclose no width,
                                ' so they are not grouped.
                                If (dis <> 0) Then
                                    Dim widthList As List(Of TrenchInfo) = Nothing
                                    If (dic.ContainsKey(dis)) Then
                                        widthList = dic(dis)
                                    Else
                                        widthList = New List(Of TrenchInfo)
                                        dic.Add(dis, widthList)
                                    End If
                                    Dim Info As New TrenchInfo
                                    Info.curve1 = face1
                                    Info.curve2 = face2
                                    Info.width = dis
                                    widthList.Add(Info)
                                End If
                            End If
                        End If

                    Next
                Next
            Else
                ' Only the first loop is examined, pairing each edge with every later edge of that
                ' loop.
                Dim EL As EdgeArray = curFace.EdgeLoops(0)
                ' Each pair i<j is visited once. Every edge is added to listEdge2D.
                For eli1 As Integer = 0 To EL.Size - 1
                    Dim c1 As Curve = EL(eli1).AsCurve()
                    listEdge2D.Add(EL(eli1))
                    For eli2 As Integer = eli1 + 1 To EL.Size - 1
                        Dim c2 As Curve = EL(eli2).AsCurve()
                        If (c1.GetType Is c2.GetType() AndAlso TypeOf (c1) Is Line) Then

                            Dim line1 As Line = c1
                            Dim line2 As Line = c2
                            If (line1.Direction.CrossProduct(line2.Direction).GetLength < GeometryMath.Precision2) Then
                                Dim k1 As Double = line1.Direction.DotProduct(line2.Origin - line1.Origin) / line1.Direction.DotProduct(line1.Direction)
                                Dim dis As Integer = (line1.Origin + line1.Direction * k1).DistanceTo(line2.Origin) * 304.8
                                If (dis <> 0) Then

                                    Dim widthList As List(Of TrenchInfo) = Nothing
                                    If (dic.ContainsKey(dis)) Then
                                        widthList = dic(dis)
                                    Else
                                        widthList = New List(Of TrenchInfo)
                                        dic.Add(dis, widthList)
                                    End If
                                    Dim Info As New TrenchInfo
                                    Info.curve1 = EL(eli1)
                                    Info.curve2 = EL(eli2)
                                    Info.width = dis
                                    widthList.Add(Info)
                                End If
                            End If
                        End If

                    Next
                Next


            End If

            ' Picks the spacing shared by the most pairs, and ties go to the smaller spacing. With
            ' 200 and 600 both having 3 pairs and 6000 having 1, the width 200 wins. An empty dic
            ' leaves maxList empty, and the face yields no lines.
            Dim maxList As List(Of TrenchInfo) = New List(Of TrenchInfo)
            Dim w As Integer = Integer.MaxValue
            Dim maxCount As Integer = Integer.MinValue
            For Each kvp As KeyValuePair(Of Integer, List(Of TrenchInfo)) In dic
                If kvp.Value.Count > maxCount Then
                    w = kvp.Key
                    maxList = kvp.Value
                    maxCount = kvp.Value.Count
                ElseIf (kvp.Value.Count = maxCount) Then
                    If kvp.Key < w Then
                        w = kvp.Key
                        maxList = kvp.Value
                    End If
                End If
            Next

            ' Records edges already used, keyed by hash code, so each edge contributes to at most
            ' one midline per face.
            Dim dicEdge As New Dictionary(Of Integer, Edge)
            For Each info As TrenchInfo In maxList
                ' The direct cast to Line holds because only pairs of Line curves were grouped.
                Dim c1 As Line = info.curve1.AsCurve()
                Dim c2 As Line = info.curve2.AsCurve()
                If Not dicEdge.ContainsKey(info.curve1.GetHashCode()) AndAlso Not dicEdge.ContainsKey(info.curve2.GetHashCode()) Then


                    ' m joins the midpoints of the two edges (normalised parameter 0.5) and serves
                    ' as the probe for the tests below.
                    Dim m As Line = Line.CreateBound(c1.Evaluate(0.5, True), c2.Evaluate(0.5, True))

                    Dim tmp As Boolean = False

                    Dim p As XYZ = m.Evaluate(0.5, True)
                    ' If m's midpoint does not project onto the face, the space between the edges
                    ' lies outside the face, so the pair is skipped.
                    If (curFace.Project(p) Is Nothing) Then
                        Continue For
                    End If

                    ' A pair is rejected if m crosses any other edge of the loop, because then
                    ' another part of the boundary lies between the two edges.
                    For Each ce As Edge In listEdge2D
                        Dim c As Curve = ce.AsCurve
                        ' The pair's own edges are recognised by hash code and excluded from the
                        ' crossing test.
                        If (ce.GetHashCode() = info.curve1.GetHashCode() OrElse ce.GetHashCode() = info.curve2.GetHashCode()) Then
                            Continue For
                        End If

                        Dim intera As IntersectionResultArray = Nothing
                        c.Intersect(m, intera)
                        If (intera IsNot Nothing AndAlso intera.Size <> 0) Then
                            tmp = True
                            Exit For
                        End If

                    Next
                    If (tmp = False) Then
                        dicEdge.Add(info.curve1.GetHashCode(), info.curve1)
                        dicEdge.Add(info.curve2.GetHashCode(), info.curve2)
                        Dim p10 As XYZ = c1.GetEndPoint(0)
                        Dim p11 As XYZ = c1.GetEndPoint(1)
                        Dim p20 As XYZ = c2.GetEndPoint(0)
                        Dim p21 As XYZ = c2.GetEndPoint(1)

                        ' Opposite directions would pair one edge's start with the other's end, so
                        ' c2's ends are swapped. Example: c1 runs (0,0) to (10,0) and c2 runs
                        ' (10,2) to (0,2). After the swap the midline is (0,1) to (10,1); without
                        ' it both averages would be (5,1).
                        If (Abs((p11 - p10).AngleTo(p21 - p20) - Math.PI) < PRECISION) Then
                            p20 = c2.GetEndPoint(1)
                            p21 = c2.GetEndPoint(0)
                        End If

                        ' Each midline end is the average of matching edge ends. If the edges
                        ' differ in length or offset, the ends lie midway between their respective
                        ' ends.
                        Dim p1 As XYZ = (p10 + p20) / 2
                        Dim p2 As XYZ = (p11 + p21) / 2
                        Dim midLine As Line = Line.CreateBound(p1, p2)
                        listLine.Add(midLine)
                    End If
                End If


            Next

        Next

        Return listLine
    End Function


    Public Function GetMidLine1(elem As Element, ByRef listDTPoint As List(Of Curve)) As List(Of Curve)
        ' A Nothing result gives an empty list. Otherwise each solid's lines are appended in turn,
        ' and solids contribute independently.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim listLine As New List(Of Curve)
        If (solids Is Nothing) Then Return listLine
        For Each sld As Solid In solids
            Dim colFace As New Collection
            Dim union As GraphicsBlock = Nothing
            ' maxZ is the top of the box in millimetres. Max is box-local, and adding
            ' Transform.Origin applies only the box's translation.
            Dim maxZ As Double = (sld.GetBoundingBox().Max + sld.GetBoundingBox().Transform.Origin).Z * 304.8

            For Each curFace As Face In sld.Faces
                ' Only planar faces whose normal at mid-parameter points downward (Z below
                ' -0.0001) are flattened, so underside outlines are used.
                If (TypeOf (curFace) Is PlanarFace AndAlso curFace.ComputeNormal(New UV(0.5, 0.5)).Z < -0.0001) Then
                    Dim g As GraphicsWithHole() = Nothing
                    CalcTransform.TransformFaceToAreaGraphy(curFace, g)
                    If (g IsNot Nothing) Then
                        For Each g1 As GraphicsWithHole In g
                            colFace.Add(g1.areaObj)
                            If (g1.holeObjs IsNot Nothing AndAlso g1.holeObjs.Length > 0) Then
                                For Each h As GraphicsBlock In g1.holeObjs
                                    ' union ends as the single smallest-area hole across all those
                                    ' faces, not a merge of the holes.
                                    If (union Is Nothing) Then
                                        union = h
                                    Else
                                        If (union.CalcArea > h.CalcArea) Then
                                            union = h
                                        End If
                                    End If

                                Next
                            End If
                        Next
                    End If
                End If
            Next

            ' A solid without such faces contributes nothing.
            If (colFace.Count = 0) Then Continue For
            UnionAreaGraphyCollinearLines(union)

            If (union Is Nothing) Then
                Dim areaGraphy As GraphicsBlock = Nothing
                If (colFace.Count = 1) Then
                    ' Collection is 1-based, so colFace(1) is its only outline.
                    areaGraphy = colFace(1)
                    UnionAreaGraphyCollinearLines(areaGraphy)
                Else
                    areaGraphy = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, colFace)
                    UnionAreaGraphyCollinearLines(areaGraphy)
                End If
                If (areaGraphy IsNot Nothing) Then
                    ' Without a hole, the overload also receives listDTPoint, so it can add to the
                    ' caller's list.
                    listLine.AddRange(GetMidLine(areaGraphy, maxZ, listDTPoint))
                End If
            Else
                Dim areaGraphy As GraphicsBlock = Nothing
                If (colFace.Count = 1) Then
                    areaGraphy = colFace(1)
                Else
                    ' With a hole, the largest outline is chosen by direct area comparison and
                    ' paired with the smallest hole.
                    For Each g As GraphicsBlock In colFace
                        If (areaGraphy Is Nothing) Then
                            areaGraphy = g
                        Else
                            If (areaGraphy.CalcArea() < g.CalcArea()) Then
                                areaGraphy = g
                            End If
                        End If
                    Next
                End If
                UnionAreaGraphyCollinearLines(areaGraphy)
                If (areaGraphy IsNot Nothing) Then
                    ' listDTPoint is not passed in the hole branch.
                    listLine.AddRange(GetMidLine(areaGraphy, union, maxZ))
                End If

            End If


        Next
        Return listLine
    End Function

    Public Function GetMidLine1(s As Solid, ByRef listDTPoint As List(Of Curve), Optional ByRef width As Double = 0) As List(Of Curve)
        Dim listLine As New List(Of Curve)
        Dim colFace As New Collection
        Dim union As GraphicsBlock = Nothing
        Dim maxZ As Double = (s.GetBoundingBox().Max + s.GetBoundingBox().Transform.Origin).Z * 304.8

        For Each curFace As Face In s.Faces
            ' Here faces must point upward (normal Z within 0.0001 of 1), the opposite of the
            ' element overload, so top outlines are used.
            If (TypeOf (curFace) Is PlanarFace AndAlso Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < 0.0001) Then
                Dim g As GraphicsWithHole() = Nothing
                CalcTransform.TransformFaceToAreaGraphy(curFace, g)
                If (g IsNot Nothing) Then
                    For Each g1 As GraphicsWithHole In g
                        colFace.Add(g1.areaObj)
                        If (g1.holeObjs IsNot Nothing AndAlso g1.holeObjs.Length > 0) Then
                            For Each h As GraphicsBlock In g1.holeObjs
                                If (union Is Nothing) Then
                                    union = h
                                Else
                                    If (union.CalcArea > h.CalcArea) Then
                                        union = h
                                    End If
                                End If

                            Next
                        End If
                    Next
                End If
            End If
        Next

        If (colFace.Count = 0) Then Return listLine
        UnionAreaGraphyCollinearLines(union)

        If (union Is Nothing) Then
            Dim areaGraphy As GraphicsBlock = Nothing
            If (colFace.Count = 1) Then
                ' Unlike the element overload, a single outline is passed on without
                ' UnionAreaGraphyCollinearLines.
                areaGraphy = colFace(1)
            Else
                areaGraphy = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, colFace)
                UnionAreaGraphyCollinearLines(areaGraphy)
            End If
            If (areaGraphy Is Nothing) Then
                Return listLine
            End If
            ' width is passed ByRef through to GetMidLine, so the caller receives whatever value
            ' that overload writes.
            listLine.AddRange(GetMidLine(areaGraphy, maxZ, listDTPoint, width))
        Else
            Dim areaGraphy As GraphicsBlock = Nothing
            If (colFace.Count = 1) Then
                areaGraphy = colFace(1)
            Else
                For Each g As GraphicsBlock In colFace
                    If (areaGraphy Is Nothing) Then
                        areaGraphy = g
                    Else
                        If (areaGraphy.CalcArea() < g.CalcArea()) Then
                            areaGraphy = g
                        End If
                    End If
                Next
            End If

            If (areaGraphy Is Nothing) Then
                Return listLine
            End If
            ' Unlike the element overload, the hole branch also passes listDTPoint.
            listLine.AddRange(GetMidLine(areaGraphy, union, maxZ, listDTPoint))
        End If

        Return listLine
    End Function


    ''' 合并管线和管线之间的连接部分,如果跨度超过连接的地方,单独生成一条三维线  2016.1.12
    ''' <summary>
    ''' 合并管线和管线之间的连接部分,如果跨度超过连接的地方,单独生成一条三维线  2016.1.12
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <param name="listDTPoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMidLine2(solid As Solid, ByRef listDTPoint As List(Of Curve)) As List(Of Curve)
        Dim listLine As New List(Of Curve)
        If (solid Is Nothing) Then Return listLine

        Dim muitiBound As New Collection
        Dim maxZ As Double = (solid.GetBoundingBox().Max + solid.GetBoundingBox().Transform.Origin).Z * 304.8
        Dim blockData As New GraphicsBlockDataClass


        For Each f As Face In solid.Faces
            ' Faces with normal Z near zero (vertical sides) are ignored; top, bottom and sloped
            ' faces are flattened.
            If (Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.0001) Then Continue For
            Dim b As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(f)
            ' Each outline is drawn into blockData for the closed-region search and also kept in
            ' muitiBound for the point tests below.
            blockData.DrawObj(b, 1)
            muitiBound.Add(b)
        Next

        Dim closeClass As New CloseClassNew
        Dim maxClosePs As Collection() = Nothing
        Dim maxCloses As Collection() = Nothing
        ' DelSameObj runs before SetData, so CloseClassNew receives the reduced key list and
        ' dictionary.
        blockData.DelSameObj()
        closeClass.SetData(blockData.Tkeylist, blockData.BlockInfoDic)
        closeClass.GetMaxCloseArea(maxClosePs, maxCloses)

        Dim maxCollection As New Collection
        Dim unionMultiBound As New Collection

        ' Without outer closed boundaries, the result is an empty list.
        If (maxClosePs Is Nothing) Then Return listLine
        For i As Integer = 0 To maxClosePs.Length - 1
            Dim col As Collection = maxClosePs(i)
            Dim union As UnionBlock = Nothing
            closeClass.UnionPsToUnion(col, union)

            UnionAreaGraphyCollinearLines(union)
            If (union IsNot Nothing) Then
                unionMultiBound.Add(union)
            End If
        Next
        ' Keeps only boundaries not fully contained in another one, leaving the outermost
        ' outlines. The point from GetUnionIntPt is not used in this loop.
        For i As Integer = 1 To unionMultiBound.Count
            Dim union As GraphicsBlock = unionMultiBound(i)
            LayerObjectClass.GetUnionIntPt(union)
            Dim flag As Boolean = False
            For j As Integer = 1 To unionMultiBound.Count
                If (i = j) Then Continue For
                If (LayerObjectClass.IsFullContain(unionMultiBound(j), union)) Then
                    flag = True
                    Exit For
                End If
            Next
            If (flag = False) Then
                maxCollection.Add(union)
            End If
        Next

        ' A second pass over the same data, where GetAllClose returns every closed region rather
        ' than only the outermost.
        maxCloses = Nothing
        blockData.DelSameObj()
        closeClass.SetData(blockData.Tkeylist, blockData.BlockInfoDic)
        closeClass.GetAllClose(maxCloses)

        Dim maxCloseCollection As New Collection
        For i As Integer = 0 To maxCloses.Length - 1
            Dim col As Collection = maxCloses(i)
            Dim union As UnionBlock = Nothing
            closeClass.UnionPsToUnion(col, union)
            ' The interior point is taken before collinear lines are merged.
            Dim pt As PointDouble = LayerObjectClass.GetUnionIntPt(union)

            UnionAreaGraphyCollinearLines(union)
            Dim tmp As Boolean = False
            For Each g As GraphicsBlock In muitiBound
                If (LayerObjectClass.IsVisible(g, pt)) Then
                    tmp = True
                    Exit For
                End If
            Next
            ' A region is kept as an opening only when IsVisible places its interior point in none
            ' of the flattened face outlines.
            If (tmp = False) Then
                maxCloseCollection.Add(union)
            End If


        Next


        ' Each outer outline takes the first opening whose interior point IsVisible places inside
        ' it, and uses the hole-aware overload; later openings for that outline are not used.
        For Each graph As GraphicsBlock In maxCollection
            Dim tmp As Boolean = False
            For Each unionClose As GraphicsBlock In maxCloseCollection

                Dim pt As PointDouble = LayerObjectClass.GetUnionIntPt(unionClose)

                If (LayerObjectClass.IsVisible(graph, pt)) Then

                    listLine.AddRange(GetMidLine(graph, unionClose, maxZ))

                    tmp = True
                    Exit For
                End If

            Next

            If (tmp = False) Then
                ' Outlines with no opening use the plain overload, which is the only call here
                ' that receives listDTPoint.
                listLine.AddRange(GetMidLine(graph, maxZ, listDTPoint))
            End If
        Next

        Return listLine
    End Function


#End Region

End Class
