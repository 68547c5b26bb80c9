' Sorts the elements that intersect a wall into per-kind collections, and turns the side faces of
' crossing elements into height-range records with a plan outline. InitIntersectComponent creates
' the collections, and GetAllWallInterElems then fills them for one wall. It sorts by .NET type
' first and by component class name after that. GetYXParam scans every solid face of the given
' elements and keeps side faces bounded by exactly four edges. It returns each kept face as a
' LevelLineGraphy holding the bottom and top heights in millimetres and one outline curve. The
' remaining classes and the structure are plain data holders for pole, girder and crossing
' calculations.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib
Imports Func
Imports CadLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports ElevationLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
    '**************************************************************************************************
    '*********************************** 计算相关代码 ******************************************
    '获取相交图元信息
    '各墙段上下与"凸"字底板相交
    Private Function GetYXParam(ByVal colCrossYX As Collection) As Collection
        ' An input that is Nothing or empty returns Nothing rather than an empty collection, so
        ' callers must test for Nothing. A non-empty input with no qualifying face returns an
        ' empty collection.
        If colCrossYX Is Nothing OrElse colCrossYX.Count = 0 Then Return Nothing
        Dim retCol As New Collection
        For Each elem As Element In colCrossYX
            ' Solids come from Fine detail geometry, and an element with no solids adds nothing.
            Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            For Each solidObj As Solid In solids
                For Each faceObj As Face In solidObj.Faces
                    If TypeOf faceObj Is PlanarFace Then
                        ' A planar face has one normal everywhere, so sampling it at UV (0.5, 0.5)
                        ' is enough. A normal Z below 0.1 keeps only near-vertical side faces and
                        ' drops tops and bottoms.
                        If Math.Abs(faceObj.ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then
                            ' The extremes start at the opposite Integer limits so the first
                            ' horizontal edge sets both. If no horizontal edge is found, plineObj
                            ' stays Nothing and the record is dropped, so these limits never reach
                            ' the result.
                            Dim minHeight As Double = Integer.MaxValue
                            Dim maxHeight As Double = Integer.MinValue
                            Dim plineObj As GraphicsBlock = Nothing
                            '记录线的数量，如果在同一个面上的线条数超过4，则不处理
                            Dim lineCount As Integer = 0
                            For Each ela As EdgeArray In faceObj.EdgeLoops
                                For Each ed As Edge In ela
                                    ' In this branch only straight edges are counted toward
                                    ' lineCount. Curved edges are neither counted nor used.
                                    If TypeOf ed.AsCurve Is Line Then
                                        Dim lineb As Line = ed.AsCurve
                                        lineCount += 1
                                        ' Only near-horizontal edges give heights. The start
                                        ' point's Z in feet times 304.8 gives millimetres, for
                                        ' example 10 ft becomes 3048 mm. One endpoint is enough
                                        ' because the edge is level within tolerance.
                                        If Math.Abs(lineb.Direction.Z) < 0.1 Then
                                            Dim hh As Double = lineb.GetEndPoint(0).Z * 304.8
                                            If minHeight > hh Then minHeight = hh
                                            If maxHeight < hh Then maxHeight = hh
                                            ' Only the first horizontal edge becomes the plan
                                            ' outline. Later horizontal edges only widen the
                                            ' height range.
                                            If plineObj Is Nothing Then
                                                Dim ar(1) As PointDouble
                                                ar(0).X = Unit.CovertToMilliMeters(lineb.GetEndPoint(0).X)
                                                ar(0).Y = Unit.CovertToMilliMeters(lineb.GetEndPoint(0).Y)
                                                ar(1).X = Unit.CovertToMilliMeters(lineb.GetEndPoint(1).X)
                                                ar(1).Y = Unit.CovertToMilliMeters(lineb.GetEndPoint(1).Y)
                                                ' The outline is the edge projected to plan: X and Y
                                                ' are converted to millimetres and Z is discarded.
                                                plineObj = CType(LayerObjectClass.ConstructGraphy(ar(0), ar(1)), PolyLineBlock)
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' Only faces with exactly four straight edges are kept. For example, a
                            ' rectangular side face has two horizontal and two vertical edges.
                            ' With a bottom edge at 1000 mm and a top edge at 3000 mm, it yields
                            ' downheight 1000 and upheight 3000. A face with five edges is
                            ' skipped.
                            If lineCount = 4 AndAlso plineObj IsNot Nothing Then
                                Dim _lever As New LevelLineGraphy
                                _lever.downheight = minHeight
                                _lever.upheight = maxHeight
                                _lever.elem = elem
                                _lever.lineGraphy = plineObj
                                ' One record is added per qualifying face, so one element can add
                                ' several records, for instance one per side of a box.
                                retCol.Add(_lever)
                            End If
                        End If
                    ElseIf TypeOf faceObj Is CylindricalFace Then
                        ' Cylindrical side faces follow the same pattern, with horizontal arcs in
                        ' place of horizontal lines.
                        Dim minHeight As Double = Integer.MaxValue
                        Dim maxHeight As Double = Integer.MinValue
                        Dim plineObj As GraphicsBlock = Nothing
                        '记录线的数量，如果在同一个面上的线条数超过4，则不处理
                        Dim lineCount As Integer = 0
                        For Each ela As EdgeArray In faceObj.EdgeLoops
                            For Each ed As Edge In ela
                                ' Here every edge is counted, whatever its curve type. A curved
                                ' side patch bounded by two horizontal arcs and two vertical lines
                                ' therefore reaches 4.
                                lineCount += 1
                                If TypeOf ed.AsCurve Is Arc Then
                                    Dim curve As Arc = ed.AsCurve
                                    ' Only arcs whose normal is vertical (|Normal.Z| within 1e-5
                                    ' of 1) are used, that is arcs lying in a horizontal plane.
                                    ' Tilted arcs add neither height nor outline.
                                    If Not (Math.Abs(curve.Normal.Z) < 1 - 0.00001) Then
                                        ' The arc's start-point Z is converted from feet to
                                        ' millimetres, as in the planar branch.
                                        Dim hh As Double = curve.GetEndPoint(0).Z * 304.8
                                        If minHeight > hh Then minHeight = hh
                                        If maxHeight < hh Then maxHeight = hh
                                        If plineObj Is Nothing Then
                                            Dim arcObj As New ArcBlock
                                            Dim center As PointDouble
                                            center.X = Unit.CovertToMilliMeters(curve.Center.X)
                                            center.Y = Unit.CovertToMilliMeters(curve.Center.Y)
                                            Dim radius As Double = Unit.CovertToMilliMeters(curve.Radius)
                                            Dim startAngle As Double = 0
                                            Dim endAngle As Double = 0
                                            ' TransAngle fills startAngle and endAngle from the
                                            ' Revit arc through its ByRef arguments.
                                            TransformGraphy.TransAngle(curve, startAngle, endAngle)
                                            ' The outline is built from the first horizontal arc's
                                            ' plan centre and radius in millimetres, plus the
                                            ' angles computed above.
                                            plineObj = CType(LayerObjectClass.ConstructGraphy1(center, radius, startAngle, endAngle), ArcBlock)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        If lineCount = 4 AndAlso plineObj IsNot Nothing Then
                            Dim _lever As New LevelLineGraphy
                            _lever.downheight = minHeight
                            _lever.upheight = maxHeight
                            _lever.elem = elem
                            _lever.lineGraphy = plineObj
                            retCol.Add(_lever)
                        End If
                    End If
                Next
            Next
        Next
        ' The collection holds only LevelLineGraphy items, in face order within each element and
        ' element order of the input.
        Return retCol
    End Function
    ''' <summary>
    ''' Replaces every collection with a new empty one, which discards the results for any previous
    ''' wall. GetAllWallInterElems calls Add on these collections, so this must run first or those
    ''' calls fail on Nothing.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent() '初始化图形相交对象
        ColPole = New Collection
        ColFloor = New Collection
        ColTWall = New Collection
        ColGirder = New Collection
        ColLB = New Collection
        ColDLJC = New Collection
        ColMtj = New Collection
        ColJCL = New Collection
        ColStairsLanding = New Collection
        ColLJY = New Collection
        ColZM = New Collection
        ColZD = New Collection
        ColXG = New Collection
        ColMCD = New Collection
        ColJSJ = New Collection
        ColTXJC = New Collection
        ColSBJC = New Collection
        ColTYTG = New Collection
        ColKQZ = New Collection
        ColYX = New Collection
        ColYP = New Collection
    End Sub
    Private Sub GetAllWallInterElems(doc As Autodesk.Revit.DB.Document, wall As Element)
        ' Intersections are searched using the wall's own document, not the doc argument.
        Dim allInterElems = Intersect.GetAllIntersectElemInBox(wall.Document, wall, False, False, False)
        If allInterElems IsNot Nothing Then
            For Each elem As Autodesk.Revit.DB.Element In allInterElems
                '过滤掉自身
                If elem.Id.IntegerValue = wall.Id.IntegerValue Then
                    Continue For
                End If
                '斜坡上平台不参与计算，一般传递高度和面积到主体结构，主体结构需要排除
                If TypeOf elem Is StairsLanding Then
                    ColStairsLanding.Add(elem)
                    Continue For
                ElseIf TypeOf elem Is Opening Then
                    ColMCD.Add(elem)
                    Continue For
                End If
                ' The class name is read with an empty default. A name matching no Case adds the
                ' element to no collection.
                Dim sblType As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "")
                Select Case sblType
                    Case "支柱"
                        ColPole.Add(elem)
                    Case "柱脚"
                        ColFloor.Add(elem)
                    Case "T形墙体"
                        ColTWall.Add(elem)
                    ' The girder label comes from ComponentConvert rather than a literal, so this
                    ' Case follows that conversion's text.
                    Case ComponentConvert.GetPointComponentText(PointLibComponentEnum.GIRDER)
                        ' Elements of the two built-in category ids tested here and on the next
                        ' check are skipped even when their class name says girder.
                        If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000151 Then
                            Continue For
                        End If
                        If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123 Then
                            Continue For
                        End If
                        ColGirder.Add(elem)
                    Case "螺板龙骨"
                        ColLB.Add(elem)
                    Case "电缆井口"
                        ColDLJC.Add(elem)
                    Case "门接地排"
                        ColMtj.Add(elem)
                    Case "门槛梁"
                        ColMCD.Add(elem)
                    Case "电缆沟"
                        ColJCL.Add(elem)
                    Case "垃圾池"
                        ColLJY.Add(elem)
                    Case "周门"
                        ColZM.Add(elem)
                    Case "周导"
                        ColZD.Add(elem)
                    Case "蓄电池"
                        ColXG.Add(elem)
                    Case "接收机"
                        ColJSJ.Add(elem)
                    Case "通信接口"
                        ColTXJC.Add(elem)
                    Case "设备接口"
                        ColSBJC.Add(elem)
                    Case "引线钢筋保护帽安全围栏"
                        ColYX.Add(elem)
                    Case "引铜排"
                        ColYP.Add(elem)
                End Select
            Next
        End If
    End Sub
