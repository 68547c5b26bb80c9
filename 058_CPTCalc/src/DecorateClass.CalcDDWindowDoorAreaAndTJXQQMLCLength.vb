' Works out decoration quantities for walls in a Revit model. CalcDDWindowDoorArea adds up the
' part of each door, window or hole that falls inside a decoration height band and is cut by a
' given plan shape. It also appends a width*height term to a formula string for each one.
' CalcTJXQQMLCLength projects an element's location and the outlines of qualifying openings into
' the 2D frame of that element's side face, then sums their overlaps. The two
' CalcPointToFaceDistance overloads give point-to-plane distances; they are used to move curves
' onto that face before projection. The class-level values m_doc, m_app, curEle, lineDecoUpHeight
' and lineDecoDownHeight come from the surrounding class.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports BaseControlLib
Imports ElevationLib
Imports CommonLib
Imports TJReportData
Imports GraphicsMathLib
Imports Graphics2DLib
Imports DevExpress.Utils

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    '30、坡道，平台，电梯厅，前室踢脚包墙面积
    Private Function CalcDDWindowDoorArea(colCrossMCD As Collection, wallElem As Element, crossObj As GraphicsBlock, ByRef doorWindowParam As Collection, ddHeight As Double, ByRef formula As String) As Double
        ' Returns the summed area in the millimetre units used below, which the formula shows in
        ' metres. Terms are appended to the ByRef formula, so any text already in it stays in
        ' front.
        Dim otherArea As Double = 0

        ' A missing or empty collection returns 0 and leaves formula unchanged.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        Dim doorParam As String = ""
        Dim windowParam As String = ""
        Dim holeParam As String = ""
        Dim ucHei As Double = 0
        ' ucHei is read from curEle, not wallElem, and later becomes the top of the band once made
        ' relative to each host wall.
        Call GetWallAbsoluteUDHeight(m_doc, curEle, 0, ucHei)
        '加上墙的厚度
        Dim holeHeight As Double = DirectCast(wallElem, Wall).Width * 304.8
        Dim layObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wallElem)

        Dim UpHeight As Integer = 0
        Dim DownHeight As Integer = 0
        ' CInt rounds the band limits to whole numbers before they are compared with the Integer
        ' heights of each member.
        UpHeight = CInt(lineDecoUpHeight)
        DownHeight = CInt(lineDecoDownHeight)

        ' VB Collection indexing is 1-based.
        For i As Integer = 1 To colCrossMCD.Count
            Dim hostWall As Element = Nothing
            ' Only FamilyInstance and Opening members get a host; anything else keeps hostWall
            ' Nothing and fails the check below.
            If TypeOf colCrossMCD(i) Is FamilyInstance Then
                hostWall = DirectCast(colCrossMCD(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                hostWall = DirectCast(colCrossMCD(i), Opening).Host
            End If
            Dim down As Integer = 0
            Dim up As Integer = 0
            GetMCDRealUDHeight(m_doc, colCrossMCD(i), down, up)
            Dim tmpUpHeight As Integer = 0
            ' First filter: the member's real bottom and top must cross the band. The value
            ' IsCross writes into tmpUpHeight is not used afterwards.
            If IsCross(UpHeight, DownHeight, down, up, tmpUpHeight) AndAlso Not hostWall Is Nothing Then     '有交集
                Dim dwLocation As GraphicsBlock = Nothing
                If TypeOf colCrossMCD(i) Is Opening Then
                    dwLocation = ConstructHoleLocation(m_doc, colCrossMCD(i))
                Else
                    dwLocation = ConstructDoorWindowLocation(m_doc, colCrossMCD(i))
                End If
                If Not dwLocation Is Nothing Then
                    '门窗是否是不是靠近墙的中心线,门宽的一半大于门窗到墙心线的距离,则门窗不定位在墙的中心线上
                    If layObj IsNot Nothing AndAlso GetTowObjDist(dwLocation, layObj) > holeHeight / 2 Then
                        Continue For
                    End If
                    ' The location is adjusted against wallElem and then cut by crossObj. Only the
                    ' cut part's length counts as the opening width, so an opening half inside
                    ' crossObj contributes half its width.
                    Dim dwLocationMod As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, dwLocation)
                    Dim crossDWLocation As GraphicsBlock = Nothing
                    crossDWLocation = LayerObjectClass.GetCrossPartObj(dwLocationMod, crossObj)
                    ' A missing or zero-length cut means no plan overlap, so the member adds
                    ' nothing.
                    If Not crossDWLocation Is Nothing AndAlso crossDWLocation.CalcLen() > 0 Then
                        Dim DWWtmp As Double = 0
                        Dim DWHtmp As Double = 0
                        Dim dwWidth As Double = 0
                        Dim dwHeight As Double = 0
                        Dim doorType As String = String.Empty
                        dwWidth = crossDWLocation.CalcLen()
                        '构件的宽度(长度)

                        GetMCDWH(m_doc, colCrossMCD(i), 0, dwHeight)
                        '获取构件的高度
                        Dim UCtmp As Integer = 0
                        ' Only the second output of GetMCDRealUDHeight is kept. Both it and ucHei
                        ' are reduced by the host wall's height value so they sit in the host's
                        ' frame. For example, UCtmp 3000 with hostHeight 1000 gives DWWtmp 2000.
                        GetMCDRealUDHeight(m_doc, colCrossMCD(i), 0, UCtmp)
                        DWWtmp = UCtmp
                        If Not hostWall Is Nothing Then

                            Dim hostHeight As Integer = 0
                            GetWallAbsoluteUDHeight(m_doc, hostWall, 0, hostHeight)
                            DWWtmp -= hostHeight
                            DWHtmp = ucHei - hostHeight
                        End If
                        ' The class name picks the formula group; a member matching none of the
                        ' three still adds area but writes no term.
                        doorType = GetComponentClassName(colCrossMCD(i), m_doc, g_strClassifyValue)

                        Dim tmpDown As Integer = 0
                        ' The member's range runs from DWWtmp to DWWtmp plus its height, and the
                        ' band runs from ddHeight to DWHtmp. The value written into tmpDown times
                        ' the cut width is the area added. For example, width 900 and tmpDown 300
                        ' add 270000, and the door group gets the term 900/1000 * 300/1000
                        ' followed by "+".
                        If IsCross(ddHeight, DWHtmp, DWWtmp + dwHeight, DWWtmp, tmpDown) AndAlso tmpDown >= 0 Then
                            otherArea += tmpDown * dwWidth
                            '门
                            If doorType = g_strDoor Then
                                doorParam = doorParam & CTDbl(dwWidth / 1000) & "*" & CTDbl(tmpDown / 1000) & "+"
                                '窗
                            ElseIf doorType = g_strWindow Then
                                windowParam = windowParam & CTDbl(dwWidth / 1000) & "*" & CTDbl(tmpDown / 1000) & "+"
                            ElseIf doorType = g_strHole Then
                                holeParam = holeParam & CTDbl(dwWidth / 1000) & "*" & CTDbl(tmpDown / 1000) & "+"
                            End If
                        End If
                    End If
                End If
            End If

        Next
        ' Each non-empty group loses its trailing "+" and is wrapped in parentheses. The window
        ' and hole groups get their labels, the door group none, and an empty group adds nothing.
        If doorParam IsNot Nothing And doorParam.Length > 0 Then
            doorParam = "(" & doorParam.Substring(0, doorParam.Length - 1) & ")"
        End If
        If windowParam IsNot Nothing And windowParam.Length > 0 Then
            windowParam = "窗面积+(" & windowParam.Substring(0, windowParam.Length - 1) & ")"
        End If
        If holeParam IsNot Nothing And holeParam.Length > 0 Then
            holeParam = "洞面积+(" & holeParam.Substring(0, holeParam.Length - 1) & ")"
        End If
        ' Groups are appended in door, window, hole order after the existing formula text.
        formula = formula & doorParam & windowParam & holeParam

        Return otherArea

    End Function
    ''' <summary>
    ''' Treats the face as the plane through its first triangulation vertex, with the normal taken
    ''' at UV (0.5, 0.5), and returns |n·(p−pt)|/|n|. For example, normal (0,0,1), vertex (0,0,5)
    ''' and pt (3,4,2) give 3.
    ''' </summary>
    Public Function CalcPointToFaceDistance(pt As XYZ, f As Face) As Double
        ' A missing point or face returns Integer.MaxValue, which callers comparing against
        ' PRECISION read as "not on the face".
        If pt Is Nothing OrElse f Is Nothing Then
            Return Integer.MaxValue  '返回一个较大的值
        End If

        Dim normal As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
        Dim TriArr As Mesh = f.Triangulate()
        '获取平面上的一个点
        Dim p As XYZ = TriArr.Vertices(0)

        Dim ptToPtVector As XYZ = New XYZ(p.X - pt.X, p.Y - pt.Y, p.Z - pt.Z)

        '2。求直线上任一点与平面上一点组成的向量和平面的法向量的点积
        Dim showLendth As Double = Abs(normal.DotProduct(ptToPtVector)) / Math.Sqrt(Abs(normal.X * normal.X + normal.Y * normal.Y + normal.Z * normal.Z))
        Return showLendth
    End Function
    '求点到面的距离
    Public Shared Function CalcPointToFaceDistance(pt As XYZ, curveArr As CurveArray) As Double
        ' Builds the plane from the first curve's start point and a normal found from the loop's
        ' directions; fewer than two curves returns Integer.MaxValue.
        If pt Is Nothing OrElse curveArr Is Nothing OrElse curveArr.Size < 2 Then
            Return Integer.MaxValue  '返回一个较大的值
        End If

        Dim curve As Curve = curveArr(0)
        Dim startPt As XYZ = curve.GetEndPoint(0)
        Dim vector0 As XYZ = curve.GetEndPoint(1) - startPt

        Dim curvePt As XYZ = Nothing
        Dim vector As XYZ = Nothing
        Dim normal As XYZ = Nothing
        ' Finds the first later curve that is neither parallel nor antiparallel to the first
        ' within PRECISION, and crosses the two directions. For example, directions (1,0,0) and
        ' (0,1,0) give normal (0,0,1), so pt (2,2,7) with start (0,0,0) is 7 away.
        For i As Integer = 1 To curveArr.Size - 1
            Dim curveTmp As Curve = curveArr(i)
            curvePt = curveTmp.GetEndPoint(0)
            vector = curveTmp.GetEndPoint(1) - curvePt
            Dim angle As Double = vector0.AngleTo(vector)
            If Abs(angle) < PRECISION OrElse Abs(angle - PI) < PRECISION Then Continue For
            normal = vector0.CrossProduct(vector)
            Exit For
        Next
        ' If every curve is parallel to the first, no plane exists and Integer.MaxValue is
        ' returned.
        If normal Is Nothing Then Return Integer.MaxValue

        Dim pt2 As XYZ = New XYZ(startPt.X - pt.X, startPt.Y - pt.Y, startPt.Z - pt.Z)

        '求直线上任一点与平面上一点组成的向量和平面的法向量的点积
        Return Abs(normal.DotProduct(pt2)) / Math.Sqrt(Abs(normal.X * normal.X + normal.Y * normal.Y + normal.Z * normal.Z))
    End Function
    '31、踢脚联系墙裙的内容
    Private Function CalcTJXQQMLCLength(colCrossMCD As Collection, tjxQQ As Element, wall As Element) As Double
        ' Sums overlaps between tjxQQ's location, drawn on its side face, and the outlines of
        ' qualifying openings that cross the decoration height band.
        Dim ml As Double = 0

        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        Dim down As Integer = 0
        Dim up As Integer = 0
        ' down holds lineDecoUpHeight and up holds lineDecoDownHeight, so IsCross gets the band in
        ' the same order as in CalcDDWindowDoorArea.
        down = CInt(lineDecoUpHeight)
        up = CInt(lineDecoDownHeight)

        Dim face As Face = CalcGeometry3D.GetWallSideFace(tjxQQ)
        ' A missing side face or one with a near-zero area returns 0.
        If face Is Nothing OrElse face.Area < 1.0763910416709721E-05 Then Return 0

        Dim xvec As XYZ = Nothing
        Dim yvec As XYZ = Nothing
        Dim height As Double = 0
        Dim width As Double = 0
        Dim geoType As String = g_strRectangle
        ' xvec, yvec, height, width and geoType are filled ByRef here. Every Transform3DTo2DGraphy
        ' call below reuses them, so the baseline and the outlines share one 2D frame.
        Call CalcGeometry3D.GetRelativeCoordinate(face, xvec, yvec, height, width, geoType)
        Dim location As Curve = DirectCast(tjxQQ.Location, LocationCurve).Curve
        Dim tmparr As New CurveArray
        tmparr.Append(location)

        Dim layObj As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(tmparr, xvec, yvec, geoType, width, height)
        ' A straight location may lie off the face. It is shifted along the face normal by its
        ' start point's distance to the face, both ways, and the copy within PRECISION of the face
        ' replaces layObj. A curved location keeps the unshifted projection.
        If TypeOf location Is Line Then
            Dim underArr As XYZ = face.ComputeNormal(New UV(0.5, 0.5)) * CalcPointToFaceDistance(location.GetEndPoint(0), face)
            Dim makeUpArr As XYZ = underArr.Negate()
            '移动主体
            Dim underTransform As Transform = Transform.CreateTranslation(underArr)
            Dim makeUpTransform As Transform = Transform.CreateTranslation(makeUpArr)

            Dim trLineUnderArr As Curve = location.CreateTransformed(underTransform)
            Dim trLineMakeUpArr As Curve = location.CreateTransformed(makeUpTransform)
            If CalcPointToFaceDistance(trLineUnderArr.GetEndPoint(0), face) < PRECISION Then
                tmparr.Clear()
                tmparr.Append(trLineUnderArr)
                layObj = CalcGeometry3D.Transform3DTo2DGraphy(tmparr, xvec, yvec, geoType, width, height)
            Else
                tmparr.Clear()
                tmparr.Append(trLineMakeUpArr)
                layObj = CalcGeometry3D.Transform3DTo2DGraphy(tmparr, xvec, yvec, geoType, width, height)
            End If

        End If

        For i As Integer = 1 To colCrossMCD.Count
            Dim hostWall As Element = Nothing
            If TypeOf colCrossMCD(i) Is FamilyInstance Then
                hostWall = DirectCast(colCrossMCD(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                hostWall = DirectCast(colCrossMCD(i), Opening).Host
            End If
            ' Walls are kept without a host so that curtain walls can pass.
            If hostWall Is Nothing AndAlso Not TypeOf colCrossMCD(i) Is Wall Then Continue For

            ' Only members classed as g_strMQHole count.
            If ElevationLib.MemoryProperDataClass.GetComponentClassName(colCrossMCD(i), m_doc, g_strClassifyValue) <> g_strMQHole Then Continue For
            Dim tmpUp As Integer = 0
            Dim tmpDown As Integer = 0
            GetMCDRealUDHeight(m_doc, colCrossMCD(i), tmpDown, tmpUp)
            Dim tmpUpHeight As Integer = 0
            If Not IsCross(down, up, tmpDown, tmpUp, tmpUpHeight) Then Continue For
            Dim dwLocation As GraphicsBlock = Nothing
            If TypeOf colCrossMCD(i) Is Wall Then
                dwLocation = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD(i))
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                dwLocation = ConstructHoleLocation(m_doc, colCrossMCD(i))
            Else
                dwLocation = ConstructDoorWindowLocation(m_doc, colCrossMCD(i))
            End If

            ' An Opening in a Wall gets its boundary using that wall's thickness; other members
            ' use GetAppointLineArc. FilterLineArc then trims the lines against wall, and
            ' GetDoorWindowCloseCurve turns them into closed curves.
            Dim doorWindowLine As Collection = Nothing
            If TypeOf colCrossMCD(i) Is Opening Then
                If TypeOf wall Is Wall Then
                    doorWindowLine = CalcGeometry3D.GetOpeningBoundary(colCrossMCD(i), DirectCast(wall, Wall).Width)
                Else
                    doorWindowLine = CalcGeometry3D.GetAppointLineArc(m_app, colCrossMCD(i), True)
                End If
            Else
                doorWindowLine = CalcGeometry3D.GetAppointLineArc(m_app, colCrossMCD(i), True)
            End If
            CalcGeometry3D.FilterLineArc(doorWindowLine, wall)  '过滤得到洞口的范围
            Dim doorWindowCloseCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(doorWindowLine)
            Dim cacuLayer As CurveArrArray = New CurveArrArray
            ' With no outline lines, a curtain wall contributes each cell's loops. A cell that
            ' throws while its loops are read is skipped and the others are kept. Any other member
            ' without lines leaves cacuLayer empty and adds nothing.
            If doorWindowLine Is Nothing OrElse doorWindowLine.Count = 0 Then
                '幕墙
                If TypeOf (colCrossMCD(i)) Is Wall Then
                    If DirectCast(colCrossMCD(i), Wall).WallType.Kind = WallKind.Curtain Then
                        Dim curtainCells As List(Of CurtainCell) = DirectCast(colCrossMCD(i), Wall).CurtainGrid.GetCurtainCells()
                        If curtainCells IsNot Nothing AndAlso curtainCells.Count > 0 Then
                            For Each ctc As CurtainCell In curtainCells
                                Try
                                    For Each curveArr As CurveArray In ctc.CurveLoops
                                        cacuLayer.Append(curveArr)
                                    Next
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If
                End If
            ElseIf Not doorWindowCloseCurve Is Nothing AndAlso doorWindowCloseCurve.Count > 0 Then
                ' All closed curves go into a single CurveArray, so they are treated as one loop.
                Dim curveArr As CurveArray = New CurveArray
                For Each crv As Curve In doorWindowCloseCurve
                    curveArr.Append(crv)
                Next
                cacuLayer.Append(curveArr)
            End If

            Dim crossLayObjs() As GraphicsBlock = Nothing
            ' For a straight location, each loop is moved onto the face with the same two-way
            ' shift, based on its first curve's start point. Its overlap with the baseline is
            ' summed with CalcLen.
            If TypeOf DirectCast(tjxQQ.Location, LocationCurve).Curve Is Line Then
                For Each carr As CurveArray In cacuLayer
                    Dim distanceTmp As Double = CalcPointToFaceDistance(carr(0).GetEndPoint(0), face)
                    Dim under As XYZ = face.ComputeNormal(New UV(0.5, 0.5)) * distanceTmp
                    Dim makeup As XYZ = under.Negate()
                    Dim uerTransFor As Transform = Transform.CreateTranslation(under)
                    Dim makeupTransFor As Transform = Transform.CreateTranslation(makeup)

                    Dim tmpCurve As CurveArray = New CurveArray
                    Dim tmpCurve1 As CurveArray = New CurveArray
                    For Each crv As Curve In carr
                        tmpCurve.Append(crv.CreateTransformed(uerTransFor))
                        tmpCurve1.Append(crv.CreateTransformed(makeupTransFor))
                    Next
                    Dim layObjTmp As GraphicsBlock = Nothing
                    If CalcPointToFaceDistance(tmpCurve(0).GetEndPoint(0), face) < PRECISION Then
                        layObjTmp = CalcGeometry3D.Transform3DTo2DGraphy(tmpCurve, xvec, yvec, geoType, width, height)
                    Else
                        layObjTmp = CalcGeometry3D.Transform3DTo2DGraphy(tmpCurve1, xvec, yvec, geoType, width, height)
                    End If

                    If layObjTmp IsNot Nothing Then
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, layObj, layObjTmp, crossLayObjs)
                        If crossLayObjs IsNot Nothing Then
                            For Each crossLayObj As GraphicsBlock In crossLayObjs
                                ml += crossLayObj.CalcLen()
                            Next
                        End If
                    End If
                Next
            Else
                ' For a curved location, the loops are projected without shifting and the overlap
                ' pieces are summed with CalcArea, so ml gains areas in this branch. A member
                ' whose projection is empty is skipped.
                Dim cacuLayerObj As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(cacuLayer, xvec, yvec, geoType, width, height)

                If cacuLayerObj Is Nothing OrElse cacuLayerObj.Count = 0 Then
                    Continue For
                End If
                '取面与墙裙的位置关系，求交面积
                For Each layObjTmp As GraphicsBlock In cacuLayerObj
                    If layObjTmp Is Nothing Then Continue For
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, layObj, layObjTmp, crossLayObjs)
                    '获取与面相交的图元
                    If crossLayObjs IsNot Nothing Then
                        For Each crossLayObj As GraphicsBlock In crossLayObjs
                            ml += crossLayObj.CalcArea()
                        Next
                    End If
                Next
            End If

        Next
        ' Returns 0 when no member overlaps.
        Return ml
    End Function

End Class
