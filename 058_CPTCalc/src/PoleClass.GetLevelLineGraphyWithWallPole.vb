' Collects the pieces that surrounding elements cut out of the line graphic lineGraphy for a pole
' or wall host standing on a wall. Each piece is tagged with the crossing element's height range,
' its id and a priority number. The function first unions the solids of the class member curEle.
' It then reads the host's plan area and its absolute top and bottom heights, and walks the inputs
' in a fixed order: walls, the YZZ, YZB, YZQ (twice, with two solid getters) and YZL collections,
' poles, PoleInfo poles, and last the caller's pre-built entries. A crossing element is used only
' when IsCross accepts its height range against the host's range, and its plan graphic is overlaid
' on lineGraphy to produce the pieces. Pieces go into the returned list, and every piece except
' walls of other class names and the final pre-built entries also goes into the ByRef
' twallPoleLineParam list.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports ElevationLib.MemoryProperDataClass
Imports CPTCalc.TextClass
Imports CPTCalc.BaseGraphy
Imports ElevationLib.GetCadObjClass
Imports CPTCalc.GetLeaderLine
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.Runtime.InteropServices
Imports CadLib
Imports CadLib.CalcPolygon
Imports CadLib.CalcPolygon2D
Imports CadLib.CFace
Imports CadLib.GraphicsBlock
Imports CadLib.XFace
Imports ComponentProper.PubCommandClass
Imports ComponentProper.GetPropertyLog
Imports GraphicsMathLib.GraphicsMathModul
Imports GraphicsMathLib
Imports CadLib.DrawFactory
Imports GraphicsMathLib.OverlayClass
Imports ComponentProper.cp0000320
Imports ComponentLib.Pole
Imports CptLib
Imports CptLib.Enums
Imports ElevationLib
Imports ProjectXmlAndImge.PubClassModule
Imports ElevationLib.MemoryDefinedDataClass
Imports ElevationLib.cp0000319
Imports RevitLib.common
Imports RevitGeometryLib
Imports RevitGeometryLib.Calc

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取立面法的层线图元
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>墙上立杆碰撞墙计算区域,获取碰撞到的图元 + 碰撞墙 取碰撞值求交,求交后的图元和碰撞到的墙体 分别求其层线图元
    ''' 墙上立杆取墙体,竖向构件,立杆  碰撞到的图元 取碰撞值求交,求交后的图元和碰撞到的墙体 分别求其层线图元</remarks>
    Private Function GetLevelLineGraphyWithWallPole(ByVal host As Element, ByVal xs As Double, ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As List(Of OverObjClass), ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossWall As Collection, ByVal isQWall As Boolean, ByVal colCrossPole As Collection,
                                                             ByVal colCrossRFQPole As List(Of PoleInfo), ByVal isCalcEdgeOverlay As Boolean, ByRef twallPoleLineParam As List(Of OverObjClass), ByVal colCrossYZB As Collection) As List(Of OverObjClass)
        ' Result list; accepted pieces are appended in collection order, so wall entries come
        ' before YZZ, YZB, YZQ, YZL, pole and PoleInfo entries, and the caller's pre-built entries
        ' come last.
        Dim lstpoleWallGirderLineGraphy As New List(Of OverObjClass)()

        '第一步:计算碰撞到的图元,同时记录碰撞到的构件,执行碰撞到的图元和应用程序的图元求交
        Dim solidArr() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' The solids are taken from curEle, not from host, at fine detail, and are used later only
        ' in the pole loop to measure volume overlap; when curEle yields no solid the function
        ' returns Nothing rather than an empty list, so callers must handle both results.
        If solidArr Is Nothing OrElse solidArr.Length = 0 Then
            Return Nothing
        End If
        ' Union of all curEle solids, built once so every pole in colCrossPole is intersected
        ' against the same single solid; it is computed even when the shortcut below returns an
        ' empty list.
        Dim solidUnion As Solid = Intersect.GetUnionSolid(solidArr)
        ' twallPoleLineParam is ByRef: when the caller passes Nothing a new list is created and
        ' handed back, otherwise pieces are appended to the caller's existing list without
        ' clearing it.
        If twallPoleLineParam Is Nothing Then
            twallPoleLineParam = New List(Of OverObjClass)
        End If

        ' Shortcut when every crossing input is Nothing or empty; poleWallGirderLineParam is not
        ' part of this test, so its entries are not returned in that case and the result is an
        ' empty list.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) _
            AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) _
            AndAlso (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) _
            AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) _
            AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) _
            AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) _
            AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return lstpoleWallGirderLineGraphy
        Else
            Dim hostAreaObj As CadLib.GraphicsBlock = Nothing
            ' Reads the host's plan area graphic through the ByRef argument; the IsOverGraphy1
            ' tests below need it, so without it the function returns the empty list.
            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, host, hostAreaObj)
            If hostAreaObj Is Nothing Then
                Return lstpoleWallGirderLineGraphy
            Else
                ' Host heights stay 0 unless the host's class name is recognised as a pole or a
                ' wall; for any other class the host range given to IsCross is 0 to 0.
                Dim hostUpHeight As Double = 0
                Dim hostDownHeight As Double = 0
                Dim classNamePole As String = MemoryProperDataClass.GetComponentClassName(host, PubModule.m_doc, cp0000278)
                Dim judge As New Judgement
                ' Poles and walls read their absolute top and bottom heights through different
                ' helpers, and both helpers fill the two ByRef values.
                If judge.IsPole(classNamePole) Then
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, host, hostUpHeight, hostDownHeight)
                ElseIf judge.IsWall(classNamePole) Then
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, host, hostUpHeight, hostDownHeight)
                End If

                ' Overwritten for each wall and read only inside the wall loop.
                Dim calcClassName As String = String.Empty

                '第二步:遍历碰撞到的墙,qiang,立杆 得到层线图元
                If colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0 Then
                    ' Only members that are Revit Wall instances are processed; other elements in
                    ' colCrossWall add nothing.
                    For Each eleCross As Element In colCrossWall
                        If TypeOf eleCross Is Wall Then
                            Dim scaleValue As Double = 1

                            ' With scaleValue fixed at 1 the second test is False, so walls are
                            ' processed only when xs lies within 0.0001 of 1: xs = 1.00005 gives
                            ' |xs-1| = 0.00005, not above 0.0001, so the block runs, while xs =
                            ' 1.5 skips every wall.
                            If Not (Math.Abs(xs - 1) > 0.0001) OrElse Not (Math.Abs(scaleValue - 1) < 0.0001) Then


                                ' Wall heights are declared Integer and filled directly by the
                                ' wall helper, unlike the host heights, which are Double and
                                ' rounded further down.
                                Dim crossUpHeight As Integer = 0
                                Dim crossDownHeight As Integer = 0
                                If Math.Abs(scaleValue - 1) < 0.0001 Then
                                    MemoryProperDataClass.GetWallAbsoluteUDHeight(eleCross.Document, eleCross, crossUpHeight, crossDownHeight)
                                Else
                                    ' Bounding-box route: the box is taken in the element's owner
                                    ' view and its Z values are turned from feet into millimetres,
                                    ' so Max.Z = 10 ft gives 3048.
                                    Dim crossBoundingBox As BoundingBoxXYZ = eleCross.BoundingBox(CType(PubModule.m_doc.GetElement(eleCross.OwnerViewId), View))
                                    Dim crossMaxHeight As Double = crossBoundingBox.Max.Z * 304.8
                                    Dim crossMinHeight As Double = crossBoundingBox.Min.Z * 304.8
                                    ' CType from Double to Int32 rounds to the nearest integer
                                    ' with ties to even, so 1066.5 becomes 1066 and 1067.5 becomes
                                    ' 1068.
                                    crossUpHeight = CType(crossMaxHeight, Int32)
                                    crossDownHeight = CType(crossMinHeight, Int32)
                                End If

                                ' Host heights are rounded to whole millimetres the same way, so
                                ' all four values passed to IsCross are integers, with the host
                                ' range first and a last argument of 0.
                                Dim hostUH As Integer = CType(hostUpHeight, Int32)
                                Dim hostDH As Integer = CType(hostDownHeight, Int32)
                                Dim crossUH As Integer = crossUpHeight
                                Dim crossDH As Integer = crossDownHeight
                                If IsCross(hostUH, hostDH, crossUH, crossDH, 0) Then
                                    ' The crossing wall's class name decides both which pieces are
                                    ' dropped when isCalcEdgeOverlay is set and whether pieces are
                                    ' also put into twallPoleLineParam.
                                    calcClassName = MemoryProperDataClass.GetComponentClassName(eleCross, PubModule.m_doc, cp0000278)
                                    ' Plan graphic of the wall; a wall that yields none adds no
                                    ' entries.
                                    Dim crossBlock As CadLib.GraphicsBlock = GetWallGraphy(eleCross)
                                    If crossBlock IsNot Nothing Then
                                        Dim unionBlockArr() As CadLib.GraphicsBlock = Nothing
                                        ' Overlays lineGraphy with the wall graphic; the resulting
                                        ' pieces come back in unionBlockArr, and while it stays
                                        ' Nothing this wall adds no entries.
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossBlock, unionBlockArr)
                                        If Not unionBlockArr Is Nothing Then
                                            ' When the host area and the wall graphic pass
                                            ' IsOverGraphy1, the pieces are filtered below;
                                            ' otherwise the Else branch keeps every piece
                                            ' unchanged.
                                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(hostAreaObj, crossBlock) Then
                                                For Each lineObj As CadLib.GraphicsBlock In unionBlockArr

                                                    ' Filter rule: with isCalcEdgeOverlay False, any
                                                    ' piece lying on the wall graphic's path is dropped;
                                                    ' with it True, only walls whose class name is
                                                    ' cp0000289 or cp0000290 drop such pieces, and walls
                                                    ' of other classes keep all pieces.
                                                    If Not isCalcEdgeOverlay Then
                                                        If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossBlock, lineObj) Then
                                                            ' Each kept piece carries the wall's own heights,
                                                            ' not the host's, together with the wall's integer
                                                            ' element id.
                                                            Dim lineObjClass As New OverObjClass
                                                            lineObjClass.obj = lineObj
                                                            lineObjClass.upHeight = crossUpHeight
                                                            lineObjClass.downHeight = crossDownHeight
                                                            lineObjClass.id = eleCross.Id.IntegerValue
                                                            ' Wall pieces get priority 6 when isQWall is set and
                                                            ' 5 otherwise, the highest numbers assigned here;
                                                            ' poles get 3 or 4, the YZ collections 2 and the
                                                            ' caller's entries 1.
                                                            If isQWall Then
                                                                lineObjClass.priority = 6
                                                            Else
                                                                lineObjClass.priority = 5
                                                            End If
                                                            lstpoleWallGirderLineGraphy.Add(lineObjClass)
                                                            ' Only walls whose class name is cp0000287 or
                                                            ' cp0000288 are also pushed into twallPoleLineParam;
                                                            ' other walls appear only in the returned list.
                                                            If calcClassName = cp0000287 OrElse calcClassName = cp0000288 Then
                                                                twallPoleLineParam.Add(lineObjClass)
                                                            End If
                                                        End If


                                                    Else
                                                        If (calcClassName = cp0000289 OrElse calcClassName = cp0000290) Then
                                                            If Not (GraphicsMathLib.OverlayClass.IsOnObjPath(crossBlock, lineObj)) Then
                                                                Dim lineObjClass As New OverObjClass
                                                                lineObjClass.obj = lineObj
                                                                lineObjClass.upHeight = crossUpHeight
                                                                lineObjClass.downHeight = crossDownHeight
                                                                lineObjClass.id = eleCross.Id.IntegerValue
                                                                If isQWall Then
                                                                    lineObjClass.priority = 6
                                                                Else
                                                                    lineObjClass.priority = 5
                                                                End If
                                                                lstpoleWallGirderLineGraphy.Add(lineObjClass)
                                                                If calcClassName = cp0000287 OrElse calcClassName = cp0000288 Then
                                                                    twallPoleLineParam.Add(lineObjClass)
                                                                End If
                                                            End If

                                                        Else
                                                            ' Walls of classes other than cp0000289 and
                                                            ' cp0000290 keep even the pieces that lie on their
                                                            ' own path when edge overlay is on.
                                                            Dim lineObjClass As New OverObjClass
                                                            lineObjClass.obj = lineObj
                                                            lineObjClass.upHeight = crossUpHeight
                                                            lineObjClass.downHeight = crossDownHeight
                                                            lineObjClass.id = eleCross.Id.IntegerValue
                                                            If isQWall Then
                                                                lineObjClass.priority = 6
                                                            Else
                                                                lineObjClass.priority = 5
                                                            End If
                                                            lstpoleWallGirderLineGraphy.Add(lineObjClass)
                                                            If calcClassName = cp0000287 OrElse calcClassName = cp0000288 Then
                                                                twallPoleLineParam.Add(lineObjClass)
                                                            End If

                                                        End If
                                                    End If

                                                Next
                                            Else
                                                ' Host area and wall graphic failed IsOverGraphy1,
                                                ' so no path filter applies and all overlay pieces
                                                ' are stored.
                                                For Each lineObj As CadLib.GraphicsBlock In unionBlockArr
                                                    Dim lineObjClass As New OverObjClass
                                                    lineObjClass.obj = lineObj
                                                    lineObjClass.upHeight = crossUpHeight
                                                    lineObjClass.downHeight = crossDownHeight
                                                    lineObjClass.id = eleCross.Id.IntegerValue
                                                    If isQWall Then
                                                        lineObjClass.priority = 6
                                                    Else
                                                        lineObjClass.priority = 5
                                                    End If
                                                    lstpoleWallGirderLineGraphy.Add(lineObjClass)
                                                    If calcClassName = cp0000287 OrElse calcClassName = cp0000288 Then
                                                        twallPoleLineParam.Add(lineObjClass)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
                '对于柱而言,柱底水平的截面是最大的(墙上立杆)
                If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
                    ' Each element's solid comes from GetYZZSolid, and elements without one are
                    ' skipped; the same pattern repeats for YZB, YZQ and YZL with their own solid
                    ' getters.
                    For Each eleCross As Element In colCrossYZZ
                        Dim Soliddata3 As Solid = GetYZZSolid(eleCross)
                        If Not Soliddata3 Is Nothing Then

                            ' BoundingBoxXYZ Min and Max are given in the box's own transform, so
                            ' the transform origin's Z is added to get a model height, which is
                            ' then turned into millimetres and rounded: Min.Z = 0 with Origin.Z =
                            ' 3.5 ft gives 1066.8, stored as 1067.
                            Dim bbox = Soliddata3.GetBoundingBox()
                            ' 碰撞到图元最上面的高度
                            Dim maxz As Integer = CType(Math.Round((bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim minz As Integer = CType(Math.Round((bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim upHeightHost As Integer = CType(hostUpHeight, Int32)
                            Dim downHeightHost As Integer = CType(hostDownHeight, Int32)
                            Dim upHeightCross As Integer = maxz
                            Dim downHeightCross As Integer = minz
                            ' Math.Round uses ties to even by default; the rounded solid range is
                            ' tested against the host range, host first.
                            If IsCross(upHeightHost, downHeightHost, upHeightCross, downHeightCross, 0) Then
                                ' The lowest bottom face of the solid is the plan shape overlaid
                                ' with lineGraphy, so the stored pieces follow the element's
                                ' footprint at its base.
                                Dim objFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(Soliddata3)
                                If Not objFace Is Nothing Then

                                    Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                    ' No IsOverGraphy1 or path filter applies here: every overlay
                                    ' piece is stored with priority 2 and the element's rounded
                                    ' bounding-box heights, in both the returned list and
                                    ' twallPoleLineParam.
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, objFace, unionFaceArr)
                                    If Not unionFaceArr Is Nothing Then
                                        For Each obj As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass
                                            overClass.obj = obj
                                            overClass.upHeight = maxz
                                            overClass.downHeight = minz
                                            overClass.id = eleCross.Id.IntegerValue
                                            overClass.priority = 2
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' Same flow as the YZZ loop, with the solid from GetYZBSolid; entries again get
                ' priority 2 and go into both lists.
                If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
                    For Each eleCross As Element In colCrossYZB
                        Dim Soliddata3 As Solid = GetYZBSolid(eleCross)
                        If Not Soliddata3 Is Nothing Then

                            Dim bbox = Soliddata3.GetBoundingBox()
                            ' 碰撞到图元最上面的高度
                            Dim maxz As Integer = CType(Math.Round((bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim minz As Integer = CType(Math.Round((bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim upHeightHost As Integer = CType(hostUpHeight, Int32)
                            Dim downHeightHost As Integer = CType(hostDownHeight, Int32)
                            Dim upHeightCross As Integer = maxz
                            Dim downHeightCross As Integer = minz
                            If IsCross(upHeightHost, downHeightHost, upHeightCross, downHeightCross, 0) Then
                                Dim objFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(Soliddata3)
                                If Not objFace Is Nothing Then

                                    Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, objFace, unionFaceArr)
                                    If Not unionFaceArr Is Nothing Then
                                        For Each obj As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass
                                            overClass.obj = obj
                                            overClass.upHeight = maxz
                                            overClass.downHeight = minz
                                            overClass.id = eleCross.Id.IntegerValue
                                            overClass.priority = 2
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' First pass over colCrossYZQ, using the solid from GetYZQSolid.
                If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
                    For Each eleCross As Element In colCrossYZQ
                        Dim Soliddata1 As Solid = GetYZQSolid(eleCross)
                        If Not Soliddata1 Is Nothing Then

                            Dim bbox = Soliddata1.GetBoundingBox()
                            ' 碰撞到图元最上面的高度
                            Dim maxz As Integer = CType(Math.Round((bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim minz As Integer = CType(Math.Round((bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim upHeightHost As Integer = CType(hostUpHeight, Int32)
                            Dim downHeightHost As Integer = CType(hostDownHeight, Int32)
                            Dim upHeightCross As Integer = maxz
                            Dim downHeightCross As Integer = minz
                            If IsCross(upHeightHost, downHeightHost, upHeightCross, downHeightCross, 0) Then
                                Dim objFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(Soliddata1)
                                If Not objFace Is Nothing Then

                                    Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, objFace, unionFaceArr)
                                    If Not unionFaceArr Is Nothing Then
                                        For Each obj As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass
                                            overClass.obj = obj
                                            overClass.upHeight = maxz
                                            overClass.downHeight = minz
                                            overClass.id = eleCross.Id.IntegerValue
                                            overClass.priority = 2
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' Second pass over the same colCrossYZQ, this time with GetYZQBWSolid, so one
                ' element can add two sets of priority 2 pieces, one per solid, both carrying the
                ' same element id.
                If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
                    For Each eleCross As Element In colCrossYZQ
                        Dim Soliddata1 As Solid = GetYZQBWSolid(eleCross)
                        If Not Soliddata1 Is Nothing Then

                            Dim bbox = Soliddata1.GetBoundingBox()
                            ' 碰撞到图元最上面的高度
                            Dim maxz As Integer = CType(Math.Round((bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim minz As Integer = CType(Math.Round((bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim upHeightHost As Integer = CType(hostUpHeight, Int32)
                            Dim downHeightHost As Integer = CType(hostDownHeight, Int32)
                            Dim upHeightCross As Integer = maxz
                            Dim downHeightCross As Integer = minz
                            If IsCross(upHeightHost, downHeightHost, upHeightCross, downHeightCross, 0) Then
                                Dim objFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(Soliddata1)
                                If Not objFace Is Nothing Then

                                    Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, objFace, unionFaceArr)
                                    If Not unionFaceArr Is Nothing Then
                                        For Each obj As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass
                                            overClass.obj = obj
                                            overClass.upHeight = maxz
                                            overClass.downHeight = minz
                                            overClass.id = eleCross.Id.IntegerValue
                                            overClass.priority = 2
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If



                ' The YZL loop follows the same steps as the other solid-based loops; its Count >
                ' 0 check means the same as Count <> 0 for a Collection.
                If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
                    For Each eleCross As Element In colCrossYZL
                        Dim Soliddata2 As Solid = GetYZLSolid(eleCross)
                        If Not Soliddata2 Is Nothing Then

                            Dim bbox = Soliddata2.GetBoundingBox()
                            ' 碰撞到图元最上面的高度
                            Dim maxz As Integer = CType(Math.Round((bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim minz As Integer = CType(Math.Round((bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8), Integer)
                            Dim upHeightHost As Integer = CType(hostUpHeight, Int32)
                            Dim downHeightHost As Integer = CType(hostDownHeight, Int32)
                            Dim upHeightCross As Integer = maxz
                            Dim downHeightCross As Integer = minz
                            If IsCross(upHeightHost, downHeightHost, upHeightCross, downHeightCross, 0) Then
                                Dim objFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(Soliddata2)

                                If Not objFace Is Nothing Then

                                    Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, objFace, unionFaceArr)
                                    If Not unionFaceArr Is Nothing Then
                                        For Each obj As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass
                                            overClass.obj = obj
                                            overClass.upHeight = maxz
                                            overClass.downHeight = minz
                                            overClass.id = eleCross.Id.IntegerValue
                                            overClass.priority = 2
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
                If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
                    For Each elepole As Element In colCrossPole
                        Dim upHeightlimit As Integer = 0
                        Dim downHeightlimit As Integer = 0
                        ' Poles use their own absolute heights from the pole helper, and these
                        ' limits are also what the stored pieces carry; the host range still goes
                        ' to IsCross first.
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, elepole, upHeightlimit, downHeightlimit)
                        Dim upHeightPole As Integer = upHeightlimit
                        Dim downHeightPole As Integer = downHeightlimit
                        Dim upHeightPoleCross As Integer = CType(hostUpHeight, Int32)
                        Dim downHeightPoleCross As Integer = CType(hostDownHeight, Int32)
                        Dim upHeightPolePara As Integer = upHeightPole
                        Dim downHeightPolePara As Integer = downHeightPole
                        If IsCross(upHeightPoleCross, downHeightPoleCross, upHeightPolePara, downHeightPolePara, 0) Then
                            Dim blockPoleArea As CadLib.GraphicsBlock = Nothing
                            ' The pole's plan area is read for each pole; TransAreaobjToLineObj
                            ' turns it into line objects, which are used below to look for a
                            ' common part with lineGraphy.
                            MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elepole, blockPoleArea)

                            Dim colPoleAreaLine As Collection = TransAreaobjToLineObj(blockPoleArea)

                            If Not blockPoleArea Is Nothing Then
                                Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                ' Overlays lineGraphy with the pole area; a pole without overlay
                                ' pieces adds nothing.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, blockPoleArea, unionFaceArr)

                                If Not unionFaceArr Is Nothing Then

                                    ' The pole's solids are unioned and intersected with curEle's
                                    ' union; a pole without solids adds no piece at all, even when
                                    ' overlay pieces exist.
                                    Dim solidArrPole() As Solid = CalcGeometry3D.GetSolids(elepole, False, ViewDetailLevel.Fine)

                                    If Not solidArrPole Is Nothing AndAlso solidArrPole.Length <> 0 Then
                                        Dim solidUnionPole As Solid = Intersect.GetUnionSolid(solidArrPole)
                                        Dim solicInter As Solid = Nothing
                                        ' A failure in the intersection is swallowed and leaves
                                        ' solicInter Nothing, which turns the volume filter off so
                                        ' every piece of this pole is kept.
                                        Try
                                            solicInter = Intersect.GetIntersectSolidNotTry(solidUnion, solidUnionPole)

                                        Catch ex As Exception
                                        End Try


                                        For Each blkCheck As CadLib.GraphicsBlock In unionFaceArr

                                            '增加一个过滤条件
                                            '圆形立杆和圆形立杆重叠,取ID大的,即后放置的圆形立杆(他的ID更大)
                                            If Not solicInter Is Nothing AndAlso
                                                solicInter.Volume > 0.01 Then

                                                ' The filter only runs when the two solids share
                                                ' more than 0.01 cubic feet, Revit's internal volume
                                                ' unit; smaller overlaps keep every piece.
                                                Dim commonBlock As CadLib.GraphicsBlock = Nothing

                                                Dim needClip As Boolean = False
                                                ' A piece lying on the pole area's path sets
                                                ' needClip, and the first outline line that gives a
                                                ' common part with lineGraphy through
                                                ' GetCrossPartObj becomes commonBlock; later lines
                                                ' are still visited but do not replace it.
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(blockPoleArea, blkCheck) Then
                                                    needClip = True

                                                    For Each objLineElement In colPoleAreaLine
                                                        If commonBlock Is Nothing Then
                                                            commonBlock = GetCrossPartObj(lineGraphy, objLineElement)
                                                        End If
                                                    Next
                                                End If
                                                ' AndAlso binds tighter than OrElse, so a piece is
                                                ' skipped when it lies on the path and no common
                                                ' part was found, or when a common part was found
                                                ' and this pole's id is larger than curEle's id;
                                                ' commonBlock can only be set when needClip is True.
                                                If commonBlock Is Nothing AndAlso needClip <> False OrElse (commonBlock IsNot Nothing AndAlso elepole.Id.IntegerValue > curEle.Id.IntegerValue) Then
                                                    Continue For
                                                End If
                                            End If

                                            ' Kept pole pieces store the pole's limits, its
                                            ' element id and priority 3, and go into both lists.
                                            Dim overClass As New OverObjClass


                                            overClass.obj = blkCheck
                                            overClass.upHeight = upHeightlimit


                                            overClass.downHeight = downHeightlimit
                                            overClass.id = elepole.Id.IntegerValue
                                            overClass.priority = 3
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' PoleInfo entries bring their own heights, id and area graphic, so no element
                ' lookup or solid intersection is done for them.
                If colCrossRFQPole IsNot Nothing AndAlso colCrossRFQPole.Count <> 0 Then
                    For Each polePlacePoint As PoleInfo In colCrossRFQPole
                        ' The Double heights are cast to Int32 with ties-to-even rounding, like
                        ' the host heights, before IsCross.
                        Dim upHeightPole As Integer = CType(polePlacePoint.upHeight, Int32)
                        Dim downHeightPole As Integer = CType(polePlacePoint.downHeight, Int32)
                        Dim upHeightPoleCross As Integer = CType(hostUpHeight, Int32)
                        Dim downHeightPoleCross As Integer = CType(hostDownHeight, Int32)
                        Dim upHeightPolePara As Integer = upHeightPole
                        Dim downHeightPolePara As Integer = downHeightPole
                        If IsCross(upHeightPoleCross, downHeightPoleCross, upHeightPolePara, downHeightPolePara, 0) Then
                            Dim blockPoleArea As CadLib.GraphicsBlock = polePlacePoint.areaObj


                            If Not blockPoleArea Is Nothing Then
                                Dim unionFaceArr() As CadLib.GraphicsBlock = Nothing
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, blockPoleArea, unionFaceArr)

                                If Not unionFaceArr Is Nothing Then
                                    ' When the host area and the pole area pass IsOverGraphy1,
                                    ' pieces lying on the pole area's path are dropped; otherwise
                                    ' all pieces are kept, and both cases store priority 4.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(hostAreaObj, blockPoleArea) Then
                                        For Each blkCheck As CadLib.GraphicsBlock In unionFaceArr
                                            '重叠的和嵌入的 其实用求交的方式结果是一样的
                                            '不过上面已经有算法了,就没有改动为求交
                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(blockPoleArea, blkCheck) Then
                                                Dim overClass As New OverObjClass


                                                overClass.obj = blkCheck
                                                overClass.upHeight = upHeightPole
                                                overClass.downHeight = downHeightPole
                                                overClass.id = polePlacePoint.id
                                                overClass.priority = 4
                                                lstpoleWallGirderLineGraphy.Add(overClass)
                                                twallPoleLineParam.Add(overClass)

                                            End If
                                        Next

                                    Else
                                        For Each blkCheck As CadLib.GraphicsBlock In unionFaceArr
                                            Dim overClass As New OverObjClass

                                            overClass.obj = blkCheck
                                            overClass.upHeight = upHeightPole
                                            overClass.downHeight = downHeightPole
                                            overClass.id = polePlacePoint.id
                                            overClass.priority = 4
                                            lstpoleWallGirderLineGraphy.Add(overClass)
                                            twallPoleLineParam.Add(overClass)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' The caller's pre-built entries are appended last; entries that are Nothing or
                ' have id 0 are left out.
                If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
                    For Each lineobj As OverObjClass In poleWallGirderLineParam
                        If Not lineobj Is Nothing AndAlso lineobj.id <> 0 Then

                            '有梁时候添加过的原图元将重新计算层线,所以此时增加层线少于梁上面的层线的判断


                            '高度的判断放到函数中了,这里应该放到每个图元冒泡时候作为判断的先决条件
                            lineobj.priority = 1
                            ' The priority of each kept entry is set to 1 before it is added, and
                            ' these entries go only into the returned list, not into
                            ' twallPoleLineParam.
                            lstpoleWallGirderLineGraphy.Add(lineobj)
                        End If
                    Next
                End If

                ' Entries are not merged or deduplicated, so one element can appear several times,
                ' once for each piece or solid it produced.
                Return lstpoleWallGirderLineGraphy
            End If
        End If
    End Function
End Class