#Region "构件中心线计算"
    ''' <summary>
    ''' Holds, for one pole, its solid, mould faces, plan area outline, area type and height range
    ''' as a single record.
    ''' </summary>
    Private Class PoleCalcInfo
        Public solid As Solid
        Public moduleFace As List(Of Face)
        Public areaObj As GraphicsBlock
        Public areaType As String
        Public height As Double
        Public upHeight As Double
        Public downHeight As Double
        Public xs As Double
    End Class
    ''' <summary>
    ''' Holds one girder's geometry and derived quantities. These include mould and bottom faces
    ''' with their lengths and areas, left and right side faces, outlines, and the height range. It
    ''' also keeps the collections of crossing T-walls, girders and parallel girders.
    ''' </summary>
    Private Class GirderCalcInfo
        Public solid As Solid
        Public mouldFace As List(Of Face)
        Public mouldlen As Double
        Public mouldArea As Double
        Public bottomFace As Face
        Public bottomLen As Double
        Public bottomArea As Double
        Public sideArea As Double
        Public lineObj As GraphicsBlock
        Public areaObj As GraphicsBlock
        Public height As Double
        Public zcheight As Double
        Public width As Double
        Public length As Double
        Public upHeight As Double
        Public downHeight As Double
        Public xs As Double
        Public leftPf As PlanarFace
        ''' <summary>
        ''' leftSideArea and rightSideArea are Integer while the other areas are Double.
        ''' </summary>
        Public leftSideArea As Integer
        Public rightPf As PlanarFace
        Public rightSideArea As Integer
        Public DTFace As List(Of Face)
        Public DtArea As Double
        Public IsCantilevelred As Boolean
        Public IsRect As Boolean
        Public sideLine() As GraphicsBlock
        Public dtLine() As GraphicsBlock
        Public isSubTwall As Boolean
        Public colInterTwall1 As Collection
        Public colInterTwall2 As Collection
        Public isSubGirder As Boolean
        Public colInterGirder1 As Collection
        Public colInterGirder2 As Collection
        Public colParallelGirderParam As Collection
    End Class
    ''' <summary>
    ''' Groups the outline, area and side lines of one overlapping girder part.
    ''' </summary>
    Private Class GirderOverClass
        Public overLine As GraphicsBlock
        Public overArea As GraphicsBlock
        Public overSideLine() As GraphicsBlock
    End Class
    ''' <summary>
    ''' This is a value type, so assigning or passing it copies the fields. However,
    ''' girderOverAreaGraphys and lineObj are references, so copies still share the same array and
    ''' graphic.
    ''' </summary>
    Public Structure GirderCrossData
        Public crossHeight As Double '跨接上端面高度
        Public curHeight As Double
        '跨接下端面高度
        Public curDownHeight As Double
        '原始底板上端高度
        Public crossGirderHeight As Double
        '原始底板下端面高度
        Public crossGirderDownHeight As Double
        '是否计算底部面积
        Public calcBottom As Boolean
        ''' <summary>
        ''' Both isBiggerAng and isCorner are flags whose meaning is set by the code that fills this
        ''' structure.
        ''' </summary>
        Public isBiggerAng As Boolean
        '跨接构件为起始位置 并且跨接构件的是横向截面
        Public isEnd As Boolean
        '是否处于地脚点 确定尾头线都是垂直的情况 主要是原始底板 检测方法：墙体起终点坐标与横向底板交点处 并且墙体轴线垂直于横向底板轴线
        Public isOnPath As Boolean
        '碰撞线是否在正构件的中间 如果是 启跑和锚线都不计算 如果不是 则计算
        Public isLineCross As Boolean
        '当前构件是否处于起点位置 主要是当前构件 其起点是墙体起点
        Public curIsEnd As Boolean
        '当前构件的轴线起点与碰撞构件的轴线起点所在面 所在线
        Public curIsOnPath As Boolean
        Public isCorner As Boolean

        ''' <summary>
        ''' boardArea and curWidth carry numeric results alongside the flags. lineObj holds the
        ''' crossing outline.
        ''' </summary>
        Public boardArea As Double
        Public curWidth As Double
        Public lineObj As GraphicsBlock
        Public girderOverAreaGraphys() As GraphicsBlock
    End Structure
