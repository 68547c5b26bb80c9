' Builds EWDraw boolean solids between a current solid and the elements that intersect it, and
' derives trench centrelines from the outline edges (lines or arcs) of UnionBlock outlines. Each
' GetMidLine overload pairs parallel edges of the same type and groups the pairs by whole-number
' distance. It picks one width group, drops pairs whose connecting segment fails the visibility
' test or crosses another edge (IsTowObjIntersect), and turns each remaining pair into a Revit
' Line or Arc at the given height. Lengths are divided by 304.8, the millimetres in a foot,
' because Revit's internal length unit is the foot. A result whose centreline count does not match
' what the edge count expects is thrown away.
Imports System.Math
Imports Autodesk.Revit.DB
Imports System.IO
Imports Autodesk.Revit.UI
Imports CADLib
Imports GraphicsMathLib
Imports CPTCalc.ArithClass
Imports RevitEWDrawConversionLib.RevitEWDrawConversion
Imports RevitEWDrawConversionLib
Imports System.Drawing

Partial Public Class BaseGraphy

#Region "辅助函数(不属于主算法)"
    '主要包括绘制管线，绘制切割体等；辅助主算法完成计算      

    Public Sub GetInterAndDiffSolidEW(ByVal EWDrawObj As RevitEWDrawConversion, _
                                      ByVal curSolid As Integer, _
                                      ByVal colInterElem As Microsoft.VisualBasic.Collection, _
                                      ByRef colInterSolid As Microsoft.VisualBasic.Collection, _
                                      ByRef colDiffSolid As Microsoft.VisualBasic.Collection, _
                                      ByRef colErrorCpt As Microsoft.VisualBasic.Collection)

        ' A null or empty collection returns at once and leaves all three ByRef collections
        ' untouched.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub

        ' Each element becomes its own EWDraw solid handle; a returned handle of 0 is treated as
        ' "no solid" by both boolean steps below.
        For Each tmpElem As Element In colInterElem
            Try
                '求相交构件的相交实体
                Dim tmpElemSolid As Integer = CreationClass.CreateElementSolidInEWDraw(m_doc, EWDrawObj, tmpElem)

                ' Intersection of the current solid with the element solid; only non-zero handles
                ' are collected.
                Dim tmpIntersectSolid As Integer = EWDrawObj.ExcuteIntersectBoolean(curSolid, tmpElemSolid)
                If tmpIntersectSolid <> 0 Then

                    colInterSolid.Add(tmpIntersectSolid)
                End If

                ' Operand order matters: this is the element solid minus the current solid, not
                ' the reverse.
                Dim tmpDiffSolid As Integer = EWDrawObj.ExcuteDifferenceBoolean(tmpElemSolid, curSolid)
                If tmpDiffSolid <> 0 Then
                    colDiffSolid.Add(tmpDiffSolid)
                End If

            Catch ex As Exception
                ' A failure on one element is logged against it in colErrorCpt and the loop moves
                ' on, so the other elements are still processed.
                CalcLogClass.CptSubErrorlog(tmpElem, colErrorCpt)
                Continue For
            End Try

        Next

    End Sub


    '获取最大的开井的中线
    Public Function GetMidLine(ByVal Areaobj As GraphicsBlock, ByVal height As Double, ByRef listDTPoint As List(Of Curve), Optional ByRef width As Double = 0) As List(Of Curve)
        '构造边界地块的中线
        Dim listMidLine As New List(Of Curve)

        ' Key is the rounded distance between two parallel edges; each value holds every candidate
        ' edge pair found at that width.
        Dim listMidInfo As New Dictionary(Of Integer, List(Of TrenchInfo))
        Dim border As GraphicsBlock = Areaobj
        '根据外边界，查询所有的开井的中线宽度，弓形（多段线）

        Dim colData As Microsoft.VisualBasic.Collection = CType(border, UnionBlock).data
        '找到两两平行对象
        For i As Integer = 1 To colData.Count - 1

            ' The Collection is 1-based, and i stops at Count-1 while j starts at i+1, so each
            ' unordered pair of edges is tested exactly once.
            Dim Obj1 As GraphicsBlock = colData(i)
            For j As Integer = i + 1 To colData.Count
                Dim Obj2 As GraphicsBlock = colData(j)
                ' Only edges of the same runtime type are paired (line with line, arc with arc),
                ' and only when IsParallelObj accepts them.
                If Obj1.GetType Is Obj2.GetType AndAlso LayerObjectClass.IsParallelObj(Obj1, Obj2) Then
                    ' The distance is truncated to Integer for grouping, and a distance of 0 is
                    ' skipped so coincident edges never form a pair.
                    Dim dist As Integer = GetTowObjDist(Obj1, Obj2)
                    If dist = 0 Then Continue For
                    '微调到最近的整数
                    Dim layerList As List(Of TrenchInfo) = Nothing

                    If listMidInfo.ContainsKey(dist) Then
                        layerList = listMidInfo(dist)
                    Else
                        layerList = New List(Of TrenchInfo)
                        listMidInfo.Add(dist, layerList)
                    End If
                    Dim trench As New TrenchInfo
                    trench.Obj1 = Obj1
                    trench.Obj2 = Obj2
                    trench.width = dist
                    layerList.Add(trench)
                End If
            Next
        Next

        '如果构件是单数
        If colData.Count Mod 2 = 1 Then
            ' An odd edge count returns an empty list and leaves width and listDTPoint as the
            ' caller passed them.
            Return listMidLine
        End If

        Dim tgrecInfo As List(Of TrenchInfo) = Nothing
        Dim tgrecWidth As Integer = Integer.MaxValue
        '对同宽度层次进行过滤,找到最大的开井宽度和层数，并且宽度唯一
        Dim minCount As Integer = colData.Count / 2.0 - 1
        ' The threshold starts at Count/2-1 and rises to the size of each group that beats it. A
        ' group with exactly that many pairs also qualifies through the ElseIf, because tgrecWidth
        ' starts at MaxValue. Example with 8 edges, threshold 3: groups {100:3, 80:3, 120:4} end
        ' with width 120. If every group has 3 pairs, the smallest width, 80, wins.
        For Each item In listMidInfo
            If item.Value.Count > minCount Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
                minCount = item.Value.Count
            ElseIf item.Value.Count = minCount AndAlso item.Key < tgrecWidth Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
            End If
        Next

        ' No group reached the threshold, so the result is empty and width stays unchanged.
        If tgrecInfo Is Nothing Then Return listMidLine

        ' Width is reported now, but it is reset to 0 at the end if the centreline count check
        ' fails.
        width = tgrecWidth
        ' Tracks edges already used so each edge feeds at most one centreline; when pairs overlap,
        ' the earlier pair in tgrecInfo wins.
        Dim dictMatchObj As New Dictionary(Of Integer, GraphicsBlock)
        For Each trench In tgrecInfo
            Dim obj1 As GraphicsBlock = trench.Obj1
            Dim obj2 As GraphicsBlock = trench.Obj2
            If dictMatchObj.ContainsValue(trench.Obj1) Then Continue For
            If dictMatchObj.ContainsValue(trench.Obj2) Then Continue For
            ' The midpoints of the two edges define a short connector across the trench, which the
            ' checks below test.
            Dim pt1 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj1) '线段中点
            Dim pt2 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj2) '线段中点
            '构建中线
            Dim polyLine As PolyLineBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim isBreak As Boolean = False
            ' The connector's midpoint is used for the visibility test and, for arc pairs, as the
            ' third point of the centre arc.
            Dim midPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(polyLine)

            ' The pair is skipped when the connector midpoint fails IsVisible against the outline.
            If LayerObjectClass.IsVisible(Areaobj, midPt) = False Then Continue For

            ' A connector that crosses any edge other than the pair's own two shows that something
            ' lies between them, so the pair is rejected.
            For Each item As GraphicsBlock In colData
                If item Is trench.Obj1 OrElse item Is trench.Obj2 Then Continue For
                If IsTowObjIntersect(item, polyLine) Then
                    isBreak = True
                    Exit For
                End If
            Next

            If isBreak Then Continue For

            ' Edges are registered only after every check passes, so a rejected pair does not
            ' block its edges from pairing again.
            dictMatchObj.Add(trench.Obj1.GetHashCode, trench.Obj1)
            dictMatchObj.Add(trench.Obj2.GetHashCode, trench.Obj2)

            Dim obj1StartPt As PointDouble
            Dim obj1EndPt As PointDouble
            obj1.GetBegEndPoint(obj1StartPt, obj1EndPt)
            Dim obj2StartPt As PointDouble
            Dim obj2EndPt As PointDouble
            obj2.GetBegEndPoint(obj2StartPt, obj2EndPt)
            ' Endpoints are converted from millimetres to feet, and all of them take the given
            ' height as Z.
            Dim ptstart As XYZ = New XYZ(obj1StartPt.X / 304.8, obj1StartPt.Y / 304.8, height / 304.8)
            Dim ptEnd As XYZ = New XYZ(obj1EndPt.X / 304.8, obj1EndPt.Y / 304.8, height / 304.8)

            Dim startPtB As XYZ = New XYZ(obj2StartPt.X / 304.8, obj2StartPt.Y / 304.8, height / 304.8)
            Dim EndPtB As XYZ = New XYZ(obj2EndPt.X / 304.8, obj2EndPt.Y / 304.8, height / 304.8)
            '需要判断是否两个点
            Dim ang As Double = (ptEnd - ptstart).AngleTo(EndPtB - startPtB)
            ' If the two edges run in opposite directions (angle about π), B's ends are swapped so
            ' start pairs with start. Example: A runs (0,0)→(1000,0) and B runs
            ' (1000,500)→(0,500); after the swap, keyLine1 joins (0,0) to (0,500) and polyMidPt1
            ' is (0,250).
            If Math.Abs(ang - Math.PI) < PRECISION Then
                Dim tmpPt As XYZ = startPtB
                startPtB = EndPtB
                EndPtB = tmpPt
            End If
            ' The centreline ends are the midpoints between corresponding endpoints of the two
            ' edges.
            Dim polyMidPt1 As XYZ = (ptstart + startPtB) / 2.0
            Dim polyMidPt2 As XYZ = (ptEnd + EndPtB) / 2.0

            ' Cross lines spanning the trench at each end are returned to the caller through
            ' listDTPoint, two per accepted pair.
            Dim keyLine1 As Line = Line.CreateBound(ptstart, startPtB)
            Dim keyLine2 As Line = Line.CreateBound(ptEnd, EndPtB)
            
            listDTPoint.Add(keyLine1)
            listDTPoint.Add(keyLine2)

            ' Line pairs give a straight centreline; arc pairs give an arc through both end
            ' midpoints and the connector midpoint.
            If TypeOf trench.Obj1 Is PolyLineBlock Then
                Dim midLine As Line = Line.CreateBound(polyMidPt1, polyMidPt2)
                listMidLine.Add(midLine)
            Else
                Dim midpt3 As XYZ = New XYZ(midPt.X / 304.8, midPt.Y / 304.8, height / 304.8)
                Dim midArc As Arc = Arc.Create(polyMidPt1, polyMidPt2, midpt3)
                listMidLine.Add(midArc)
            End If
           
        Next

        '如果中线的数量不等于构件数量的一半，说明有不平行的地方，那么该孔洞为不规则地块
        If listMidLine.Count <> (colData.Count / 2.0 - 1) Then
            ' The expected centreline count is Count/2-1 (8 edges expect 3). On a mismatch, all
            ' three outputs are reset, and listDTPoint is replaced with a new list instead of
            ' being cleared.
            listMidLine = New List(Of Curve)
            listDTPoint = New List(Of Curve)
            width = 0
        End If
        Return listMidLine
    End Function


    '   根据标高返回开井的中线
    Private Function GetMidLine(ByVal Areaobj As GraphicsBlock, ByVal holeObj As GraphicsBlock, ByVal height As Double) As List(Of Curve)
        '构造边界地块的中线
        Dim listMidLine As New List(Of Curve)
        ' Same grouping as the first overload, but pairs are formed only between an edge of the
        ' area outline and an edge of the hole outline.
        Dim listMidInfo As New Dictionary(Of Integer, List(Of TrenchInfo))
        ' Gathers the edges of both outlines for the crossing test. Hole edges are added only
        ' while i = 1, so each one appears once.
        Dim listData As New List(Of GraphicsBlock)

        ' Both arguments are cast to UnionBlock, so any other GraphicsBlock type throws here.
        Dim colData As Microsoft.VisualBasic.Collection = CType(Areaobj, UnionBlock).data
        Dim colBorder As Microsoft.VisualBasic.Collection = CType(holeObj, UnionBlock).data
        '必须一致
        If colData.Count <> colBorder.Count Then Return listMidLine

        '找到两两平行对象
        For i As Integer = 1 To colData.Count

            ' When the edge counts differ, the function has already returned. Every area edge is
            ' then compared with every hole edge, using 1-based Collection indexes.
            Dim Obj1 As GraphicsBlock = colData(i)
            listData.Add(Obj1)
            For j As Integer = 1 To colBorder.Count
                Dim Obj2 As GraphicsBlock = colBorder(j)
                If i = 1 Then
                    listData.Add(Obj2)
                End If
                If Obj1.GetType Is Obj2.GetType AndAlso LayerObjectClass.IsParallelObj(Obj1, Obj2) Then
                    Dim dist As Integer = GetTowObjDist(Obj1, Obj2)
                    If dist = 0 Then Continue For
                    '微调到最近的整数
                    Dim layerList As List(Of TrenchInfo) = Nothing
                    If listMidInfo.ContainsKey(dist) Then
                        layerList = listMidInfo(dist)
                    Else
                        layerList = New List(Of TrenchInfo)
                        listMidInfo.Add(dist, layerList)
                    End If
                    Dim trench As New TrenchInfo
                    trench.Obj1 = Obj1
                    trench.Obj2 = Obj2
                    trench.width = dist
                    layerList.Add(trench)
                End If
            Next
        Next
        Dim tgrecInfo As List(Of TrenchInfo) = Nothing
        Dim tgrecWidth As Integer = Integer.MaxValue
        ' listData holds the edges of both outlines, so the threshold works out to n-1 for n edges
        ' per outline. Example: 4 + 4 edges give 8/2-1 = 3.
        Dim minCount As Integer = listData.Count / 2.0 - 1
        For Each item In listMidInfo
            If item.Value.Count > minCount Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
                minCount = item.Value.Count
            ElseIf item.Value.Count = minCount AndAlso item.Key < tgrecWidth Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
            End If
        Next

        If tgrecInfo Is Nothing Then Return listMidLine

        Dim dictMatchObj As New Dictionary(Of Integer, GraphicsBlock)
        For Each trench In tgrecInfo
            Dim obj1 As GraphicsBlock = trench.Obj1
            Dim obj2 As GraphicsBlock = trench.Obj2
            If dictMatchObj.ContainsValue(trench.Obj1) Then Continue For
            If dictMatchObj.ContainsValue(trench.Obj2) Then Continue For
            Dim pt1 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj1) '线段中点
            Dim pt2 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj2) '线段中点
            '构建中线
            Dim polyLine As PolyLineBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim isBreak As Boolean = False
            Dim midPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(polyLine)
            
            ' The connector midpoint must pass IsVisible for the area and fail it for the hole;
            ' otherwise the pair is skipped.
            If LayerObjectClass.IsVisible(Areaobj, midPt) = False OrElse LayerObjectClass.IsVisible(holeObj, midPt) Then Continue For

            For Each item In listData
                If item Is trench.Obj1 OrElse item Is trench.Obj2 Then Continue For
                If IsTowObjIntersect(item, polyLine) Then
                    isBreak = True
                    Exit For
                End If
            Next

            If isBreak Then Continue For

            dictMatchObj.Add(trench.Obj1.GetHashCode, trench.Obj1)
            dictMatchObj.Add(trench.Obj2.GetHashCode, trench.Obj2)

            Dim obj1StartPt As PointDouble
            Dim obj1EndPt As PointDouble
            obj1.GetBegEndPoint(obj1StartPt, obj1EndPt)
            Dim obj2StartPt As PointDouble
            Dim obj2EndPt As PointDouble
            obj2.GetBegEndPoint(obj2StartPt, obj2EndPt)
            Dim ptstart As XYZ = New XYZ(obj1StartPt.X / 304.8, obj1StartPt.Y / 304.8, height / 304.8)
            Dim ptEnd As XYZ = New XYZ(obj1EndPt.X / 304.8, obj1EndPt.Y / 304.8, height / 304.8)

            Dim startPtB As XYZ = New XYZ(obj2StartPt.X / 304.8, obj2StartPt.Y / 304.8, height / 304.8)
            Dim EndPtB As XYZ = New XYZ(obj2EndPt.X / 304.8, obj2EndPt.Y / 304.8, height / 304.8)
            '需要判断是否两个点
            Dim ang As Double = (ptEnd - ptstart).AngleTo(EndPtB - startPtB)
            If Math.Abs(ang - Math.PI) < PRECISION Then
                Dim tmpPt As XYZ = startPtB
                startPtB = EndPtB
                EndPtB = tmpPt
            End If
            Dim polyMidPt1 As XYZ = (ptstart + startPtB) / 2.0
            Dim polyMidPt2 As XYZ = (ptEnd + EndPtB) / 2.0

            If TypeOf trench.Obj1 Is PolyLineBlock Then
                Dim midLine As Line = Line.CreateBound(polyMidPt1, polyMidPt2)
                listMidLine.Add(midLine)
            Else
                Dim midpt3 As XYZ = New XYZ(midPt.X / 304.8, midPt.Y / 304.8, height / 304.8)
                Dim midArc As Arc = Arc.Create(polyMidPt1, polyMidPt2, midpt3)
                listMidLine.Add(midArc)
            End If
        Next

        '如果中线的数量不等于构件数量，说明有不平行的地方，那么该孔洞为不规则地块
        If listMidLine.Count <> colData.Count Then
            ' One centreline is expected per area edge (4 edges need 4). Anything else returns an
            ' empty list; this overload has no width or cross-line outputs.
            listMidLine = New List(Of Curve)
        End If
        Return listMidLine
    End Function

    '获取最大的开井的中线
    Private Function GetMidLine(ByVal Areaobj As GraphicsBlock, ByVal holeObj As GraphicsBlock, ByVal height As Double, ByRef listDTPoint As List(Of Curve), Optional ByRef width As Double = 0) As List(Of Curve)
        '构造边界地块的中线
        Dim listMidLine As New List(Of Curve)
        ' Combines the area/hole pairing of the previous overload with the width and listDTPoint
        ' outputs of the first one.
        Dim listMidInfo As New Dictionary(Of Integer, List(Of TrenchInfo))
        Dim listData As New List(Of GraphicsBlock)

        Dim colData As Microsoft.VisualBasic.Collection = CType(Areaobj, UnionBlock).data
        Dim colBorder As Microsoft.VisualBasic.Collection = CType(holeObj, UnionBlock).data

        '必须一致
        If colData.Count <> colBorder.Count Then Return listMidLine

        '找到两两平行对象
        For i As Integer = 1 To colData.Count
            Dim Obj1 As GraphicsBlock = colData(i)
            listData.Add(Obj1)
            For j As Integer = 1 To colBorder.Count

                Dim Obj2 As GraphicsBlock = colBorder(j)
                If i = 1 Then
                    listData.Add(Obj2)
                End If
                If Obj1.GetType Is Obj2.GetType AndAlso LayerObjectClass.IsParallelObj(Obj1, Obj2) Then
                    Dim dist As Integer = GetTowObjDist(Obj1, Obj2)
                    If dist = 0 Then Continue For
                    '微调到最近的整数
                    Dim layerList As List(Of TrenchInfo) = Nothing
                    If listMidInfo.ContainsKey(dist) Then
                        layerList = listMidInfo(dist)
                    Else
                        layerList = New List(Of TrenchInfo)
                        listMidInfo.Add(dist, layerList)
                    End If
                    Dim trench As New TrenchInfo
                    trench.Obj1 = Obj1
                    trench.Obj2 = Obj2
                    trench.width = dist
                    layerList.Add(trench)
                End If
            Next
        Next
        Dim tgrecInfo As List(Of TrenchInfo) = Nothing
        Dim tgrecWidth As Integer = Integer.MaxValue
        ' The threshold is again half of all collected edges minus one; a group needs at least
        ' that many pairs to be chosen.
        Dim minCount As Integer = listData.Count / 2.0 - 1
        For Each item In listMidInfo
            If item.Value.Count > minCount Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
                minCount = item.Value.Count
            ElseIf item.Value.Count = minCount AndAlso item.Key < tgrecWidth Then
                tgrecWidth = item.Key
                tgrecInfo = item.Value
            End If
        Next

        If tgrecInfo Is Nothing Then Return listMidLine

        ' Width is assigned before centrelines are built and is reset to 0 below if the count
        ' check fails.
        width = tgrecWidth
        Dim dictMatchObj As New Dictionary(Of Integer, GraphicsBlock)
        For Each trench In tgrecInfo
            Dim obj1 As GraphicsBlock = trench.Obj1
            Dim obj2 As GraphicsBlock = trench.Obj2
            If dictMatchObj.ContainsValue(trench.Obj1) Then Continue For
            If dictMatchObj.ContainsValue(trench.Obj2) Then Continue For
            Dim pt1 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj1) '线段中点
            Dim pt2 As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj2) '线段中点
            '构建中线
            Dim polyLine As PolyLineBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim isBreak As Boolean = False
            Dim midPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(polyLine)

            ' The pair is kept only when its connector midpoint passes IsVisible for the area and
            ' fails it for the hole.
            If LayerObjectClass.IsVisible(Areaobj, midPt) = False OrElse LayerObjectClass.IsVisible(holeObj, midPt) Then Continue For

            For Each item In listData
                If item Is trench.Obj1 OrElse item Is trench.Obj2 Then Continue For
                If IsTowObjIntersect(item, polyLine) Then
                    isBreak = True
                    Exit For
                End If
            Next

            If isBreak Then Continue For

            dictMatchObj.Add(trench.Obj1.GetHashCode, trench.Obj1)
            dictMatchObj.Add(trench.Obj2.GetHashCode, trench.Obj2)

            Dim obj1StartPt As PointDouble
            Dim obj1EndPt As PointDouble
            obj1.GetBegEndPoint(obj1StartPt, obj1EndPt)
            Dim obj2StartPt As PointDouble
            Dim obj2EndPt As PointDouble
            obj2.GetBegEndPoint(obj2StartPt, obj2EndPt)
            Dim ptstart As XYZ = New XYZ(obj1StartPt.X / 304.8, obj1StartPt.Y / 304.8, height / 304.8)
            Dim ptEnd As XYZ = New XYZ(obj1EndPt.X / 304.8, obj1EndPt.Y / 304.8, height / 304.8)

            Dim startPtB As XYZ = New XYZ(obj2StartPt.X / 304.8, obj2StartPt.Y / 304.8, height / 304.8)
            Dim EndPtB As XYZ = New XYZ(obj2EndPt.X / 304.8, obj2EndPt.Y / 304.8, height / 304.8)
            '需要判断是否两个点
            Dim ang As Double = (ptEnd - ptstart).AngleTo(EndPtB - startPtB)
            If Math.Abs(ang - Math.PI) < PRECISION Then
                Dim tmpPt As XYZ = startPtB
                startPtB = EndPtB
                EndPtB = tmpPt
            End If
            Dim polyMidPt1 As XYZ = (ptstart + startPtB) / 2.0
            Dim polyMidPt2 As XYZ = (ptEnd + EndPtB) / 2.0

            If TypeOf trench.Obj1 Is PolyLineBlock Then
                Dim midLine As Line = Line.CreateBound(polyMidPt1, polyMidPt2)
                listMidLine.Add(midLine)
            Else
                Dim midpt3 As XYZ = New XYZ(midPt.X / 304.8, midPt.Y / 304.8, height / 304.8)
                Dim midArc As Arc = Arc.Create(polyMidPt1, polyMidPt2, midpt3)
                listMidLine.Add(midArc)
            End If


            ' Cross lines are added after the centreline here, but they still come two per
            ' accepted pair and in the same order as the centrelines.
            Dim keyLine1 As Line = Line.CreateBound(ptstart, startPtB)
            Dim keyLine2 As Line = Line.CreateBound(ptEnd, EndPtB)

            listDTPoint.Add(keyLine1)
            listDTPoint.Add(keyLine2)
        Next
        '如果中线的数量不等于构件数量，说明有不平行的地方，那么该孔洞为不规则地块
        If listMidLine.Count <> colData.Count Then
            ' The expected count is one centreline per area edge; on a mismatch, all outputs are
            ' reset and listDTPoint becomes a new list.
            listMidLine = New List(Of Curve)
            listDTPoint = New List(Of Curve)
            width = 0
        End If
        Return listMidLine
    End Function

    ''' <summary>
    ''' Reports whether two edges cross, choosing a routine by type: line-line, line-arc in either
    ''' order, or arc-arc. Any non-PolyLineBlock is cast to ArcBlock, and its centre and radius come
    ''' from its DblMbr. Each arc angle becomes 360 minus its stored value and is passed end-first.
    ''' Example: StartAng 30 and EndAng 90 give bStartAng 330 and bEndAng 270.
    ''' </summary>
    Private Function IsTowObjIntersect(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then

                Dim obj1StartPt As PointDouble
                Dim obj1EndPt As PointDouble
                obj1.GetBegEndPoint(obj1StartPt, obj1EndPt)

                Dim obj2StartPt As PointDouble
                Dim obj2EndPt As PointDouble
                obj2.GetBegEndPoint(obj2StartPt, obj2EndPt)

                ' First intersects the lines through the two segments; IsPtDblNothing signals that
                ' no point exists, so the result is False.
                Dim tmpInterPt As PointDouble = ComponentMath.GetTowLineIntersecPt(obj1StartPt, obj1EndPt, obj2StartPt, obj2EndPt)
                If ComponentMath.IsPtDblNothing(tmpInterPt) Then
                    Return False
                End If
                ' IsLineLineBreak then decides whether that point lies on both segments.
                If ComponentMath.IsLineLineBreak(obj1StartPt, obj1EndPt, obj2StartPt, obj2EndPt, tmpInterPt) Then
                    Return True
                Else
                    Return False
                End If
               
            Else
                Dim obj1StartPt As PointDouble
                Dim obj1EndPt As PointDouble
                obj1.GetBegEndPoint(obj1StartPt, obj1EndPt)

                ' The arc's circle is rebuilt from its DblMbr before intersecting it with the
                ' line.
                Dim tmpOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim tmpRadius As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Dim bEndAng As Double = 360 - CType(obj2, ArcBlock).EndAng
                Dim bStartAng As Double = 360 - CType(obj2, ArcBlock).StartAng
                Dim tmpInterPtArray() As PointDouble = Nothing '相交点
                ComponentMath.GetArcLineIntersectPt(obj1StartPt, obj1EndPt, tmpOriginPt, tmpRadius, bEndAng, bStartAng, tmpInterPtArray)
                ' Fewer than two returned points, including a single point, is treated as no
                ' crossing.
                If tmpInterPtArray Is Nothing OrElse tmpInterPtArray.Length < 2 Then
                    Return False
                End If

                ' The edges cross only when some candidate point lies both within the arc's
                ' angular span and on the line segment.
                For i As Integer = 0 To tmpInterPtArray.Length - 1
                    If ComponentMath.IsBreakArc(tmpOriginPt, tmpRadius, bEndAng, bStartAng, tmpInterPtArray(i)) AndAlso
                    ComponentMath.IsBreakLine(obj1StartPt, obj1EndPt, tmpInterPtArray(i)) Then
                        Return True
                    End If
                Next
                Return False
            End If

        End If

        ' Reached only when obj1 is an arc; this mirrors the line-arc case with the roles of the
        ' two objects swapped.
        If TypeOf obj2 Is PolyLineBlock Then


            Dim obj2StartPt As PointDouble
            Dim obj2EndPt As PointDouble
            obj2.GetBegEndPoint(obj2StartPt, obj2EndPt)
            Dim tmpOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim tmpRadius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
            Dim bEndAng As Double = 360 - CType(obj1, ArcBlock).EndAng
            Dim bStartAng As Double = 360 - CType(obj1, ArcBlock).StartAng
            Dim tmpInterPtArray() As PointDouble = Nothing '相交点
            ComponentMath.GetArcLineIntersectPt(obj2StartPt, obj2EndPt, tmpOriginPt, tmpRadius, bEndAng, bStartAng, tmpInterPtArray)
            If tmpInterPtArray Is Nothing OrElse tmpInterPtArray.Length < 2 Then
                Return False
            End If

            For i As Integer = 0 To tmpInterPtArray.Length - 1
                If ComponentMath.IsBreakArc(tmpOriginPt, tmpRadius, bEndAng, bStartAng, tmpInterPtArray(i)) AndAlso _
                ComponentMath.IsBreakLine(obj2StartPt, obj2EndPt, tmpInterPtArray(i)) Then
                    Return True
                End If
            Next
            Return False
        End If

        ' Both edges are arcs: intersect their full circles, then keep a point only if it lies
        ' within both arc spans.
        Dim tmpOriginPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
        Dim tmpRadius1 As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
        Dim bEndAng1 As Double = 360.0 - CType(obj1, ArcBlock).EndAng
        Dim bStartAng1 As Double = 360.0 - CType(obj1, ArcBlock).StartAng

        Dim tmpOriginPt2 As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
        Dim tmpRadius2 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
        Dim bEndAng2 As Double = 360.0 - CType(obj2, ArcBlock).EndAng
        Dim bStartAng2 As Double = 360.0 - CType(obj2, ArcBlock).StartAng

        Dim tmpInterPtArray1() As PointDouble = Nothing '相交点
        ComponentMath.GetTowArcIntersectPt(tmpOriginPt1, tmpRadius1, tmpOriginPt2, tmpRadius2, tmpInterPtArray1)
        ' As in the line-arc case, fewer than two circle intersection points returns False.
        If tmpInterPtArray1 Is Nothing OrElse tmpInterPtArray1.Length < 2 Then
            Return False
        End If

        For i As Integer = 0 To tmpInterPtArray1.Length - 1
            If ComponentMath.IsBreakArc(tmpOriginPt1, tmpRadius1, bEndAng1, bStartAng1, tmpInterPtArray1(i)) AndAlso _
            ComponentMath.IsBreakArc(tmpOriginPt2, tmpRadius2, bEndAng2, bStartAng2, tmpInterPtArray1(i)) Then
                Return True
            End If
        Next

        Return False
    End Function

#End Region

End Class
