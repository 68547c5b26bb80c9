' Measures how other model elements meet the current element in plan: the plan area trenches and
' JSJ elements share with it, the length of nearby pole outlines lying outside its area, and the
' hole outlines of boards and rooms. Each measurement turns Revit geometry into 2D GraphicsBlock
' outlines, intersects them with the current outline (CurGraphy or a passed area) through
' GetOverGraphy or related overlay calls, and sums CalcArea or CalcLen of the resulting pieces.
' Height ranges come from MemoryProperDataClass, and the pole and room methods keep only elements
' whose bottom-to-top range meets that of the current element. The trench, pole and JSJ methods
' record each counted element's id once in col3DCheckId. Hole, pole and room results are paired
' with OverObjClass records that hold the outline, its up and down heights and the element id.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI

Imports CadLib
Imports System.Math
Imports ElevationLib
Imports CptLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Sums the plan area each trench shares with ldmAreaGraphy. Trenches with no largest-area
    ''' outline, or that share nothing, add 0, and empty or missing inputs return 0.
    ''' </summary>
    Private Function GetTrenchArea(colCrossTrench As Collection, ldmAreaGraphy As GraphicsBlock, ByRef col3DCheckId As Collection) As Double
        GetTrenchArea = 0.0


        If colCrossTrench Is Nothing OrElse colCrossTrench.Count = 0 Then Return 0.0

        If ldmAreaGraphy Is Nothing Then Return 0.0

        Dim curTrenchArea = 0.0

        ' colCrossTrench is a VB Collection, so its items are indexed from 1 to Count.
        For i = 1 To colCrossTrench.Count
            ' An exception raised while handling one trench is caught, so that trench adds nothing
            ' and the loop goes on to the next.
            Try
                Dim trenchGraphy = CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, colCrossTrench(i))
                If trenchGraphy Is Nothing Then Continue For
                Dim areaGraphy_over As GraphicsBlock() = Nothing
                Call GetOverGraphy(GraphicsMathLib.PubModule.CadObj, ldmAreaGraphy, trenchGraphy, areaGraphy_over)

                If areaGraphy_over Is Nothing Then Continue For

                For Each curOverGraphy In areaGraphy_over
                    ' The overlap can come back as several separate pieces, and all their areas
                    ' are added. Example: pieces of 1.5 and 0.5 add 2.0.
                    curTrenchArea += curOverGraphy.CalcArea
                Next

                ' col3DCheckId is keyed by the id string, and Collection.Add throws on a duplicate
                ' key. The Contains check lets the same element be met again without error. Only
                ' trenches with a non-Nothing overlap result are recorded.
                If col3DCheckId.Contains(colCrossTrench(i).Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(colCrossTrench(i).Id.IntegerValue, colCrossTrench(i).Id.IntegerValue.ToString)
                End If

            Catch ex As Exception

            End Try
        Next

        GetTrenchArea = curTrenchArea

    End Function

    ''' <summary>
    ''' Adds up the lengths of the pieces GetNotOverObj1Line1 returns for each related pole whose
    ''' outline is not fully inside AreaObj. Related poles that lie fully inside add no length and
    ''' get no record.
    ''' </summary>
    Private Function GetFloorGroudPoleLen(colCrossPole As Collection, curElem As Element, AreaObj As CadLib.GraphicsBlock, ByRef poleObjs() As CadLib.GraphicsBlock, ByRef colPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        Dim curLen As Double = 0.0
        Dim uselessPoles = GetLDMRelationPole(colCrossPole, curElem)


        If uselessPoles Is Nothing OrElse uselessPoles.Count = 0 Then Return 0.0
        ' colPoleParam is replaced only when at least one related pole exists. With none, the
        ' method returns 0 and leaves the caller's collection as it was.
        colPoleParam = New Collection
        For Each uselessPole In uselessPoles
            Dim upDoorHeight As Integer = 0
            Dim downDoorHeight As Integer = 0


            ' The heights are read first so they can be stored in the OverObjClass record further
            ' down.
            Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, uselessPole, upDoorHeight, downDoorHeight)


            Dim poleGraphy = CalcGeometry3D.GetPoleGraphy(m_doc, uselessPole)

            If poleGraphy Is Nothing Then Continue For
            ' Poles with no outline or a zero area are skipped entirely and get no record.
            If poleGraphy.CalcArea <= 0 Then
                Continue For
            End If
            '如果在图形内
            If IsFullContain(AreaObj, poleGraphy) = True Then

            Else
                Dim areaGraphy_over1line = GetNotOverObj1Line1(GraphicsMathLib.PubModule.CadObj, poleGraphy, AreaObj)

                If areaGraphy_over1line IsNot Nothing Then

                    ' A pole's id is recorded only when at least one piece is returned. The
                    ' Contains guard keeps it to one entry across this inner loop.
                    For k = 0 To areaGraphy_over1line.Length - 1
                        curLen += areaGraphy_over1line(k).CalcLen()

                        If col3DCheckId.Contains(uselessPole.Id.IntegerValue.ToString) = False Then
                            col3DCheckId.Add(uselessPole.Id.IntegerValue, uselessPole.Id.IntegerValue.ToString)
                        End If
                    Next

                    ' poleObjs grows by one slot for each pole that has pieces, in loop order.
                    ' Example: two such poles give a length of 2, with the first at index 0.
                    If poleObjs Is Nothing Then
                        ReDim poleObjs(0)
                    Else
                        ReDim Preserve poleObjs(poleObjs.Length)
                    End If

                    poleObjs(poleObjs.Length - 1) = poleGraphy
                End If

                ' A record is added for every pole not fully inside AreaObj, even when no pieces
                ' were returned, so colPoleParam can hold more entries than poleObjs.
                Dim pObj As New OverObjClass
                pObj.obj = poleGraphy
                pObj.upHeight = upDoorHeight
                pObj.downHeight = downDoorHeight
                pObj.id = uselessPole.Id.IntegerValue

                colPoleParam.Add(pObj)

            End If


        Next

        Return curLen
    End Function

    '获取ldm相关的柱子
    Public Function GetLDMRelationPole(colCrossPole As Collection, curElem As Element) As List(Of Element)
        ' Returns the poles in colCrossPole that reach curElem's height range and whose plan
        ' outline overlaps CurGraphy. An empty or missing collection gives an empty list.
        GetLDMRelationPole = New List(Of Element)
        Dim rtList As New List(Of Element)

        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return rtList


        Dim upDoorHeight = 0
        Dim downDoorHeight = 0


        ' The board's up and down heights are read once and compared with each pole below.
        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curElem, upDoorHeight, downDoorHeight)

        For Each uselessPole In colCrossPole

            Dim pole_holeHeight As Double
            Dim pole_downHoleHeight As Double

            Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, uselessPole, pole_holeHeight, pole_downHoleHeight)

            ' Pole heights are rounded to whole units before the comparison, and Math.Round sends
            ' halves to the even value by default. The board heights are used as read.
            pole_holeHeight = system.Math.Round(pole_holeHeight)
            pole_downHoleHeight = system.Math.Round(pole_downHoleHeight)


            ' A pole passes if IsCross reports its range meeting the board's, or if its bottom
            ' lies within 2 units of the board's bottom. It must then also have a top not below
            ' the board's bottom. Example: board bottom 100 and pole bottom 101.4, which rounds to
            ' 101, differ by 1 < 2, so the pole passes.
            If IsCross(downDoorHeight, upDoorHeight, pole_holeHeight, pole_downHoleHeight) = True OrElse Abs(pole_downHoleHeight - downDoorHeight) < 2 Then
                '表示有部分穿入，上端部不能低于下端部
                If pole_holeHeight >= downDoorHeight Then
                    Dim poleGraphy = CalcGeometry3D.GetPoleGraphy(m_doc, uselessPole)

                    If poleGraphy Is Nothing Then Continue For
                    If poleGraphy.CalcArea <= 0 Then
                        Continue For
                    End If

                    ' The plan overlap test runs only after the height checks pass, and only on
                    ' outlines with a positive area.
                    If OverlayClass.IsOverGraphy(CurGraphy, poleGraphy) = True Then
                        rtList.Add(uselessPole)
                    End If
                End If
            End If

        Next

        Return rtList
    End Function

    ''' <summary>
    ''' Sums the plan area that CurGraphy shares with the outlines of each JSJ element's inner
    ''' horizontal faces, and adds those outlines to colJsjHole. colJsjHole must already exist,
    ''' since it is only added to.
    ''' </summary>
    Private Function CalcJSJArea(colCrossJSJ As Collection, JSJArea As Double, ByRef colJsjHole As Collection, ByRef col3DCheckId As Collection) As Double
        Dim curJSJArea As Double = 0.0

        If colCrossJSJ Is Nothing OrElse colCrossJSJ.Count = 0 Then Return 0.0

        For Each curColJSJ In colCrossJSJ

            Dim solids = GetSolids(curColJSJ)
            If solids Is Nothing Then Continue For
            ' All solids of one element are merged so its horizontal faces are read from a single
            ' body.
            Dim unionSolid As Solid = Intersect.GetUnionSolid(solids)

            '创建一个地板实体的包围盒
            Dim joinBox = unionSolid.GetBoundingBox()
            Dim boxMaxPoint_Z = joinBox.Max.Z
            Dim locationZ As Double = joinBox.Transform.Origin.Z
            Dim boxMinPoint_Z = joinBox.Min.Z
            Dim boxMinPointLocationZ = joinBox.Transform.Origin.Z

            Dim flatEdgeArrAr As New EdgeArrayArray

            Dim planars = CalcGeometry3D.GetAllTopBottomPlanarFacesList(unionSolid)

            If planars Is Nothing Then
                Continue For
            End If

            ' The faces are then ordered by ComparePlanarFaceByZ. With fewer than three faces, no
            ' face lies between the first and the last, so the element is skipped.
            If planars.Count < 3 Then
                Continue For
            End If

            '至少三个面才处理
            planars.Sort(New ComparePlanarFaceByZ)


            Dim planarZ As Double = planars(planars.Count - 1).Origin.Z

            Dim colTest As New Collection
            ' Index 0 and the last index, the two end faces of the Z order, are skipped, and edge
            ' loops are gathered only from the faces between them. Example: with 5 faces, indices
            ' 1, 2 and 3 are used.
            For k = 1 To planars.Count - 2
                Dim curPlanarFace = planars(k)

                For Each elob As EdgeArray In curPlanarFace.EdgeLoops
                    flatEdgeArrAr.Append(elob)
                Next

            Next

            If flatEdgeArrAr Is Nothing OrElse flatEdgeArrAr.Size <= 0 Then Continue For

            For Each edgeArr As EdgeArray In flatEdgeArrAr
                Call TransformEdgeArrayToCurveArray(edgeArr)
                Dim curColLineArc As New Collection
                Dim curElbowArcCurve As Curve = Nothing
                ' Only Line and Arc edges go into the outline, and edges of other curve types are
                ' dropped.
                For Each objEdge As Autodesk.Revit.DB.Edge In edgeArr
                    curElbowArcCurve = objEdge.AsCurve

                    If TypeOf (curElbowArcCurve) Is Line Then
                        curColLineArc.Add(curElbowArcCurve)
                    ElseIf TypeOf (curElbowArcCurve) Is Arc Then
                        curColLineArc.Add(curElbowArcCurve)
                    End If

                Next

                Dim curRtObj As GraphicsBlock = Nothing
                '这里是获取洞的对象，不是获取板子的对象，边缘是什么样子就是什么样子，竖向洞不要
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(curColLineArc, curRtObj)

                If curRtObj Is Nothing Then Continue For

                ' The outline is stored before the overlap test, so colJsjHole also holds outlines
                ' that share no area with CurGraphy.
                colJsjHole.Add(curRtObj)
                '标识上方向的外边界
                Dim areaRt As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, curRtObj, areaRt)

                If areaRt Is Nothing Then Continue For

                For Each objCrossPlanar In areaRt
                    curJSJArea += objCrossPlanar.CalcArea
                Next

                ' The element's id is recorded once, at the first of its loops that gives a
                ' non-Nothing overlap result.
                If col3DCheckId.Contains(curColJSJ.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(curColJSJ.Id.IntegerValue, curColJSJ.Id.IntegerValue.ToString)
                End If
            Next


        Next

        Return curJSJArea
    End Function
    ''' <summary>
    ''' 获取所有开洞数
    ''' </summary>
    ''' <param name="colLdmHoleParam"></param>
    ''' <returns></returns>
    Public Function GetHoleObj(doc As Document, app As Application, elem As Element, ByRef colLdmHoleParam As Collection) As Collection

        ' Each item of colHoleObj is a group of edge curves that GetGraphyByObjCol turns into one
        ' outline.
        Dim colHoleObj = BoardClass.GetBoardEdgeColl(doc, app, elem)

        ' colLdmHoleParam is always replaced, even when the element has no edge collection.
        colLdmHoleParam = New Collection

        Dim elemMyUpDoorHeight As Double = 0
        Dim elemMyDownDoorHeight As Double = 0


        ' Every hole outline of the element gets these two heights and the element's id. The
        ' returned collection and colLdmHoleParam gain entries in the same order, so entry i of
        ' one matches entry i of the other.
        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, elemMyUpDoorHeight, elemMyDownDoorHeight)

        Dim colGraphy As New Collection

        If colHoleObj IsNot Nothing Then
            For Each objHole In colHoleObj
                Dim holeGraphy As GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(objHole, holeGraphy)

                If holeGraphy Is Nothing Then Continue For
                colGraphy.Add(holeGraphy)

                Dim curParam As New OverObjClass
                curParam.obj = holeGraphy
                curParam.upHeight = elemMyUpDoorHeight
                curParam.downHeight = elemMyDownDoorHeight
                curParam.id = elem.Id.IntegerValue

                colLdmHoleParam.Add(curParam)
            Next
        End If

        Return colGraphy
    End Function
    ''' <summary>
    ''' 获取房间内所有洞
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRoomHoleObj(doc As Document, app As Application, elems As List(Of Element), ByRef colLdmHoleParam As Collection) As Collection

        ' Works in two passes. First it collects the planar bottom faces of every element except
        ' curEle as blockers. Then it keeps each hole outline of those elements that no single
        ' blocker covers.
        Dim colGraphy As New Collection
        Dim blockerColl As New Collection
        For Each elem In elems
            If elem.Id = curEle.Id Then Continue For
            Dim bottomFace As Face = GetHostObjectBottomFace(elem)
            ' A missing or non-planar bottom face adds no blocker.
            If bottomFace Is Nothing OrElse TypeOf (bottomFace) IsNot PlanarFace Then Continue For

            Dim rtGraphy = CalcTransform.TransformFaceToAreaGraphy(bottomFace)
            If rtGraphy Is Nothing Then Continue For
            blockerColl.Add(rtGraphy.areaObj)
        Next

        colLdmHoleParam = New Collection

        For Each elem In elems
            If elem.Id = curEle.Id Then Continue For
            Dim colHoleObj = BoardClass.GetBoardEdgeColl(doc, app, elem)

            Dim elemMyUpDoorHeight As Double = 0
            Dim elemMyDownDoorHeight As Double = 0


            ' The heights come from the element that owns the holes, not from curEle.
            Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, elemMyUpDoorHeight, elemMyDownDoorHeight)


            If colHoleObj IsNot Nothing Then
                For Each objHole In colHoleObj
                    Dim holeGraphy As GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(objHole, holeGraphy)

                    If holeGraphy Is Nothing Then Continue For
                    '这个洞是不是处于不是房间的柱子顶部 柱子顶部和房间地板的搭接
                    Dim isDown = False
                    ' isDown is not reset between blockers, so one covering blocker is enough to
                    ' drop the hole. The blockers also include the bottom face of the hole's own
                    ' element.
                    For Each blocker In blockerColl
                        Dim rts As GraphicsBlock() = Nothing
                        Dim blockerAreaA As Double = 0.0
                        GetOverGraphy(GraphicsMathLib.PubModule.CadObj, blocker, holeGraphy, rts)
                        If rts IsNot Nothing AndAlso rts.Count > 0 Then
                            For Each rt In rts

                                blockerAreaA += rt.CalcArea
                            Next

                            ' A hole is dropped when the area it shares with any one blocker is at
                            ' least its own area, less 1 mm² for rounding, i.e. it lies fully under
                            ' another element's bottom face. Example: hole area 40000 with overlap
                            ' 40000 is dropped; with overlap 30000 it is kept.
                            If blockerAreaA - holeGraphy.CalcArea > -1 Then isDown = True
                        End If
                    Next
                    If isDown = True Then
                        Continue For
                    End If

                    ' As in GetHoleObj, the returned outlines and colLdmHoleParam stay in step,
                    ' entry for entry.
                    colGraphy.Add(holeGraphy)

                    Dim curParam As New OverObjClass
                    curParam.obj = holeGraphy
                    curParam.upHeight = elemMyUpDoorHeight
                    curParam.downHeight = elemMyDownDoorHeight
                    curParam.id = elem.Id.IntegerValue

                    colLdmHoleParam.Add(curParam)
                Next
            End If
        Next

        Return colGraphy
    End Function

    ''' <summary>
    ''' For each qualifying element, adds one OverObjClass record to colLdmHoleParam per piece its
    ''' room boundary shares with curRoomAreaObj. Results are delivered only through
    ''' colLdmHoleParam, which must already exist because it is never created here.
    ''' </summary>
    Public Function GetRoomObj(doc As Document, app As Application, elems As Collection, curRoomAreaObj As GraphicsWithHole, ByRef colLdmHoleParam As Collection, Optional isDown As Boolean = False)
        For Each elem In elems
            ' Only elements whose id is greater than curEle's id are considered.
            If elem.Id <= curEle.Id Then Continue For

            Dim elemMyUpDoorHeight As Double = 0
            Dim elemMyDownDoorHeight As Double = 0


            ' curEle's heights do not depend on the loop, so every iteration reads the same
            ' values.
            Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, elemMyUpDoorHeight, elemMyDownDoorHeight)


            Dim upDoorHeight As Double = 0
            Dim downDoorHeight As Double = 0


            Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, upDoorHeight, downDoorHeight)
            ' With isDown, the element's range must contain curEle's top; without it, the range
            ' must contain curEle's bottom. Example: curEle runs 0 to 300 and the element 250 to
            ' 600. With isDown it is kept, since 250 ≤ 300 ≤ 600; without it, it is skipped, since
            ' 250 > 0.
            If isDown = True Then
                If downDoorHeight > elemMyUpDoorHeight Then
                    Continue For
                End If
                If upDoorHeight < elemMyUpDoorHeight Then
                    Continue For
                End If
            Else
                If downDoorHeight > elemMyDownDoorHeight OrElse upDoorHeight < elemMyDownDoorHeight Then Continue For
            End If


            Dim myRoom As New ComponentLib.RoomClass
            ' The element's room boundary curves become a plan outline that is intersected with
            ' the current area.
            Dim roomGraphy As UnionBlock = CalcTransform.TransformFaceToAreaGraphy(myRoom.GetRoomBoundaryCurves(elem))

            Dim areaGraphy_over As GraphicsBlock() = Nothing
            Call GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curRoomAreaObj.areaObj, roomGraphy, areaGraphy_over)

            If areaGraphy_over Is Nothing OrElse areaGraphy_over.Count <= 0 Then Continue For

            ' Each piece carries the other element's heights and id, not curEle's.
            For Each overGraphy In areaGraphy_over
                Dim pObj As New OverObjClass
                pObj.obj = overGraphy
                pObj.upHeight = upDoorHeight
                pObj.downHeight = downDoorHeight
                pObj.id = elem.Id.IntegerValue

                colLdmHoleParam.Add(pObj)
            Next
        Next
    End Function

End Class
