' Works out girder surface areas, wall-face hole areas, and the girder parameter lists for the
' current board. GetGirderArea merges the girder solids that meet tpsolid. It cuts their side
' faces against the poles, walls and floors held in colPole, colWall and colFloor, and sums only
' the girder's own remaining pieces. GetWmHoleArea adds up the openings on a wall face and builds
' a text formula from them. CalcGriderParam1 splits each crossing girder into straight segments,
' and HaveWallUnder1 removes the parts that sit over walls. Every result lands in one of six
' griderParam lists. All of these read curEle, CurGraphy and PubModule.m_doc, so those must be set
' before any call.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports System.Windows.Forms
Imports System.Math
Imports Autodesk.Revit.DB.Visual

Imports Autodesk.Revit.UI.Selection
Imports ComponentLib
Imports CommonLib
Imports CommonLib.ComTools
Imports Elevation_Lib.MTJClass
Imports Elevation_Lib.BaseGraphy
Imports Elevation_Lib.CalcTransform
Imports Elevation_Lib.GriderLayer

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算梁面积
    ''' </summary>
    ''' <param name="colGirder1"></param>
    ''' <param name="tpsolid"></param>
    ''' <param name="girderArea"></param>
    ''' <param name="zcdheight"></param>
    ''' <param name="col3DCheckId"></param>
    Public Sub GetGirderArea(ByVal colGirder1 As Collection, _
                            ByVal tpsolid As Solid, _
                            ByRef girderArea As Double, _
                            ByVal zcdheight As Double, _
                            ByVal col3DCheckId As Collection)
        Dim colId As New Collection
        Dim girderSolid As Solid = Nothing
        Dim girderCalcObj As GraphicsBlock = Nothing


        ' Each girder is reduced to one solid, the union of its element solids at fine detail, so
        ' it can be intersected with tpsolid as a whole.
        For Each ele As Element In colGirder1
            Dim solid1 As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine))
            Dim intersectSolid As Solid = Intersect.GetIntersectSolid(tpsolid, solid1)
            ' Only girders whose solid really overlaps tpsolid with positive volume are recorded
            ' and merged; a touching or missing intersection adds nothing.
            If Not intersectSolid Is Nothing AndAlso intersectSolid.Volume > 0 Then
                ' col3DCheckId is keyed by the id string, and Collection.Add fails on a duplicate
                ' key, so the check stops a girder seen earlier from raising an error.
                If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                End If
                ' The first overlapping girder becomes girderSolid as is; each later one is merged
                ' into it, and solid1 is disposed because only the union is kept.
                If girderSolid Is Nothing Then
                    girderSolid = solid1
                Else
                    girderSolid = Intersect.GetUnionSolid(girderSolid, solid1)
                    solid1.Dispose()
                End If
            End If
        Next

        ' The same merged solid is split against poles, walls and floors in turn; the back lists
        ' are used below as cutters with priorities 1, 2 and 3.
        Dim nobackControlPole As New List(Of SolidInfo)
        Dim backControlPole As New List(Of SolidInfo)
        GetInterAndDiffSolid(girderSolid, colPole, nobackControlPole, backControlPole, colId, False)

        Dim nobackControlWall As New List(Of SolidInfo)
        Dim backControlWall As New List(Of SolidInfo)
        GetInterAndDiffSolid(girderSolid, colWall, nobackControlWall, backControlWall, colId, False)

        Dim nobackControlFloor As New List(Of SolidInfo)
        Dim backControlFloor As New List(Of SolidInfo)
        GetInterAndDiffSolid(girderSolid, colFloor, nobackControlFloor, backControlFloor, colId, False)

        '==========================================================
        Dim rvtFaceColl As New List(Of Face)
        ' Faces whose normal points straight up or down (Z within 1e-5 of ±1) are left out, so
        ' only side faces are measured; non-planar faces are all kept in the list.
        If Not girderSolid Is Nothing AndAlso Not girderSolid.Faces Is Nothing AndAlso girderSolid.Faces.Size <> 0 Then
            For Each rvtFace As Face In girderSolid.Faces
                If TypeOf rvtFace Is PlanarFace Then
                    Dim normal As XYZ = rvtFace.ComputeNormal(New UV(0.5, 0.5))
                    If Math.Abs(normal.Z + 1) <= 0.00001 Then
                        Continue For
                    End If

                    If Math.Abs(normal.Z - 1) <= 0.00001 Then
                        Continue For
                    End If
                    rvtFaceColl.Add(rvtFace)
                Else
                    rvtFaceColl.Add(rvtFace)
                End If
            Next

            For Each rvtFace As Face In rvtFaceColl
                Dim xAxis As Line = Nothing
                Dim yAxis As Line = Nothing
                Dim originPt As XYZ = Nothing
                Dim vectorX As XYZ = Nothing
                Dim vectorY As XYZ = Nothing
                Dim xRef As Double = 0.0R
                Dim yRef As Double = 0.0R
                ' xRef and yRef stay 0 and are copied into axis unchanged; only the values
                ' GetRelativeCoordinate fills in describe the face frame.
                Dim xyzRef As String = "A0R"
                Dim axis As New AxisInformation
                ' Only planar faces go further, so curved faces collected above add no area.
                If TypeOf rvtFace Is PlanarFace Then
                    Dim isPlaneFace As Boolean = False '平面
                    ' A face counts as horizontal when its normal is within PRECISION of ±Z, which
                    ' is a different tolerance from the 1e-5 filter above.
                    If System.Math.Abs(rvtFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse System.Math.Abs(rvtFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        isPlaneFace = True
                    End If
                    ' A face with no local frame is skipped; otherwise axis holds its 2D
                    ' coordinate system for the conversion below.
                    If CalcGeometry3D.GetRelativeCoordinate(rvtFace, xAxis, yAxis, originPt, vectorX, vectorY, xyzRef) Then
                        With axis
                            .axisX = xAxis
                            .axisY = yAxis
                            .originPt = originPt
                            .vectorX = vectorX
                            .vectorY = vectorY
                            .yRef = yRef
                            .xRef = xRef
                            .xyzRef = xyzRef
                        End With
                        '-----------------------梁-------------
                        Dim wallFaceAreaGraphy() As GraphicsWithHole = Nothing
                        ' Horizontal faces are converted without the axis; others are mapped into
                        ' the face's own 2D frame so their outlines can be compared as flat
                        ' shapes.
                        If isPlaneFace Then '平面
                            TransformFaceToAreaGraphy(rvtFace, wallFaceAreaGraphy)
                        Else
                            TransformFaceToAreaGraphy(rvtFace, axis, wallFaceAreaGraphy)
                        End If
                        If wallFaceAreaGraphy Is Nothing Then
                            Continue For
                        End If
                        For Each areaGraphy As GraphicsWithHole In wallFaceAreaGraphy
                            Dim colMoudleOverObj As List(Of BasicOverObjClass1) = Nothing
                            ' Cutters are gathered into one list, tagged 1 for poles, 2 for walls,
                            ' 3 for floors and 5 for the girder solid itself.
                            GetAreaGraphyParam(areaGraphy, rvtFace, isPlaneFace, backControlPole, axis, 1, colMoudleOverObj)
                            GetAreaGraphyParam(areaGraphy, rvtFace, isPlaneFace, backControlWall, axis, 2, colMoudleOverObj)
                            GetAreaGraphyParam(areaGraphy, rvtFace, isPlaneFace, backControlFloor, axis, 3, colMoudleOverObj)
                            GetAreaGraphyParam(areaGraphy, rvtFace, isPlaneFace, girderSolid, axis, 5, colMoudleOverObj)

                            ' A region with no cutter of any kind is skipped, so it adds no area.
                            If colMoudleOverObj Is Nothing OrElse colMoudleOverObj.Count <= 0 Then
                                Continue For
                            End If

                            ' The face region goes in as the base object with priority 0, and
                            ' GetModuleOverObj splits it into pieces, each carrying the priority
                            ' and id of whatever covers it.
                            Dim rvtClass As New BasicOverObjClass1
                            rvtClass.priority = 0
                            rvtClass.obj = areaGraphy

                            Dim sortColl As List(Of BasicOverObjClass) = Nothing
                            GetModuleOverObj(rvtClass, colMoudleOverObj, sortColl)
                            If sortColl Is Nothing OrElse sortColl.Count <= 0 Then
                                Continue For
                            End If
                            For Each sortClass As BasicOverObjClass In sortColl
                                ' Dividing by 1,000,000 turns CalcArea units into
                                ' thousand-by-thousand units; a piece of 1,500,000 adds 1.5.
                                Dim whArea As Double = sortClass.Obj.CalcArea / 1000 / 1000
                                Dim priority As Integer = sortClass.Priority  '|优先级|
                                ' Only pieces resolved to priority 5, the girder's own surface,
                                ' are summed. girderArea is added to and never reset, so the
                                ' caller sets its starting value.
                                Select Case priority
                                    Case 5
                                        girderArea = girderArea + whArea
                                End Select


                                ' Each piece's id is recorded whatever its priority, so covering
                                ' poles, walls and floors are marked as checked too.
                                If col3DCheckId.Contains(sortClass.Id.ToString) = False Then
                                    col3DCheckId.Add(sortClass.Id, sortClass.Id.ToString)
                                End If
                            Next
                        Next
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 获取外墙洞口信息，并对外墙面面积进行扣减
    ''' </summary>
    ''' <param name="wmAreaGraphy">外墙面的造型</param>
    ''' <param name="colObjHole">外墙面上内部非门窗洞口的信息</param>
    ''' <param name="colHoleParam">外墙面上门窗洞口的信息</param>
    ''' <param name="condition">外墙面开窗的面积限制</param>
    Private Function GetWmHoleArea(ByVal wmAreaGraphy As GraphicsBlock, _
                                       ByVal colObjHole As Collection, _
                                       ByVal colHoleParam As Collection, _
                                       ByVal condition As Double, _
                                       ByVal listBoard As List(Of Element), _
                                       ByRef formula As String) As Double
        ' With no wall face the result is 0, and formula is left as the caller passed it.
        If wmAreaGraphy Is Nothing Then
            Return 0.0R
        End If
        Dim nResult As Double = 0.0R

        Dim whArea As Double = 0.0R
        Dim maxHeight As Double = 0.0R
        Dim minHeight As Double = 0.0R
        ' The top and bottom heights of curEle are given to every object built below, both the
        ' board edges and the wall face.
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, maxHeight, minHeight)
        Dim formula1 As String = ""
        ' Only hole blocks whose area is strictly greater than condition are counted; smaller ones
        ' add neither area nor formula text.
        If Not colObjHole Is Nothing AndAlso colObjHole.Count > 0 Then
            For Each blk As GraphicsBlock In colObjHole
                Dim objArea As Double
                objArea = blk.CalcArea
                Dim blkFormula As String = ""
                Me.CalcArea(blk, blkFormula, 0)
                If objArea > condition Then
                    formula1 = formula1 & blkFormula & "+"
                    whArea = whArea + objArea
                End If
            Next
            ' The trailing "+" is removed and the sum is put in brackets; pieces "a" and "b" give
            ' "a+b+", which becomes "(a+b)".
            If Not formula1 Is Nothing AndAlso formula1.Length > 0 Then
                formula1 = "(" & formula1.Substring(0, formula1.Length - 1) & ")"
            End If
        End If

        Dim formula2 As String = ""
        ' Board openings are handled only when listBoard is given; otherwise formula2 stays empty
        ' and only the hole blocks count.
        If Not listBoard Is Nothing Then
            ' colCalcInfo is the caller's colHoleParam, not a copy, so the board edges added below
            ' stay in that collection after the call.
            Dim colCalcInfo As Collection = colHoleParam
            For Each board As Element In listBoard
                ' Each board edge comes back as a collection of objects, which is joined into one
                ' GraphicsBlock before testing.
                Dim colEdge As Collection = BoardClass.GetBoardEdgeColl(PubModule.m_doc, PubModule.m_app, board)

                If colEdge Is Nothing OrElse colEdge.Count = 0 Then
                    Continue For
                End If
                For Each colObj As Collection In colEdge
                    Dim edgeObj As GraphicsBlock = Nothing
                    Graphics2D.GetGraphyByObjCol(colObj, edgeObj)
                    If edgeObj Is Nothing Then
                        Continue For
                    End If
                    ' An edge must overlap the wall face and be larger than condition before it is
                    ' treated as a candidate opening.
                    If False = OverlayClass.IsOverGraphy1(wmAreaGraphy, edgeObj) Then
                        Continue For
                    End If

                    If False = edgeObj.CalcArea > condition Then
                        Continue For
                    End If

                    ' Each candidate is wrapped with its board's id so the overlap step can tell
                    ' later which element it came from.
                    Dim classObj As New OverObjClass
                    classObj.obj = edgeObj
                    classObj.upHeight = maxHeight
                    classObj.downHeight = minHeight
                    classObj.id = board.Id.IntegerValue
                    colCalcInfo.Add(classObj)
                Next
            Next

            ' The wall face is the base object, tagged with curEle's id and the same height range
            ' as the candidates.
            Dim classObj2 As New OverObjClass
            classObj2.obj = wmAreaGraphy
            classObj2.upHeight = maxHeight
            classObj2.downHeight = minHeight
            classObj2.id = curEle.Id.IntegerValue

            ' The three type keys are passed in polyline, floor, wall order as the ranking
            ' GetOverObjWithoutRepeat uses to settle overlaps.
            Dim colPriority As New Collection
            colPriority.Add(HxPolyline, HxPolyline)
            colPriority.Add(HxFloor, HxFloor)
            colPriority.Add(HxWall, HxWall)


            Dim overId As Collection = Nothing
            ' overId receives the overlapping objects, each counted once; it is a 1-based
            ' Collection of OverObjClass.
            GetOverObjWithoutRepeat(classObj2, colPriority, Nothing, colCalcInfo, overId)

            If Not overId Is Nothing AndAlso overId.Count > 0 Then
                Dim classObj1 As OverObjClass = Nothing
                For i As Integer = 1 To overId.Count
                    classObj1 = CType(overId(i), OverObjClass)

                    ' Objects without an element id cannot be looked up, so they are skipped.
                    If IsDBNull(classObj1.id) OrElse classObj1.id = 0 Then
                        Continue For
                    End If
                    ' Only overlaps whose element resolves to PolylineClassName add area and
                    ' formula text; any other class is ignored.
                    Dim compClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(classObj1.id)), _
                                                                       PubModule.m_doc, PolylineClassName)
                    If compClassName = "" Then
                        Continue For
                    End If
                    If compClassName = PolylineClassName Then
                        Dim holeArea As Double = classObj1.obj.CalcArea

                        Dim holeFormula As String = ""
                        Me.CalcArea(classObj1.obj, holeFormula, 0)
                        formula2 = formula2 & holeFormula & "+"
                        whArea = whArea + holeArea
                    End If
                Next
            End If

            If Not formula2 Is Nothing AndAlso formula2.Length > 0 Then
                formula2 = "(" & formula2.Substring(0, formula2.Length - 1) & ")"
            End If
        End If


        ' The two parts are joined with nothing between them, so "(a+b)" and "(c)" give
        ' "(a+b)(c)"; either part may be empty.
        formula = formula1 & formula2

        ' The total stays in CalcArea units, with no conversion like the one in GetGirderArea.
        nResult = whArea
        Return nResult
    End Function

    ''' <summary>
    '''第一二层梁面积：分以下几种情况
    ''' 1、梁上没墙，
    ''' 2、梁上有墙，没件，有件没计算区域，有件有计算区域。
    ''' 3、梁下有墙
    ''' </summary>
    ''' <param name="colCrossWall"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossPole"></param>
    Private Sub CalcGriderParam1(ByVal colCrossWall As Collection, _
                                    ByVal colCrossGirder As Collection, _
                                    ByVal colCrossPole As Collection, _
                                    ByVal boardElem As Element, _
                                    ByRef griderParam1 As List(Of griderParam1), _
                                    ByRef griderParam2 As List(Of griderParam1), _
                                    ByRef griderParam3 As List(Of griderParam1), _
                                    ByRef griderParam4 As List(Of griderParam1), _
                                    ByRef griderParam5 As List(Of griderParam1), _
                                    ByRef griderParam6 As List(Of griderParam1))

        Dim girderAreaObj As GraphicsBlock = Nothing '梁面积造型，不是区域
        Dim girderCalcObj As GraphicsBlock = Nothing

        ' With no crossing girders nothing runs and all six lists are left as passed in.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            Dim hBoardMax As Integer = 0
            Dim hBoardMin As Integer = 0
            Dim massHeight As Double = 0R
            Dim massHeight1 As Double = 0R
            ' The board's absolute top and bottom are stored in Integers, so Visual Basic rounds
            ' them to whole units before the comparisons below.
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, massHeight, massHeight1)
            hBoardMin = massHeight1
            hBoardMax = massHeight

            For Each girderElem As Element In colCrossGirder
                Dim hMax As Integer = 0
                Dim hMin As Integer = 0
                Dim fMax As Double = 0R
                Dim fMin As Double = 0R
                ' The girder's range comes back minimum first, then maximum, the reverse of the
                ' board call above.
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, fMin, fMax)
                hMax = fMax
                hMin = fMin
                ' A girder must overlap the board vertically, and one whose bottom is at least 2
                ' above the board's bottom is skipped; with a board bottom of 3000, a girder
                ' bottom of 3002 is skipped and 3001 is kept.
                If BaseGraphy.IsCross(hBoardMax, hBoardMin, hMax, hMin, 0) Then
                    If hBoardMin + 2 <= hMin Then
                        Continue For
                    End If

                    ' The girder needs a line shape longer than PRECISION, because every segment
                    ' below is cut from it.
                    girderCalcObj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
                    If girderCalcObj Is Nothing OrElse girderCalcObj.CalcLen <= PRECISION Then
                        Continue For
                    End If
                    Dim girderHeight As Integer = 0
                    Dim massWidth As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, massWidth, girderHeight, PubModule.m_app)
                    ' The halved value is the offset given to GetAreaObj and HaveWallUnder1; a
                    ' value of 600 becomes 300 here and is doubled back to 600 for OverWidth.
                    girderHeight = girderHeight / 2 '2013/01/18

                    '梁外轮廓造型
                    Dim girderOutlineObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girderElem)

                    ' A girder whose outline does not overlap CurGraphy does not belong to this
                    ' board and is skipped.
                    If False = OverlayClass.IsOverGraphy1(CurGraphy, girderOutlineObj) Then
                        Continue For
                    End If

                    '把直梁的轴线分段，分段线必须全在图元内，保证全部碰到墙才给墙扣梁，并得相应的数据。
                    Dim objVect() As GraphicsBlock = Nothing
                    Dim UPCross() As GraphicsBlock = Nothing
                    OverlayClass.FGLineObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderCalcObj, CurGraphy, objVect, UPCross)

                    Dim colCalcGirder As GraphicsBlock() = Nothing
                    Dim nPly As Integer = 0
                    '先集中计算直梁层次
                    girderAreaObj = girderOutlineObj
                    ' girderAreaObj starts as the whole outline, and GetCalccGirder1 splits the
                    ' girder into straight pieces within CurGraphy.
                    GetCalccGirder1(CurGraphy, girderAreaObj, girderCalcObj, colCalcGirder, nPly)

                    If colCalcGirder Is Nothing Then
                        Continue For
                    End If

                    ' The pieces are copied into a second array, which is passed only to the
                    ' GetGriderParam1 form used in the "梁" branch.
                    Dim colCalcGirder1 As GraphicsBlock() = Nothing
                    If Not colCalcGirder Is Nothing Then
                        For Each calccgirder As GraphicsBlock In colCalcGirder
                            If colCalcGirder1 Is Nothing Then
                                ReDim colCalcGirder1(0)
                            Else
                                ReDim Preserve colCalcGirder1(colCalcGirder1.Length)
                            End If
                            colCalcGirder1(colCalcGirder1.Length - 1) = calccgirder
                        Next
                    End If

                    Dim colType As Collection = Nothing
                    ' The pieces are grouped by key. Because of the ElseIf below, when both "托坡"
                    ' and "梁" groups exist only the "托坡" group is processed.
                    GetCalcGirderType1(colCalcGirder, colType)

                    '开始计算这段直梁
                    If colType Is Nothing OrElse colType.Count = 0 Then
                        Continue For
                    End If

                    Dim colchkPole As Collection = Nothing
                    Dim colchkGirder As Collection = Nothing
                    Dim colchkWall As Collection = Nothing

                    colchkPole = colCrossPole
                    colchkGirder = colCrossGirder
                    colchkWall = colCrossWall

                    ' Results for "托坡" pieces go to griderParam3 for the piece itself,
                    ' griderParam1 for what HaveWallUnder1 leaves, and griderParam5 for what
                    ' HaveWallUnder2 leaves.
                    If colType.Contains("托坡") Then
                        Dim tpGirderColl As Collection = colType("托坡")
                        Dim tpGirder As GraphicsBlock = Nothing
                        For tpi As Integer = 1 To tpGirderColl.Count
                            Dim tpOverWidth As Integer = CInt(GetTPOverGirderWidth(girderAreaObj, CurGraphy, tpGirder))
                            tpGirder = tpGirderColl(tpi)
                            ' The area shape is rebuilt from each piece so the wall checks use
                            ' that piece's strip, not the whole girder outline.
                            girderAreaObj = BaseGraphy.GetAreaObj(tpGirder, girderHeight)

                            GetGriderParam1(colchkPole, colchkGirder, boardElem, girderElem, girderAreaObj, tpGirder, tpOverWidth, griderParam3)

                            ''联通的墙
                            Dim wallCalcObjs As GraphicsBlock() = Nothing
                            ' A False result means reCalcObjs holds what is left of the piece, and
                            ' each part is recorded. On True nothing is recorded, but the
                            ' HaveWallUnder2 check still runs.
                            If Not HaveWallUnder1(colchkWall, girderElem, girderAreaObj, tpGirder, tpGirder, girderHeight, wallCalcObjs) Then
                                If wallCalcObjs Is Nothing Then
                                    Continue For
                                Else
                                    For k As Integer = 0 To wallCalcObjs.Length - 1
                                        If Not wallCalcObjs Is Nothing Then
                                            GetGriderParam1(colchkPole, colchkGirder, boardElem, girderElem, girderAreaObj, wallCalcObjs(k), tpOverWidth, griderParam1)
                                        End If
                                    Next
                                End If

                            End If

                            '直梁线延伸后且相碰墙下有联通的墙
                            wallCalcObjs = Nothing
                            ' A True result from HaveWallUnder2 ends work on this piece; otherwise
                            ' any parts it returns are recorded in griderParam5.
                            If HaveWallUnder2(colchkWall, girderElem, girderAreaObj, girderCalcObj, tpGirder, girderHeight, wallCalcObjs) Then
                                Continue For
                            End If

                            If Not wallCalcObjs Is Nothing Then
                                For k As Integer = 0 To wallCalcObjs.Length - 1
                                    If Not wallCalcObjs Is Nothing Then
                                        GetGriderParam1(colchkPole, colchkGirder, boardElem, girderElem, girderAreaObj, wallCalcObjs(k), tpOverWidth, griderParam5)
                                    End If
                                Next
                            End If
                        Next
                    ElseIf colType.Contains("梁") Then
                        ' Results for "梁" pieces go to griderParam4, griderParam2 and
                        ' griderParam6, in the same three steps as the "托坡" branch.
                        Dim hGirderColl As Collection = colType("梁")
                        Dim girderObj As GraphicsBlock = Nothing
                        For hi As Integer = 1 To hGirderColl.Count
                            Dim OverWidth As Integer = girderHeight * 2
                            girderObj = hGirderColl(hi)
                            girderAreaObj = BaseGraphy.GetAreaObj(girderObj, girderHeight)
                            GetGriderParam1(colchkPole, colchkGirder, boardElem, colCalcGirder1, girderElem, girderAreaObj, girderObj, OverWidth, griderParam4)

                            '联通的墙
                            Dim wallCalcObjs As GraphicsBlock() = Nothing
                            If Not HaveWallUnder1(colchkWall, girderElem, girderAreaObj, girderObj, girderObj, girderHeight, wallCalcObjs) Then
                                If wallCalcObjs Is Nothing Then
                                    Continue For
                                Else
                                    For k As Integer = 0 To wallCalcObjs.Length - 1
                                        GetGriderParam1(colchkPole, colchkGirder, boardElem, colCalcGirder1, girderElem, girderAreaObj, wallCalcObjs(k), OverWidth, griderParam2)
                                    Next
                                End If

                            End If

                            '直梁线延伸后且相碰墙下有联通的墙
                            wallCalcObjs = Nothing
                            If HaveWallUnder2(colchkWall, girderElem, girderAreaObj, girderCalcObj, girderObj, girderHeight, wallCalcObjs) Then
                                Continue For
                            End If


                            If Not wallCalcObjs Is Nothing Then
                                For k As Integer = 0 To wallCalcObjs.Length - 1
                                    GetGriderParam1(colchkPole, colchkGirder, boardElem, colCalcGirder1, girderElem, girderAreaObj, wallCalcObjs(k), OverWidth, griderParam6)
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' 判断梁下是否有连通墙
    ''' </summary>
    ''' <param name="colCrossWall"></param>
    ''' <param name="girderElem"></param>
    ''' <param name="griderAreaObj"></param>
    ''' <param name="griderLineObj"></param>
    ''' <param name="griderCalcObj"></param>
    ''' <param name="girderPly"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HaveWallUnder1(ByVal colCrossWall As Collection, _
                                   ByVal girderElem As Element, _
                                   ByVal griderAreaObj As GraphicsBlock, _
                                   ByVal griderLineObj As GraphicsBlock, _
                                   ByVal griderCalcObj As GraphicsBlock, _
                                   ByVal girderPly As Integer, _
                                   ByRef reCalcObjs() As GraphicsBlock) As Boolean
        ' With no segment the result is True and reCalcObjs is left unset, so the caller records
        ' nothing for it.
        If griderCalcObj Is Nothing Then
            Return True
        End If
        Dim griderCalcObjBegPt As New PointDouble
        Dim griderCalcObjEndPt As New PointDouble
        ' The begin point is the reference point that each matching wall line is moved from below.
        griderCalcObj.GetBegEndPoint(griderCalcObjBegPt, griderCalcObjEndPt)

        Dim isExtend As Boolean = False

        Dim extendWallLocation As GraphicsBlock = Nothing '延伸后的空间位置

        Dim reObj() As GraphicsBlock = Nothing
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            isExtend = False
        End If

        Dim hBoardMax As Integer = 0
        Dim hBoardMin As Integer = 0
        ' The girder's vertical range is the one each wall must overlap; it is returned minimum
        ' first, while the wall call below returns maximum first.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, hBoardMin, hBoardMax)

        For Each wallElem As Element In colCrossWall
            Dim hMax As Integer = 0
            Dim hMin As Integer = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wallElem.Document, wallElem, hMax, hMin)

            If BaseGraphy.IsCross(hBoardMax, hBoardMin, hMax, hMin, 0) = False Then
                Continue For
            End If

            '获取墙实体的位置关系
            extendWallLocation = BaseGraphy.GetWallMidlineObj(wallElem)

            ' Each wall's midline is extended using the other crossing walls, so a run of joined
            ' walls can reach under the whole girder.
            extendWallLocation = GetExtendWallLocation(extendWallLocation, wallElem, colCrossWall)

            If extendWallLocation Is Nothing Then
                Continue For
            End If

            Dim massWidth As Double = 0
            If TypeOf (wallElem) Is Wall Then
                Dim wallObj As Wall = wallElem
                ' Revit reports width in feet, and 304.8 gives millimetres; 0.65617 ft gives about
                ' 200. Elements that are not Wall keep width 0.
                massWidth = wallObj.Width * 304.8 '计算宽度
            End If
            ' The search width is twice girderPly plus the wall width; with girderPly 300 and a
            ' 200 wall it is 800.
            If LayerObjectClass.HaveGirderUnderWall1(griderLineObj, girderPly * 2 + massWidth, extendWallLocation) = False Then
                Continue For
            End If
            ' isExtend is set once a wall passes the test above, even if the direction or overlap
            ' check below then rejects it.
            isExtend = True

            Dim extendWallSegObj As GraphicsBlock = BaseGraphy.GetAreaObj(extendWallLocation, massWidth / 2)

            ' Only walls running the same way as the segment whose strip overlaps the girder area
            ' are used to cut it.
            If ComponentMath.IsSameDirect(griderCalcObj, extendWallLocation) = False OrElse OverlayClass.IsOverGraphy1(extendWallSegObj, griderAreaObj) = False Then
                Continue For
            End If

            Dim moveDist As Double = BaseGraphy.GetTowObjDist(griderCalcObj, extendWallLocation)
            ' A distance of -1 ends the whole check at once with True, leaving reCalcObjs unset.
            If moveDist = -1 Then
                Return True
            End If
            ' The wall line is moved by moveDist from the segment's begin point, and a strip half
            ' the wall width is built around it as a cutter.
            Dim moveObj As GraphicsBlock = LayerObjectClass.GetMoveObj(extendWallLocation, moveDist, griderCalcObjBegPt)
            If reObj Is Nothing Then
                ReDim reObj(0)
            Else
                ReDim Preserve reObj(reObj.Length)
            End If
            reObj(reObj.Length - 1) = BaseGraphy.GetAreaObj(moveObj, massWidth / 2)

        Next

        ' If walls passed the test but none gave a cutter, the result is True and no parts are
        ' returned.
        If isExtend = True Then
            If reObj Is Nothing Then
                Return True
            Else
                ' The segment is cut by each wall strip in turn; the parts left by one strip are
                ' the input for the next.
                Dim obj(0) As GraphicsBlock
                obj(0) = griderCalcObj

                For Each onewall As GraphicsBlock In reObj
                    Dim tmpSegColl() As GraphicsBlock = Nothing
                    For Each perobj As GraphicsBlock In obj
                        ' A part wholly inside the strip, or lying on its path, is dropped rather
                        ' than kept.
                        If LayerObjectClass.IsFullContain(perobj, onewall) = True Then
                            Continue For
                        End If
                        If OverlayClass.IsOnObjPath(onewall, perobj) = True Then
                            Continue For
                        End If
                        Dim tmpSeg() As GraphicsBlock = Nothing '没有墙上的分段
                        ' tmpSeg holds the parts of perobj that GetOverNotObj1Line reports off the
                        ' wall; if it reports none, perobj is kept whole.
                        OverlayClass.GetOverNotObj1Line(GraphicsMathLib.PubModule.CadObj, perobj, onewall, tmpSeg)
                        If tmpSeg Is Nothing OrElse tmpSeg.Length = 0 Then
                            If tmpSegColl Is Nothing Then
                                ReDim tmpSegColl(0)
                            Else
                                ReDim Preserve tmpSegColl(tmpSegColl.Length)
                            End If
                            tmpSegColl(tmpSegColl.Length - 1) = perobj
                        Else
                            For Each tmpobj As GraphicsBlock In tmpSeg
                                If tmpSegColl Is Nothing Then
                                    ReDim tmpSegColl(0)
                                Else
                                    ReDim Preserve tmpSegColl(tmpSegColl.Length)
                                End If
                                tmpSegColl(tmpSegColl.Length - 1) = tmpobj
                            Next
                        End If
                    Next
                    ' When a strip leaves no parts at all, the segment is fully covered, cutting
                    ' stops, and the result is True.
                    If tmpSegColl Is Nothing Then
                        obj = Nothing
                        Exit For
                    End If
                    obj = tmpSegColl
                Next
                reCalcObjs = obj
                If reCalcObjs Is Nothing Then
                    Return True
                Else
                    Return False
                End If

            End If
        End If

        ' When no wall passed the test, the result is False and the whole segment is returned as
        ' the only part.
        ReDim reCalcObjs(0)
        reCalcObjs(0) = griderCalcObj
        Return False
    End Function


End Class
