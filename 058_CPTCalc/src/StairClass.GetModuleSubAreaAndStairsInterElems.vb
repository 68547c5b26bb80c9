' Works out how much of an element's face area other members cut away, and sorts the elements that
' overlap a stair into per-kind lists. It also builds XS/PLY result entries for stair railings,
' gets landing outlines and the side edges of a stair run, and detects sketched stairs.
' GetModuleSubArea splits the element's solid against five kinds of cutting members: columns,
' piers, masonry walls, main beams and floors. It then walks the element's faces and adds each
' kind's overlap to its own ByRef total. GetAllStairsInterElems takes the elements whose boxes
' intersect a given element and files them into shared class-level lists such as colGirder,
' colWall, colPole, colZM and colStair. The remaining methods build results or geometry from the
' arguments passed to them.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports CPTCalc.PubClass
Imports CptLib
Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.StringClass
Imports CptLib.CommonClass


Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取具有切割关系的构件所扣减的面面积
    ''' </summary>
    ''' <param name="elem">需要计算的构件</param>
    ''' <param name="curFaceArr">构件的各个面</param>
    ''' <param name="colCrossZm">切割该构件的柱</param>
    Private Sub GetModuleSubArea(ByVal elem As Element,
                                 ByVal curFaceArr As FaceArray,
                                 ByVal colCrossZm As Collection,
                                 ByVal colCrossPole As Collection,
                                 ByVal colCrossTWall As Collection,
                                 ByVal colCrossGirder As Collection,
                                 ByVal colCrossFloor As Collection,
                                 ByRef subZMArea As Double,
                                 ByRef subPoleArea As Double,
                                 ByRef subTWallArea As Double,
                                 ByRef subGirderArea As Double,
                                 ByRef subFloorArea As Double,
                                 ByVal col3DCheckId As Collection,
                                 ByVal CalcItem As String)

        ' The solid is read at Medium detail level. If there is no solid, the method returns
        ' before touching any of the five ByRef totals, so they keep the values the caller passed
        ' in.
        Dim elemSolid As Solid = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
        If elemSolid Is Nothing Then Exit Sub
        ' One error collection is shared by every solid operation below for all five kinds. It is
        ' reported a single time after the face loop.
        Dim error3DElem As New Collection
        ' Nothing is computed when all five cutting collections are Nothing or empty. In that case
        ' the totals are left unchanged and no error info is added.
        If (Not colCrossZm Is Nothing AndAlso colCrossZm.Count <> 0) _
        OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) _
        OrElse (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0) _
        OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) _
        OrElse (Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0) Then
            ' 求相交实体及差集实体
            '柱
            Dim colZMSolid As New List(Of SolidInfo)
            Dim colInterZMSolid As New List(Of SolidInfo)
            Dim colDiffZMSolid As New List(Of SolidInfo)
            ' The element's solid is split against each kind's members into intersection and
            ' difference solids. These lists feed only the planar-face branch; the colXxxSolid
            ' lists declared beside them are filled later, and only for non-planar faces.
            GetInterAndDiffSolid(elemSolid, colCrossZm, colInterZMSolid, colDiffZMSolid, error3DElem, False)
            '支墩
            Dim colPoleSolid As New List(Of SolidInfo)
            Dim colInterPoleSolid As New List(Of SolidInfo)
            Dim colDiffPoleSolid As New List(Of SolidInfo)
            GetInterAndDiffSolid(elemSolid, colCrossPole, colInterPoleSolid, colDiffPoleSolid, error3DElem, False)
            '砌体墙
            Dim colTWallSolid As New List(Of SolidInfo)
            Dim colInterTWallSolid As New List(Of SolidInfo)
            Dim colDiffTWallSolid As New List(Of SolidInfo)
            GetInterAndDiffSolid(elemSolid, colCrossTWall, colInterTWallSolid, colDiffTWallSolid, error3DElem, False)
            '主梁
            Dim colGirderSolid As New List(Of SolidInfo)
            Dim colInterGirderSolid As New List(Of SolidInfo)
            Dim colDiffGirderSolid As New List(Of SolidInfo)
            GetInterAndDiffSolid(elemSolid, colCrossGirder, colInterGirderSolid, colDiffGirderSolid, error3DElem, False)
            '楼板
            Dim colFloorSolid As New List(Of SolidInfo)
            Dim colInterFloorSolid As New List(Of SolidInfo)
            Dim colDiffFloorSolid As New List(Of SolidInfo)
            GetInterAndDiffSolid(elemSolid, colCrossFloor, colInterFloorSolid, colDiffFloorSolid, error3DElem, False)

            ' This flag makes the intersection solids for non-planar faces get computed once, on
            ' the first such face, and then reused for all later ones.
            Dim isFirst As Boolean = True
            Dim btmPlaneStartLine As Line = Nothing
            Dim btmPlaneEndLine As Line = Nothing
            Dim btmPlaneOriginPoint As XYZ = Nothing
            Dim btmPlaneVectorX As XYZ = Nothing
            Dim btmPlaneVectorY As XYZ = Nothing
            ' These two values never change, so axis.xRef and axis.yRef are always 0 for every
            ' face.
            Dim intYRef As Double = 0
            Dim intXRef As Double = 0
            Dim xyzRef As String = "undefined3D"
            Dim axis As New MTJClass.AxisInformation

            '遍历实体各个面，获取实体在该面上所有的相交及差集面积图形
            For Each face2 As Face In curFaceArr
                ' Planar faces are handled by 2D overlay of area graphics. Any other face, such as
                ' a curved one, goes to the Else branch and is measured against intersection
                ' solids.
                If TypeOf face2 Is PlanarFace Then
                    '是否是底面或顶面
                    Dim isBtmOrTopPlane As Boolean = False
                    ''判断是否是底面或顶面，如果是则所有的相交面积沿Z轴方向进行投影
                    If Abs(face2.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION _
                            OrElse Abs(face2.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                        ' The normal is sampled only at parameter (0.5, 0.5). A face counts as top
                        ' or bottom when that normal's Z is within PRECISION of +1 or -1.
                        isBtmOrTopPlane = True
                    End If

                    ' When GetRelativeCoordinate returns False, the face adds nothing to any
                    ' total. When it returns True, the lines, origin and vectors it produced are
                    ' copied into axis for the non-horizontal conversion.
                    If CalcGeometry3D.GetRelativeCoordinate(face2, btmPlaneStartLine, btmPlaneEndLine, btmPlaneOriginPoint,
                                                   btmPlaneVectorX, btmPlaneVectorY, xyzRef) Then
                        axis.axisX = btmPlaneStartLine
                        axis.axisY = btmPlaneEndLine

                        axis.originPt = btmPlaneOriginPoint
                        axis.vectorX = btmPlaneVectorX
                        axis.vectorY = btmPlaneVectorY
                        axis.yRef = intYRef
                        axis.xRef = intXRef
                        axis.xyzRef = xyzRef
                        Dim areaGraphyArr() As GraphicsWithHole = Nothing
                        ' Top and bottom faces are converted without the axis. Every other planar
                        ' face is converted in the local frame held by axis.
                        If isBtmOrTopPlane Then
                            CalcTransform.TransformFaceToAreaGraphy(face2, areaGraphyArr)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(face2, axis, areaGraphyArr)
                        End If

                        '如果实体的面有相交关系
                        If areaGraphyArr IsNot Nothing Then
                            '计算每个具有切割关系的构件的面积
                            For Each areaGraphy As GraphicsWithHole In areaGraphyArr
                                ' The same list is passed to all five calls. Each call uses its
                                ' kind's code, 1 to 5, so the Select Case below can send each
                                ' overlap area to the matching total.
                                Dim colAreaGraphyParam As List(Of BasicOverObjClass1) = Nothing
                                '柱
                                GetAreaGraphyParam(areaGraphy, face2, isBtmOrTopPlane, colDiffZMSolid, colInterZMSolid, axis, 1, colAreaGraphyParam)
                                '支墩
                                GetAreaGraphyParam(areaGraphy, face2, isBtmOrTopPlane, colDiffPoleSolid, colInterPoleSolid, axis, 2, colAreaGraphyParam)
                                '砌体墙
                                GetAreaGraphyParam(areaGraphy, face2, isBtmOrTopPlane, colDiffTWallSolid, colInterTWallSolid, axis, 3, colAreaGraphyParam)
                                '主梁
                                GetAreaGraphyParam(areaGraphy, face2, isBtmOrTopPlane, colDiffGirderSolid, colInterGirderSolid, axis, 4, colAreaGraphyParam)
                                '楼板
                                GetAreaGraphyParam(areaGraphy, face2, isBtmOrTopPlane, colDiffFloorSolid, colInterFloorSolid, axis, 5, colAreaGraphyParam)
                                ' If no kind produced a piece for this area graphic, it
                                ' contributes nothing.
                                If colAreaGraphyParam Is Nothing OrElse colAreaGraphyParam.Count = 0 Then Continue For

                                Dim basicOverObjClass As New BasicOverObjClass1
                                ' Priority 0 marks the face graphic itself. Only pieces that come
                                ' back with codes 1 to 5 are added to a total; any other priority
                                ' is ignored by the Select Case.
                                basicOverObjClass.priority = 0
                                basicOverObjClass.obj = areaGraphy
                                Dim colOverGraphy As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(basicOverObjClass, colAreaGraphyParam, colOverGraphy)
                                If colOverGraphy Is Nothing OrElse colOverGraphy.Count = 0 Then Continue For

                                For Each basicOverObjClass4 As BasicOverObjClass In colOverGraphy
                                    ' CalcArea is divided by 1000 twice, a factor of 1,000,000.
                                    ' For example, 2,500,000 becomes 2.5.
                                    Dim curArea As Double = basicOverObjClass4.obj.CalcArea / 1000 / 1000
                                    Select Case basicOverObjClass4.priority
                                    '柱
                                        Case 1
                                            subZMArea += curArea
                                    '支墩
                                        Case 2
                                            subPoleArea += curArea
                                    '砌体墙
                                        Case 3
                                            subTWallArea += curArea
                                    '主梁
                                        Case 4
                                            subGirderArea += curArea
                                    '楼板
                                        Case 5
                                            subFloorArea += curArea
                                    End Select
                                    ' Collection.Add throws if the key already exists. The
                                    ' Contains check records each overlapping id once, even when
                                    ' it overlaps several faces or pieces.
                                    If Not col3DCheckId.Contains(basicOverObjClass4.id.ToString) Then
                                        col3DCheckId.Add(basicOverObjClass4.id, basicOverObjClass4.id.ToString)
                                    End If
                                Next
                            Next
                        End If
                    End If
                Else
                    '求实体和各个面相交的面积
                    If isFirst Then
                        ' These are evaluated only on the first non-planar face. Later non-planar
                        ' faces reuse the same intersection solids.
                        colZMSolid = GetInterSolid(colCrossZm, elemSolid, error3DElem, False)
                        colPoleSolid = GetInterSolid(colCrossPole, elemSolid, error3DElem, False)
                        colTWallSolid = GetInterSolid(colCrossTWall, elemSolid, error3DElem, False)
                        colGirderSolid = GetInterSolid(colCrossGirder, elemSolid, error3DElem, False)
                        colFloorSolid = GetInterSolid(colCrossFloor, elemSolid, error3DElem, False)
                        isFirst = False
                    End If

                    ' The deducted area is summed face by face. A member that meets several
                    ' non-planar faces adds to the total once for each face.
                    subZMArea += GetNeedSubArea(face2, colZMSolid, True)
                    subPoleArea += GetNeedSubArea(face2, colPoleSolid, True)
                    subTWallArea += GetNeedSubArea(face2, colTWallSolid, True)
                    subGirderArea += GetNeedSubArea(face2, colGirderSolid, True)
                    subFloorArea += GetNeedSubArea(face2, colFloorSolid, True)
                End If
            Next
            ' Errors gathered from all solid operations are reported together under curEle and the
            ' CalcItem name.
            AddErrorInfo(curEle, error3DElem, CalcItem)
        End If
    End Sub

    ''' <summary>
    ''' 获取与构件相交的各类构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="wall"></param>
    ''' <remarks></remarks>
    Private Sub GetAllStairsInterElems(ByVal doc As Document,
                                       ByVal wall As Element)
        ' Candidates are the elements returned by the bounding-box intersection query for this
        ' element. If the query returns Nothing, no list is changed.
        Dim ModuleElemList As List(Of Element) = Intersect.GetAllIntersectElemInBox(wall.Document, wall, False, False, False)
        If Not ModuleElemList Is Nothing Then
            For Each elem3 As Element In ModuleElemList
                ' The element never classifies itself; this is checked by comparing integer ids.
                If elem3.Id.IntegerValue <> wall.Id.IntegerValue Then
                    ' Routing depends only on the class-name string read for each element. One
                    ' element can be added to two lists, for example colGirder and colKJL.
                    Dim strValue As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem3, elem3.Document, "ClassName")
                    Select Case strValue
                        Case "梁"
                            ' For all five beam-like names, elements whose category id equals
                            ' either of the two listed values are skipped entirely. They go into
                            ' no list.
                            If (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000151) OrElse _
                                (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000123) Then Continue For
                            ' Every beam-like name goes into colGirder as well as its own specific
                            ' list.
                            colGirder.Add(elem3)
                            colKJL.Add(elem3)
                        Case "短梁"
                            If (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000151) OrElse _
                                (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000123) Then Continue For
                            colGirder.Add(elem3)
                            colDLL.Add(elem3)
                        Case "圈梁"
                            If (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000151) OrElse _
                                (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000123) Then Continue For
                            colGirder.Add(elem3)
                            colCL.Add(elem3)
                        Case "连梁"
                            If (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000151) OrElse _
                                (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000123) Then Continue For
                            colGirder.Add(elem3)
                            colLL.Add(elem3)
                        Case "暖气沟"
                            If (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000151) OrElse _
                                (Not elem3.Category Is Nothing AndAlso elem3.Category.Id.IntegerValue = -2000123) Then Continue For
                            ' "暖气沟" is the only beam-like name that goes into colGirder alone.
                            colGirder.Add(elem3)
                        Case "墙"
                            colWall.Add(elem3)
                        Case "矩形砌体墙"
                            ' "矩形砌体墙" elements are counted both as walls and as masonry walls.
                            colWall.Add(elem3)
                            colTWall.Add(elem3)
                        Case "矩形砌体柱"
                            ' Both kinds of masonry column go into colPole. Only the "矩形砌体柱" kind
                            ' also goes into colKPole.
                            colPole.Add(elem3)
                            colKPole.Add(elem3)
                        Case "异形砌体柱"
                            colPole.Add(elem3)
                        Case "墩"
                            colQPole.Add(elem3)
                            colPole.Add(elem3)
                        Case "柱"
                            colZM.Add(elem3)
                        Case "锚垫板"
                            colMCD.Add(elem3)
                        Case Else
                            ' Names that match no case are kept only when the element is a Stairs
                            ' instance. All others are dropped.
                            If TypeOf elem3 Is Stairs Then
                                colStair.Add(elem3)
                            End If
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取楼梯栏杆的XS，PLY，转动栏杆和基本栏杆一样的算法
    ''' </summary>
    ''' <param name="calcResult">计算结果</param>
    ''' <param name="colQDValue">计算结果集合</param>
    ''' <param name="characteristic">计算结果性质</param>
    ''' <remarks></remarks>
    Protected Sub GetXsPly(ByVal countItem As String,
                                ByVal collStairsRunParam As Collection,
                                ByRef calcResult As CalcResult,
                                ByRef calcItemResult As CalcResult,
                                ByRef colQDValue As Collection,
                                ByRef colItemValue As Collection,
                                ByVal characteristic As String)

        ' Nothing is added when there are no run parameters.
        If collStairsRunParam Is Nothing OrElse collStairsRunParam.Count = 0 Then Exit Sub

        Dim collSleep1 As Collection = Nothing
        Dim collSleep2 As Collection = Nothing

        Dim collLD1 As Collection = Nothing
        Dim collLD2 As Collection = Nothing

        ' Each lookup fills two collections. The "1" sets feed calcResult and colItemValue; the
        ' "2" sets feed calcItemResult and colQDValue.
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, "其中踏步套用面层类型的XS相关计算数值", collSleep1, collSleep2)
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, "其中栏杆面层类型的XS或立柱相关计算数值", collLD1, collLD2)

        ' Collection is 1-based, so item 8 is the ninth run parameter. It is used here as the
        ' stair width.
        Dim stairWidth As Double = collStairsRunParam(8)
        Dim strResult As String

        If collSleep1.Count <> 0 Then
            ' The values are read in pairs. An odd index holds the number used in the formula, and
            ' the next index holds the key under which the result is stored.
            For countJ As Integer = 1 To collSleep1.Count Step 2
                If stairWidth <> 0 Then
                    ' The result is the width minus the paired value, divided by the matching
                    ' collLD1 entry. For example, width 1200, value 200 and divisor 250 give
                    ' (1200-200)/250 = 4.
                    strResult = ((stairWidth - CDbl(collSleep1(countJ))) / CDbl(collLD1(countJ))).ToString
                    ' A zero result produces no entry. A zero stair width also skips the whole
                    ' loop body.
                    If strResult <> 0 Then
                        calcResult.remark = "其中XS或PLY(层板,线条,楼梯)=" & strResult & "算法-其中踏步套用面层类型的XS相关计算数值"
                        calcResult.characteristic = characteristic & "=" & strResult & "+其中踏步套用面层类型的XS相关计算数值"
                        ' The result entry is stored under the key taken from the next item of the
                        ' pair.
                        colItemValue.Add(calcResult.Copy, collSleep1(countJ + 1))
                    End If
                End If
            Next
        End If

        If collSleep2.Count <> 0 Then
            For countI As Integer = 1 To collSleep2.Count Step 2
                If stairWidth <> 0 Then
                    ' The same formula is used here, with the second set of collections. It writes
                    ' to calcItemResult and colQDValue instead.
                    strResult = ((stairWidth - CDbl(collSleep2(countI))) / CDbl(collLD2(countI))).ToString
                    If strResult <> 0 Then
                        calcItemResult.remark = "其中XS或PLY(层板,线条,楼梯)=" & strResult & "算法-其中踏步套用面层类型的XS相关计算数值"
                        calcItemResult.characteristic = characteristic & "=" & strResult & "+其中踏步套用面层类型的XS相关计算数值"
                        colQDValue.Add(calcItemResult.Copy, collSleep2(countI + 1))
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the plan outline of a landing or other stair element as one graphic. The result is
    ''' Nothing when a landing has no footprint boundary.
    ''' </summary>
    Public Shared Function GetStairsLandingAreaGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal sl As Element) As GraphicsBlock

        Dim area As GraphicsBlock = Nothing

        If TypeOf sl Is StairsLanding Then
            ' A landing's outline comes from its footprint boundary loop, not from general element
            ' geometry.
            Dim curveLoop As CurveLoop = CType(sl, StairsLanding).GetFootprintBoundary
            If curveLoop IsNot Nothing Then
                Dim colLineArc As New Collection
                Dim CurveLoopIte As CurveLoopIterator = curveLoop.GetCurveLoopIterator
                ' Curves are taken in loop order. Only lines and arcs are kept; any other curve
                ' type is left out of the outline.
                Do While CurveLoopIte.MoveNext()
                    If TypeOf CurveLoopIte.Current Is Line Then
                        colLineArc.Add(CType(CurveLoopIte.Current, Line))
                    ElseIf TypeOf CurveLoopIte.Current Is Autodesk.Revit.DB.Arc Then
                        colLineArc.Add(CType(CurveLoopIte.Current, Autodesk.Revit.DB.Arc))
                    End If
                Loop
                Graphics2D.GetGraphyByObjCol(colLineArc, area)
            End If
        Else
            ' Any element that is not a landing is handed to the generic Graphics2D conversion.
            Graphics2D.GetGraphy(doc, app, sl, area)
        End If

        Return area
    End Function

    ''' <summary>
    ''' Picks the edges of a run's area outline that touch neither end of the run graphic, which are
    ''' its sides. It returns Nothing when the area is Nothing, of another type, or has no such
    ''' edge.
    ''' </summary>
    Private Function GetStairRunSideObj(ByVal runObj As GraphicsBlock,
                                        ByVal stairRunAreaObj As GraphicsBlock) As GraphicsBlock()

        If stairRunAreaObj Is Nothing Then Return Nothing
        Dim objArea As GraphicsBlock() = Nothing

        Dim startPointRun As New PointDouble
        Dim endPointRun As New PointDouble
        ' The run graphic's begin and end points are what every edge is tested against.
        runObj.GetBegEndPoint(startPointRun, endPointRun)

        If TypeOf stairRunAreaObj Is PolyLineBlock Then
            Dim polyLineTemp As PolyLineBlock = CType(stairRunAreaObj, PolyLineBlock)
            ' For example, with 5 points countI goes from 0 to 3. This builds p0-p1, p1-p2 and
            ' p2-p3, and the last step joins p3 back to p0.
            For countI As Integer = 0 To polyLineTemp.ps.Length - 2

                Dim gobColl As GraphicsBlock
                If countI < polyLineTemp.ps.Length - 2 Then
                    gobColl = LayerObjectClass.ConstructGraphy(polyLineTemp.ps(countI), polyLineTemp.ps(countI + 1))
                Else
                    gobColl = LayerObjectClass.ConstructGraphy(polyLineTemp.ps(countI), polyLineTemp.ps(0))
                End If

                Dim startPoint As New PointDouble
                Dim endPoint As New PointDouble
                gobColl.GetBegEndPoint(startPoint, endPoint)
                ' An edge is kept only when neither run endpoint lies on its path. Edges that meet
                ' the run's start or end are excluded.
                If Not OverlayClass.IsOnObjPath(gobColl, startPointRun) Then
                    If Not OverlayClass.IsOnObjPath(gobColl, endPointRun) Then
                        If objArea Is Nothing Then
                            ReDim objArea(0)
                        Else
                            ' The result array grows by one slot for each edge that is kept.
                            ReDim Preserve objArea(objArea.Length)
                        End If
                        objArea(objArea.Length - 1) = gobColl
                    End If
                End If
            Next
            Return objArea
        Else
            If TypeOf stairRunAreaObj Is UnionBlock Then
                Dim areaUnion As UnionBlock = CType(stairRunAreaObj, UnionBlock)
                Dim colObject As New Collection
                ' For a union, each member graphic is treated as one edge and tested the same way.
                For Each graphyTemp As GraphicsBlock In areaUnion.data
                    Dim startPoint As New PointDouble
                    Dim endPoint As New PointDouble
                    graphyTemp.GetBegEndPoint(startPoint, endPoint)
                    If Not OverlayClass.IsOnObjPath(graphyTemp, startPointRun) Then
                        If Not OverlayClass.IsOnObjPath(graphyTemp, endPointRun) Then
                            If objArea Is Nothing Then
                                ReDim objArea(0)
                            Else
                                ReDim Preserve objArea(objArea.Length)
                            End If
                            objArea(objArea.Length - 1) = graphyTemp
                        End If
                    End If
                Next
                Return objArea
            Else
                ' Outlines that are neither polylines nor unions give Nothing.
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' 判断是否是异形楼梯
    ''' </summary>
    ''' <param name="stair"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSketchedStair(ByVal stair As Element) As Boolean
        ' Any element that is not a Stairs instance returns False.
        If TypeOf stair Is Stairs Then
            Dim collRunId As System.Collections.Generic.List(Of ElementId) = CType(stair, Stairs).GetStairsRuns
            ' Only stairs with more than one run are checked, so a single-run stair returns False
            ' even if its run is sketched.
            If Not collRunId Is Nothing AndAlso collRunId.Count <> 0 AndAlso collRunId.Count > 1 Then
                For Each idStairRun As ElementId In collRunId
                    ' Run ids are resolved through PubModule.m_doc, not through the stair's own
                    ' Document.
                    If TypeOf PubModule.m_doc.GetElement(idStairRun) Is StairsRun Then
                        If CType(PubModule.m_doc.GetElement(idStairRun), StairsRun).StairsRunStyle = StairsRunStyle.Sketched Then
                            ' The method returns True as soon as any run has the Sketched style;
                            ' later runs are not examined.
                            Return True
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function

End Class