#End Region
End Class
''' <summary>
''' Holds, per kind of intersecting element, the elements that intersect a pole. There is no
''' constructor, so every field is Nothing until assigned.
''' </summary>
Public Class PoleVolInterElem
    Public colInterXG As Collection
    Public colInterMTJ As Collection
    Public colInterDLJC As Collection
    Public colInterZD As Collection
    Public colInterJSJ As Collection
    Public colInterJCL As Collection
    Public colInterTXJC As Collection
    Public colInterSBJC As Collection
    Public colInterZM As Collection
    Public colInterYZZ As Collection
    Public colInterYZL As Collection
    Public colInterYZQ As Collection
    Public colInterYZB As Collection
    Public colInterYZYTB As Collection
    Public colInterYZKTB As Collection
    Public colInterYZLT As Collection
    Public colInterPole As Collection
    ''' <summary>
    ''' The RFQ poles appear both as a typed list of PoleInfo and as a plain Collection, and the RFQ
    ''' girders do the same with GirderInfo. The two forms are separate fields and are filled
    ''' independently.
    ''' </summary>
    Public listInterRFQPole As List(Of PoleInfo)
    Public colInterRFQPole As Collection
    Public colInterQTPole As Collection
    Public colInterTWall As Collection
    Public colInterMCD As Collection
    Public colInterGirder As Collection
    Public listInterRFQGirder As List(Of GirderInfo)
    Public colInterRFQGirder As Collection
    Public colInterBoard As Collection
    Public colInterQL As Collection
    Public colInterGL As Collection
    Public colInterYD As Collection
End Class
