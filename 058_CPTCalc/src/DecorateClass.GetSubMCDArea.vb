' Measures how the openings in colMCD cut into a wall strip, for one wall qjElem and its plan line
' qjLineObj, and returns the results through ByRef arguments. Heights are compared relative to
' curEle's mid level, and the strip runs from that level up to qjHeight above it. An opening whose
' plan footprint overlaps qjLineObj either spans the whole strip, so its overlap length goes to
' mcdLen, or covers part of it, so length times covered height goes to windownArea with a matching
' term in formula. Three door categories, plus curved edges of DoorTypeName elements, also add
' reveal side areas to mcdSideArea; their text is gathered in four strings and appended to
' mcdSideFormula at the end, and each contributing opening's id is recorded once in col3DCheckId.
Imports System.Management.Instrumentation
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports CADLib
Imports CPTCalc.BaseGraphy
Imports ElevationLib
Imports GraphicsMathLib
Imports Microsoft.VisualBasic.Logging
Imports ComponentLib.CUI
Imports CADLib.GeneralTools
Imports GraphicsMathLib.Geometry3DCalculate

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' qjHeight is passed ByVal and is overwritten below when qjElem exists, so the caller's value
    ''' survives only when qjElem is Nothing. mcdLen, windownArea, formula, mcdSideArea and
    ''' mcdSideFormula are all added to with += or string appends, so whatever the caller passes in
    ''' is extended rather than replaced.
    ''' </summary>
    Private Sub GetSubMCDArea(ByVal ldmElem As Element, ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal qjHeight As Integer, ByRef mcdLen As Double, ByVal DedMcmPRECISION As Double, ByRef fszcLen As Double, ByRef windownArea As Double, ByRef formula As String, ByRef mcdSideArea As Double, ByRef mcdSideFormula As String, ByRef col3DCheckId As Collection, ByVal qjLineObj As CADLib.GraphicsBlock, ByVal qjElem As Element)
        Dim qjUpHeight As Integer = 0
        Dim qjDownHeight As Integer = 0
        ' Absolute top and bottom of the current wall. They are used later only by IsCross, to
        ' test whether an opening's height range overlaps the wall's range.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, qjElem, qjUpHeight, qjDownHeight)
        Dim windUpHeight As Integer = 0
        Dim windDownHeight As Integer = 0
        ' Top and bottom of curEle. Their average is the reference level that every relative
        ' height and the strip bottom are measured from; for example, 100 and 220 give 160.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, windUpHeight, windDownHeight)
        Dim ply As Integer = 0
        If qjElem IsNot Nothing Then
            Dim _UpHeight, _DownHeight As Double
            MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, qjElem, _UpHeight, _DownHeight)
            '2016.09.05，mcd地面的标高，用洞顶标高-窗台板底标高（窗台板的中点标高）
            qjHeight = _UpHeight - (windDownHeight + windUpHeight) / 2 'qjHeight的真正授值处，楼地面的底标高减窗台板的中点标高.
            ' ply is the current wall's thickness. It stays 0 when qjElem is Nothing, and it
            ' widens the search band around each host wall's midline.
            ply = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, qjElem) '首先获取门边墙厚度.
        End If

        '得到墙的某一边的立面  2011-6-13
        Dim sideFace As Autodesk.Revit.DB.Face = CalcGeometry3D.GetWallSideFace(qjElem)
        ' GetRelativeCoordinate fills origin, normal, distance and angle from the side face. They
        ' are then reused by every Transform3DTo2DGraphy call here, so the face outline and the
        ' door edge curves land in the same 2D frame.
        Dim origin As Autodesk.Revit.DB.Line = Nothing
        Dim normal As Autodesk.Revit.DB.Line = Nothing
        Dim angle As Double = 0
        Dim distance As Double = 0
        Dim uplimit As String = m_g_str.GetString("FaceCurrentUp")
        CalcGeometry3D.GetRelativeCoordinate(sideFace, origin, normal, distance, angle, uplimit)
        '得到墙的某一边的立面上的曲线
        Dim sideFaceObj As CADLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(sideFace, origin, normal, uplimit, angle, distance)
        '用于保存墙两边的立面查找到的MCD的字符串
        Dim qmStr As String = String.Empty
        ' These strings accumulate side-area text. qmStr, zmStr and ymStr collect the
        ' DoorInstanceName, Doorswallin6 and Doorswallin12 terms, and fmStr collects the curved
        ' door-edge terms; each is wrapped and appended to mcdSideFormula after the loop.
        Dim zmStr As String = String.Empty
        Dim ymStr As String = String.Empty
        Dim fmStr As String = String.Empty

        ' colMCD is a 1-based Collection, hence the loop from 1 to Count. Elements whose base
        ' family name matches none of the six category names below are skipped.
        For i As Integer = 1 To colMCD.Count '目前查找到的是提供的MCD
            Dim mcd As Element = DirectCast(colMCD(i), Element)
            Dim catname As String = RevitLib.RevitDBOClass.GetProperValue(mcd, PubModule.m_doc, m_str.GetString("baseFamlyName"))
            If catname = m_g_str.GetString("DoorInstanceName") OrElse catname = m_g_str.GetString("Doorswallin6") OrElse catname = m_g_str.GetString("Doorswallin12") OrElse catname = m_g_str.GetString("Window") OrElse catname = m_g_str.GetString("B") OrElse catname = m_g_str.GetString("DoorTypeName") Then
                Dim mcdply As Double = 0
                ' The opening's thickness is read from its type's ply parameter. A missing or
                ' non-numeric value leaves mcdply at 0, so the reveal depth computed later becomes
                ' half the full wall thickness.
                Dim mcdplyStr As String = RevitLib.RevitDBOClass.GetProperValue(mcd.Document.GetElement(mcd.GetTypeId()), mcd.Document, m_str.GetString("ply"))
                If mcdplyStr IsNot Nothing AndAlso IsNumeric(mcdplyStr) Then mcdply = CDbl(mcdplyStr)
                '开始计算与墙相关的或者为单独族的MCD
                '2010年7月6日发现窗洞不计算黄绿线代码
                If catname = m_g_str.GetString("DoorTypeName") Then
                    ' DoorTypeName elements take their host wall from FamilyInstance.Host or
                    ' Opening.Host. For any other element type, doorWall stays Nothing.
                    Dim doorWall As Wall = Nothing
                    If TypeOf mcd Is FamilyInstance Then
                        doorWall = CType(CType(mcd, FamilyInstance).Host, Wall)
                    ElseIf TypeOf mcd Is Opening Then
                        doorWall = CType(CType(mcd, Opening).Host, Wall)
                    End If
                    ' The host wall's midline is the reference both for the band test below and,
                    ' through qjmsidedis, for the curved edge term.
                    Dim doorWallMidline As CADLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(doorWall) '得到门的墙的中线.
                    Dim wallPly As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, doorWall)
                    ' Reveal depth on each face is half of the wall thickness minus the opening
                    ' thickness; for example, 240 and 100 give 70.
                    Dim qjmsidedis As Double = (wallPly - mcdply) / 2
                    ' The band around the host midline has half-width (wallPly + ply) / 2 +
                    ' DedMcmPRECISION; for example, 240, 200 and 5 give 225.
                    Dim qjx As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(doorWallMidline, (wallPly + ply) / 2 + DedMcmPRECISION) '得到找到的墙的中线上的范围
                    ' A door whose host band does not contain qjLineObj is skipped entirely,
                    ' including its curved edges.
                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, qjx) = True Then
                        ' ConstructMLCLocation yields LevelLineGraphy pieces, each a plan line
                        ' with its own upheight and downheight, so one door can contribute several
                        ' height ranges.
                        Dim locationColl As Collection = BaseGraphy.ConstructMLCLocation(PubModule.m_doc, mcd)
                        For Each locationResult As LevelLineGraphy In locationColl '门在当前的墙上或者其打开区域在当前墙上
                            '↑2016.11.09更新，实现了大漏窗以上的扇形与黄绿线的交，这样可以计算出 黄线段↓，例如img9，但是大扇形外区域的黄线不能根据该原理计算出，例如img8.
                            Dim locationObj As CADLib.GraphicsBlock = locationResult.lineGraphy
                            ' Each piece is moved against qjElem by MoveMCDEdgeToMid1 before being
                            ' intersected with qjLineObj. GetCrossPartObj keeps only the shared
                            ' part, whose length is the horizontal extent used in every term
                            ' below.
                            Dim translateResult As CADLib.GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, qjElem, locationObj) '为了更精确的求黄线长度获取的能真实代表洞边缘距离门边墙的距离↓的，用墙厚的一半减去与其对应的mcd的厚度的一半计算得到.
                            Dim SideResult As CADLib.GraphicsBlock = Nothing '获得translateResult与黄绿线qjLineObj的交.
                            SideResult = GetCrossPartObj(translateResult, qjLineObj)
                            ' Pieces with no overlap, or with zero overlap length, contribute
                            ' nothing.
                            If SideResult IsNot Nothing AndAlso SideResult.CalcLen > 0 Then   '有窗相邻黄线计算
                                SideResult.CalcLen()
                                ' This is the piece's vertical size; for example, up 2260 and down
                                ' 160 give 2100.
                                Dim mcdLenTotalHeight As Double = locationResult.upheight - locationResult.downheight
                                Dim crossFlag As Integer = 0
                                ' Everything below requires the piece's absolute height range to
                                ' overlap the wall range read at the start.
                                If BaseGraphy.IsCross(qjUpHeight, qjDownHeight, locationResult.upheight, locationResult.downheight, crossFlag) Then
                                    ' These are the piece's bottom and top relative to curEle's
                                    ' mid level; a negative value means the piece starts below it.
                                    ' For example, mid level 160 with down 1060 and up 3460 gives
                                    ' 900 and 3300.
                                    Dim downToDigheight As Integer = locationResult.downheight - (windDownHeight + windUpHeight) / 2 '大漏窗底距板下标高；板下标高 = 板标高 - 板的中点标高
                                    Dim upToDigheight As Integer = locationResult.upheight - (windDownHeight + windUpHeight) / 2  '大漏窗顶距板下标高
                                    ' Only pieces that reach above the mid level and start below
                                    ' the strip top (mid level + qjHeight) overlap the strip. The
                                    ' three cases below split on where the piece's bottom lies.
                                    If locationResult.upheight > (windDownHeight + windUpHeight) / 2 AndAlso locationResult.downheight < (qjHeight + (windDownHeight + windUpHeight) / 2) Then
                                        ' Bottom exactly at the mid level: if the piece is taller
                                        ' than qjHeight it spans the whole strip, so only its
                                        ' length is counted in mcdLen. Otherwise the area uses the
                                        ' piece's absolute downheight plus its height.
                                        If downToDigheight = 0 Then      '板下标高 -- BottomDistance(最墙面底边的距离)
                                            If downToDigheight + mcdLenTotalHeight > qjHeight Then    '大扇形最高点底向上到板下标高 - qjHeight(做法楼地面板厚)的的高度上的黄绿线
                                                mcdLen += SideResult.CalcLen
                                                '2016.02.25需求：当反误差扣减盖MCD面积计算时需把yxArea添加上，导致updataCellColorValue里的yxArea总是有值所以另需判断此处是否已更新过hsl
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else
                                                ' Partial coverage: the area term and the formula
                                                ' term (both factors divided by 1000) use the same
                                                ' length and height. The id goes into col3DCheckId
                                                ' only once, keyed by its string form.
                                                windownArea += SideResult.CalcLen * (locationResult.downheight + mcdLenTotalHeight)
                                                formula += String.Concat(CTDbl(SideResult.CalcLen / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl((locationResult.downheight + mcdLenTotalHeight) / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        ElseIf downToDigheight > 0 Then
                                            ' Bottom inside the strip: if the top passes qjHeight,
                                            ' only the part from the bottom up to qjHeight counts.
                                            ' For example, 900 + 2400 = 3300 > 3000 gives a height
                                            ' of 2100.
                                            If downToDigheight + mcdLenTotalHeight > qjHeight Then   '大扇形最高点底向上到qjHeight(做法楼地面板厚)的的高度上的黄绿线
                                                windownArea += SideResult.CalcLen * (qjHeight - downToDigheight)
                                                formula += String.Concat(CTDbl(SideResult.CalcLen / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl((qjHeight - downToDigheight) / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else    '完全包含
                                                ' The piece lies wholly within the strip, so its
                                                ' full height multiplies the length.
                                                windownArea += SideResult.CalcLen * mcdLenTotalHeight
                                                formula += String.Concat(CTDbl(SideResult.CalcLen / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(mcdLenTotalHeight / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            ' Bottom below the mid level: a top above qjHeight
                                            ' means the strip is fully crossed, and only the
                                            ' length goes to mcdLen. Otherwise the covered height
                                            ' is the top's height above the mid level.
                                            If upToDigheight > qjHeight Then
                                                mcdLen += SideResult.CalcLen
                                                '2016.02.25需求：当反误差扣减盖MCD面积计算时需把yxArea添加上，导致updataCellColorValue里的yxArea总是有值所以另需判断此处是否已更新过hsl
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else
                                                windownArea += SideResult.CalcLen * upToDigheight
                                                formula += String.Concat(CTDbl(SideResult.CalcLen / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(upToDigheight / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        '------添加获取门圆弧上的黄绿线部分代码 -检测门是否是曲面墙上的门（通风烟道类型）
                        Dim doorArcCoor As Collection = Nothing
                        ' This second pass builds the door's edge outline as curve loops, so that
                        ' its curved edges on the side face can be measured.
                        Dim doorEdgeCurveLoops As Autodesk.Revit.DB.CurveArrArray
                        ' An Opening hosted by a Wall uses its opening boundary at that wall's
                        ' width. Everything else, including an Opening whose host is not a Wall,
                        ' goes through GetAppointLineArc.
                        If TypeOf mcd Is Opening Then
                            If TypeOf doorWall Is Wall Then
                                doorArcCoor = CalcGeometry3D.GetOpeningBoundary(mcd, doorWall.Width)
                            Else
                                doorArcCoor = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, mcd, True)
                            End If
                        Else
                            doorArcCoor = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, mcd, True)
                        End If
                        ' The collected arcs are filtered against the host wall and then chained
                        ' into one closed curve. doorEdgeCurveLoops is rebuilt fresh for each
                        ' door.
                        CalcGeometry3D.FilterLineArc(doorArcCoor, doorWall)   '过滤获取到的门边弧线
                        Dim doorCloseCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(doorArcCoor)   '将弧线数据连接成一条闭合曲线
                        doorEdgeCurveLoops = New Autodesk.Revit.DB.CurveArrArray
                        ' When no arcs are found, only a curtain wall yields loops, one per
                        ' curtain cell curve loop. A cell whose loops throw is skipped silently,
                        ' so doorEdgeCurveLoops may stay empty.
                        If doorArcCoor Is Nothing OrElse doorArcCoor.Count = 0 Then
                            If TypeOf mcd Is Wall AndAlso CType(PubModule.m_doc.GetElement(mcd.GetTypeId), WallType).Kind = WallKind.Curtain Then
                                Dim cycleEdgeCurveLoops As List(Of Autodesk.Revit.DB.CurtainCell) = CType(mcd, Wall).CurtainGrid.GetCurtainCells
                                If cycleEdgeCurveLoops IsNot Nothing AndAlso cycleEdgeCurveLoops.Count > 0 Then
                                    For Each edgeCurve As CurtainCell In cycleEdgeCurveLoops
                                        Try
                                            For Each edgeLoop As CurveArray In edgeCurve.CurveLoops
                                                doorEdgeCurveLoops.Append(edgeLoop)
                                            Next
                                        Catch ex As Exception
                                        End Try
                                    Next
                                End If
                            End If
                        Else
                            ' Otherwise the closed curve becomes a single loop, and loop 0 below
                            ' is that outline.
                            If doorCloseCurve IsNot Nothing AndAlso doorCloseCurve.Count > 0 Then
                                Dim closeCurveArray As New Autodesk.Revit.DB.CurveArray
                                For Each dcurve As Autodesk.Revit.DB.Curve In doorCloseCurve
                                    closeCurveArray.Append(dcurve)
                                Next
                                doorEdgeCurveLoops.Append(closeCurveArray)
                            End If
                        End If
                        '计算与门圆弧边的相交黄绿线
                        Dim arcLineCrossDistance As Double = 0
                        Dim arcCut3DCrossGraphies As CADLib.GraphicsBlock() = Nothing
                        ' Curved edges are measured only when the current wall's location curve is
                        ' a straight Line and at least one loop exists; only the first loop is
                        ' used.
                        If TypeOf CType(qjElem.Location, LocationCurve).Curve Is Autodesk.Revit.DB.Line AndAlso Not doorEdgeCurveLoops.IsEmpty Then
                            Dim doorFramingCurves As Autodesk.Revit.DB.CurveArray = doorEdgeCurveLoops.Item(0)
                            ' This is the distance from the first curve's start point to the side
                            ' face. Copies of the loop are then moved that far both along and
                            ' against the face normal taken at UV (0.5, 0.5), so one of them can
                            ' reach the face.
                            Dim lenthFacing As Double = Me.CalcPointToFaceDistance(doorFramingCurves.Item(0).GetEndPoint(0), sideFace)
                            Dim offestFacing As Autodesk.Revit.DB.XYZ = sideFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)) * lenthFacing
                            Dim lr_offestFacing As Autodesk.Revit.DB.XYZ = offestFacing.Negate
                            Dim curveOffestTransV As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(offestFacing)
                            Dim curveOffestTrans As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(lr_offestFacing)
                            Dim doorOneFraming As Autodesk.Revit.DB.CurveArray = New Autodesk.Revit.DB.CurveArray
                            Dim doorNextFraming As Autodesk.Revit.DB.CurveArray = New Autodesk.Revit.DB.CurveArray
                            For Each doorCurve As Autodesk.Revit.DB.Curve In doorFramingCurves
                                doorOneFraming.Append(doorCurve.CreateTransformed(curveOffestTransV))
                                doorNextFraming.Append(doorCurve.CreateTransformed(curveOffestTrans))
                            Next
                            Dim CurveLineCut3DGraphy As CADLib.GraphicsBlock = Nothing
                            ' The copy whose first point now lies within PRECISION of the face is
                            ' projected into the face's 2D frame. If the forward copy misses, the
                            ' backward copy is used without a further check.
                            If Me.CalcPointToFaceDistance(doorOneFraming.Item(0).GetEndPoint(0), sideFace) < PRECISION Then 'Revit 2017 平面线弧和空间线弧相比有一定的精准度，不能精确地位于一个平面上
                                CurveLineCut3DGraphy = CalcGeometry3D.Transform3DTo2DGraphy(doorOneFraming, origin, normal, uplimit, angle, distance)
                            Else
                                CurveLineCut3DGraphy = CalcGeometry3D.Transform3DTo2DGraphy(doorNextFraming, origin, normal, uplimit, angle, distance)
                            End If
                            If CurveLineCut3DGraphy IsNot Nothing Then
                                '获取不与已处理过的曲线面上的图形
                                GraphicsMathLib.OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, CurveLineCut3DGraphy, sideFaceObj, arcCut3DCrossGraphies)
                                If arcCut3DCrossGraphies IsNot Nothing Then '与门边线弧上的曲线
                                    For Each curvegraph As CADLib.GraphicsBlock In arcCut3DCrossGraphies
                                        arcLineCrossDistance += curvegraph.CalcLen()
                                    Next
                                    If arcLineCrossDistance > 0 Then
                                        ' The curved edge term is that length times the reveal
                                        ' depth qjmsidedis, divided by 1000 twice for mcdSideArea;
                                        ' for example, 1500 and 70 give 0.105.
                                        fmStr += String.Concat(CTDbl(arcLineCrossDistance / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(qjmsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                        mcdSideArea += arcLineCrossDistance * qjmsidedis / 1000 / 1000
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    '下一行开始加入系统族（如窗洞、窗体，百叶窗）
                    Dim qjx As CADLib.GraphicsBlock = Nothing
                    ' For the other categories, qjx is the plan location graphic and windowElem is
                    ' the hosting element. FamilyInstance and Opening use their Host; elements of
                    ' any other type get no host and are skipped.
                    Dim windowElem As Element = Nothing
                    If TypeOf mcd Is FamilyInstance Then
                        qjx = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, mcd)
                        windowElem = CType(mcd, FamilyInstance).Host
                    ElseIf TypeOf mcd Is Opening Then
                        qjx = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, mcd)
                        windowElem = CType(mcd, Opening).Host
                    ElseIf TypeOf mcd Is Wall Then
                        qjx = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, mcd)
                        ' An embedded wall has no Host, so colWall is searched for the first wall
                        ' whose inserts, with all four FindInserts options on, contain its id.
                        For Each hostWall As Wall In colWall
                            For Each insertId As ElementId In CType(hostWall, HostObject).FindInserts(True, True, True, True)
                                If mcd.Id.IntegerValue = insertId.IntegerValue Then
                                    windowElem = hostWall
                                    Exit For
                                End If
                            Next
                            ' The Exit For above leaves only the inner loop; this check stops the
                            ' outer search at the first host found.
                            If windowElem IsNot Nothing Then Exit For
                        Next
                    End If
                    '得到系统族门窗洞的墙中线与平行于中线墙上线的偏移量 = (墙厚 - mcdply)/2
                    If windowElem IsNot Nothing Then
                        Dim wallMiddle As CADLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(windowElem)
                        Dim windplayt As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, windowElem)
                        ' The reveal depth comes from the host's thickness, as for doors: for
                        ' example, 200 and 80 give 60.
                        Dim windsidedis As Double = (windplayt - mcdply) / 2
                        Dim windArea As CADLib.GraphicsBlock = BaseGraphy.GetAreaObj(wallMiddle, (windplayt + ply) / 2 + DedMcmPRECISION) '得到找到的墙的中线上的范围
                        ' The host midline must be parallel to qjLineObj, qjLineObj must overlay
                        ' the widened band, and a location graphic must exist; otherwise the
                        ' element adds nothing.
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(wallMiddle, qjLineObj) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(qjLineObj, windArea) = True AndAlso qjx IsNot Nothing Then
                            ' As with the door pieces, the location graphic is moved against
                            ' qjElem before being intersected with qjLineObj.
                            Dim qjxNew As CADLib.GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, qjElem, qjx)
                            Dim SideResult As CADLib.GraphicsBlock = Nothing '获得qjxNew与黄绿线qjLineObj的交.
                            SideResult = GetCrossPartObj(qjxNew, qjLineObj)
                            If SideResult IsNot Nothing AndAlso SideResult.CalcLen > 0 Then   '有窗相邻黄线计算
                                Dim tmpMcdDHeight As Double = 0
                                Dim tmpMcdUHeight As Double = 0
                                Dim mcdLenTotalHeight As Double = 0
                                SideResult.CalcLen()
                                ' Height comes from GetMCDWH, and the real top and bottom from
                                ' GetMCDRealUDHeight. Unlike the door branch, these are one range
                                ' per element rather than per location piece.
                                MemoryProperDataClass.GetMCDWH(PubModule.m_doc, mcd, 0, mcdLenTotalHeight)  ' 获取mcd的高度.
                                Dim mcdDownToDigheight As Integer = 0
                                Dim mcdUpToDigheight As Integer = 0
                                MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, mcd, tmpMcdUHeight, tmpMcdDHeight)
                                Dim crossFlag As Double = 0
                                ' IsCross again requires overlap with the wall's absolute range.
                                ' crossFlag, as set by IsCross, then serves as the height of each
                                ' reveal side.
                                If BaseGraphy.IsCross(qjUpHeight, qjDownHeight, tmpMcdUHeight, tmpMcdDHeight, crossFlag) Then  '判断逻辑
                                    mcdDownToDigheight = tmpMcdDHeight - (windDownHeight + windUpHeight) / 2 '大漏窗底距板下标高
                                    mcdUpToDigheight = tmpMcdUHeight - (windDownHeight + windUpHeight) / 2 '大漏窗顶距板下标高
                                    ' DoorInstanceName counts two sides of height crossFlag, plus
                                    ' the length as one horizontal reveal when the opening top is
                                    ' below qjHeight. For example, length 1000, crossFlag 2100 and
                                    ' depth 70 give (1000 + 4200) * 70 / 1000000 = 0.364.
                                    If catname = m_g_str.GetString("DoorInstanceName") Then
                                        If qjHeight > mcdUpToDigheight Then
                                            qmStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                            mcdSideArea += (SideResult.CalcLen + crossFlag * 2) * windsidedis / 1000 / 1000
                                        Else
                                            qmStr += String.Concat(m_g_str.GetString("LeftBrackets2Mul"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                            mcdSideArea += crossFlag * 2 * windsidedis / 1000 / 1000
                                        End If
                                    ElseIf catname = m_g_str.GetString("Doorswallin6") Then
                                        '----------------2011.06.23---------------------------------new:
                                        If mcdDownToDigheight >= 0 Then
                                            ' A Doorswallin6 element starting at or above the mid
                                            ' level and ending below qjHeight counts both the
                                            ' length and crossFlag twice, e.g. (1000 + 2100) * 2 *
                                            ' 70 / 1000000 = 0.434.
                                            If qjHeight > mcdUpToDigheight Then
                                                zmStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("LeftBrackets2Mul"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag) * 2 * windsidedis / 1000 / 1000
                                            Else
                                                ' When the top is at or above qjHeight, it counts
                                                ' one horizontal reveal plus two sides.
                                                zmStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag * 2) * windsidedis / 1000 / 1000
                                            End If
                                        Else
                                            ' Starting below the mid level follows the
                                            ' DoorInstanceName rule: one horizontal reveal is
                                            ' counted only while the top stays below qjHeight.
                                            If qjHeight > mcdUpToDigheight Then
                                                zmStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag * 2) * windsidedis / 1000 / 1000
                                            Else
                                                zmStr += String.Concat(m_g_str.GetString("LeftBrackets2Mul"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += crossFlag * 2 * windsidedis / 1000 / 1000
                                            End If
                                        End If
                                    ElseIf catname = m_g_str.GetString("Doorswallin12") Then
                                        '----------------2011.06.23---------------------------------new:
                                        If mcdDownToDigheight >= 0 Then
                                            ' Doorswallin12 repeats the Doorswallin6 rules exactly
                                            ' but writes to ymStr.
                                            If qjHeight > mcdUpToDigheight Then
                                                ymStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("LeftBrackets2Mul"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag) * 2 * windsidedis / 1000 / 1000
                                            Else
                                                ymStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag * 2) * windsidedis / 1000 / 1000
                                            End If
                                        Else
                                            If qjHeight > mcdUpToDigheight Then
                                                ymStr += String.Concat(m_g_str.GetString("LeftBrackets2"), CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += (SideResult.CalcLen + crossFlag * 2) * windsidedis / 1000 / 1000
                                            Else
                                                ymStr += String.Concat(m_g_str.GetString("LeftBrackets2Mul"), CTDbl(crossFlag / 1000), m_g_str.GetString("RightBrackets3"), CTDbl(windsidedis / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                mcdSideArea += crossFlag * 2 * windsidedis / 1000 / 1000
                                            End If
                                        End If
                                    End If
                                    ' For all five categories, including Window and B, which add
                                    ' no side area, the strip coverage test and its three cases
                                    ' mirror the door branch, using the element's real top and
                                    ' bottom.
                                    If tmpMcdUHeight > (windDownHeight + windUpHeight) / 2 AndAlso tmpMcdDHeight < (qjHeight + (windDownHeight + windUpHeight) / 2) Then
                                        If mcdDownToDigheight = 0 Then
                                            If mcdDownToDigheight + mcdLenTotalHeight > qjHeight Then
                                                mcdLen += SideResult.CalcLen
                                                '2016.02.25需求：当反误差扣减盖MCD面积计算时需把yxArea添加上，导致updataCellColorValue里的yxArea总是有值所以另需判断此处是否已更新过hsl
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else
                                                ' This uses the same height rule as the door branch:
                                                ' the absolute bottom plus the element height.
                                                windownArea += SideResult.CalcLen * (tmpMcdDHeight + mcdLenTotalHeight)
                                                formula += String.Concat(CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl((tmpMcdDHeight + mcdLenTotalHeight) / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        ElseIf mcdDownToDigheight > 0 Then
                                            ' Bottom inside the strip: only the part up to
                                            ' qjHeight counts if the top passes it, otherwise the
                                            ' full element height counts.
                                            If mcdDownToDigheight + mcdLenTotalHeight > qjHeight Then
                                                windownArea += SideResult.CalcLen * (qjHeight - mcdDownToDigheight)
                                                formula += String.Concat(CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl((qjHeight - mcdDownToDigheight) / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else    '完全包含
                                                windownArea += SideResult.CalcLen * mcdLenTotalHeight
                                                formula += String.Concat(CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(mcdLenTotalHeight / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            ' Starting below the mid level: a full crossing adds
                                            ' only the length to mcdLen; otherwise the covered
                                            ' height is the top's height above the mid level.
                                            If mcdUpToDigheight > qjHeight Then
                                                mcdLen += SideResult.CalcLen
                                                '2016.02.25需求：当反误差扣减盖MCD面积计算时需把yxArea添加上，导致updataCellColorValue里的yxArea总是有值所以另需判断此处是否已更新过hsl
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            Else
                                                windownArea += SideResult.CalcLen * mcdUpToDigheight
                                                formula += String.Concat(CTDbl(SideResult.CalcLen() / 1000), m_g_str.GetString("SpaceMultiply"), CTDbl(mcdUpToDigheight / 1000), m_g_str.GetString("SpaceEndAddAdd"))
                                                If Not col3DCheckId.Contains(mcd.Id.IntegerValue.ToString) Then col3DCheckId.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        '添加墙两边的MCD和黄绿线形成的面积
        If formula IsNot Nothing AndAlso formula.Length > 0 Then
            ' The last character of the accumulated text is dropped before the text is wrapped in
            ' brackets. Because formula is ByRef and appended to, the wrap also covers any text
            ' the caller passed in.
            formula = String.Concat(m_g_str.GetString("LeftBrackets"), formula.Substring(0, formula.Length - 1), m_g_str.GetString("PlusSpaceRightBrackets"))
        End If
        ' Side formulas are appended in a fixed order (Doorswallin6, DoorInstanceName,
        ' Doorswallin12, then curved edges), each with its own heading and its last character
        ' trimmed.
        If zmStr.Length > 0 Then
            mcdSideFormula += String.Concat(m_g_str.GetString("MWindow"), zmStr.Substring(0, zmStr.Length - 1), m_g_str.GetString("PlusSpaceRightBrackets"))
        End If
        If qmStr.Length > 0 Then
            mcdSideFormula += String.Concat(m_g_str.GetString("MarginBorder"), qmStr.Substring(0, qmStr.Length - 1), m_g_str.GetString("PlusSpaceRightBrackets"))
        End If
        If ymStr.Length > 0 Then
            mcdSideFormula += String.Concat(m_g_str.GetString("ExternalWall"), ymStr.Substring(0, ymStr.Length - 1), m_g_str.GetString("PlusSpaceRightBrackets"))
        End If
        If fmStr.Length > 0 Then
            mcdSideFormula += String.Concat(m_g_str.GetString("WindowMark"), fmStr.Substring(0, fmStr.Length - 1), m_g_str.GetString("PlusSpaceRightBrackets"))
        End If
    End Sub
End Class
