'3D算量类
Imports Autodesk.Revit.DB
Imports CadLib
Imports RevitLib
Imports ComponentProper
Imports Graphics2DLib
Imports ElevationLib.ElevationLineClass
Imports ElevationLib
Imports DevExpress.Utils.Menu
Imports GraphicsMathLib
Imports ComponentLib
Imports CptLib
Imports GraphicsMathLib.LineProcessClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    '获取穿过图元的表格参数，需要增加开窗洞尺寸可算量范围
    Private Sub GetQQWindowParam(ByVal colCrossMCD As Collection, ByVal wallElem As Element, ByVal crossObj As GraphicsBlock, _
                                 ByVal holeCondition As Double, ByVal areaHoleCondition As Double, _
                                 ByRef windowParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' Returns without touching windowParam when there are no crossing openings, so callers get
        ' no entries rather than an error.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Exit Sub

        ' Revit stores the wall width in feet, and 304.8 converts it to millimetres. For example,
        ' a 0.7874 ft wall becomes 240 mm, and the filter below compares against half of that,
        ' 120.
        Dim wallWidth As Double = CType(wallElem, Wall).Width * 304.8
        '获取装饰线条
        Dim linedBlock As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, wallElem)

        ' The class-level decoration band limits are copied once, and every opening's vertical
        ' range is tested against them through IsCross.
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        upHeight = lineDecoUpHeight
        downHeight = lineDecoDownHeight

        Dim colCount As Integer = colCrossMCD.Count
        ' Items are read 1-based, as the VB Collection requires. Each item must be an Element, or
        ' the CType throws.
        For i As Integer = 1 To colCount
            Dim colMCDEle As Element = CType(colCrossMCD.Item(i), Element)
            Dim hostElem As Element = Nothing
            ' Only family instances (doors and windows) and Opening elements have a host read. Any
            ' other element type leaves hostElem Nothing and is ignored at the next test.
            If TypeOf colMCDEle Is FamilyInstance Then
                hostElem = CType(colMCDEle, FamilyInstance).Host
            ElseIf TypeOf colMCDEle Is [Opening] Then
                hostElem = CType(colMCDEle, [Opening]).Host
            End If

            If Not hostElem Is Nothing Then
                Dim top As Integer = 0
                Dim bot As Integer = 0
                ' Fills top and bot with the opening's height range, which IsCross compares
                ' against the decoration band.
                ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, colMCDEle, top, bot)

                Dim No As Integer = 0
                ' Only openings whose height range meets the band between downHeight and upHeight
                ' are measured.
                If IsCross(upHeight, downHeight, top, bot, No) = True Then
                    Dim doorWindowBlock As GraphicsBlock = Nothing
                    ' Openings and hosted doors or windows need different location builders, so
                    ' each produces its own plan graphic.
                    If TypeOf colMCDEle Is [Opening] Then
                        doorWindowBlock = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, colMCDEle)
                    Else
                        doorWindowBlock = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, colMCDEle)
                    End If

                    If Not doorWindowBlock Is Nothing Then

                        '判断门窗中心线到墙面的距离
                        If Not linedBlock Is Nothing Then
                            ' An opening whose graphic lies farther from the decoration line than
                            ' half the wall width is taken to sit off this wall's thickness, and
                            ' is skipped.
                            Dim ddd1 As Double = BaseGraphy.GetTowObjDist(doorWindowBlock, linedBlock)
                            If ddd1 > wallWidth / 2 Then
                                Continue For
                            End If
                        End If
                        ' The adjusted opening graphic is intersected with crossObj. Its CalcLen
                        ' is the opening width counted for this decoration line, and a zero or
                        ' missing intersection drops the opening.
                        Dim changedDoorWindowBlock As GraphicsBlock = MoveMCDEdgeToMid1(PubModule.m_doc, PubModule.m_app, wallElem, doorWindowBlock)
                        Dim interObj As GraphicsBlock = Nothing
                        interObj = LayerObjectClass.GetCrossPartObj(changedDoorWindowBlock, crossObj)

                        If Not interObj Is Nothing AndAlso interObj.CalcLen > 0 Then
                            Dim topHeight As Double = 0
                            Dim width As Double = 0
                            Dim height As Double = 0
                            Dim typeStr As String = String.Empty
                            width = interObj.CalcLen
                            Dim offsetHeight As Double = 0

                            ' offsetHeight and height come from GetMCDWH and feed both the area
                            ' thresholds below and the stored height.
                            ElevationLib.MemoryProperDataClass.GetMCDWH(PubModule.m_doc, colMCDEle, offsetHeight, height)
                            '得到门窗离地高度
                            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, colMCDEle, 0, topHeight)

                            Dim targetElem As Element = colMCDEle
                            ' The ocDonghua classification decides handling. Elements classed
                            ' ocZhongjian are left to CalcTJXQQMLCArea and skipped here. Every
                            ' other class is recorded with its class name as typeStr.
                            Dim compName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(colMCDEle, PubModule.m_doc, DBStringConver.ocDonghua)
                            If compName <> DBStringConver.ocZhongjian Then
                                typeStr = compName
                                ' Both values are rounded by CInt before multiplying. For example,
                                ' 1200 and 1500 give 1,800,000, so the opening is skipped when
                                ' areaHoleCondition is 2,000,000 or more.
                                If (CInt(offsetHeight) * CInt(height)) <= areaHoleCondition Then
                                    Continue For
                                End If
                                ' Unclassified openings and ocDiban openings must also pass the
                                ' second threshold, holeCondition. Both limits are inclusive, so
                                ' an equal product is skipped.
                                If compName = "" OrElse compName = DBStringConver.ocDiban Then
                                    If (CInt(offsetHeight) * CInt(height)) <= holeCondition Then
                                        Continue For
                                    End If
                                End If
                            Else
                                Continue For
                            End If

                            Dim holeShowTimes As Integer = 0
                            ' The BAC parameter is read from the element's type, not the instance.
                            ' A missing or non-numeric value leaves holeShowTimes at 0.
                            Dim holeTimes As String = RevitDBOClass.GetProperValue(colMCDEle.Document.GetElement(colMCDEle.GetTypeId), colMCDEle.Document, BAC)
                            If Not holeTimes Is Nothing AndAlso IsNumeric(holeTimes) = True Then
                                holeShowTimes = CInt(holeTimes)
                            End If

                            ' Each qualifying opening appends exactly five entries in this fixed
                            ' order, so the opening's data fills five consecutive slots of
                            ' windowParam.
                            windowParam.Add(topHeight, , , )
                            windowParam.Add(width, , , )
                            windowParam.Add(height, , , )
                            windowParam.Add(typeStr, , , )
                            windowParam.Add(holeShowTimes, , , )

                            ' The string id is the collection key. Checking Contains first avoids
                            ' the ArgumentException that Collection.Add raises on a duplicate key
                            ' when the same element is met again.
                            If Not QM3DCheckIdClass.colMCD.Contains(targetElem.Id.IntegerValue.ToString) Then
                                QM3DCheckIdClass.colMCD.Add(targetElem.Id.IntegerValue, targetElem.Id.IntegerValue.ToString, , )
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sums the face area of tjxQQ covered by openings classed ocZhongjian and returns that area.
    ''' It also adds side (reveal) area into mlcSideArea and extends both formula strings.
    ''' mlcAreaFormula is rebuilt on each call, but mlcSideArea and mlcSideAreaFormula accumulate
    ''' across calls.
    ''' </summary>
    Private Function CalcTJXQQMLCArea(ByVal colCrossMCD As Collection, _
                                           ByVal tjxQQ As Element, ByVal wallElem As Element, ByRef mlcAreaFormula As String, ByRef mlcSideArea As Double, ByRef mlcSideAreaFormula As String, _
                                     ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        mlcAreaFormula = ""
        '返回值需要计入的MCD的面积
        Dim retVal As Double = 0

        ' Both early returns give 0 and leave mlcSideArea and mlcSideAreaFormula exactly as the
        ' caller passed them.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0

        upHeight = lineDecoUpHeight
        downHeight = lineDecoDownHeight

        ' The wall width in millimetres later gives the reveal depth on each side of an opening.
        Dim wallWidth As Double = CType(wallElem, Wall).Width * 304.8
        ' The ocDonghua property of tjxQQ is read through CurEle's document. An ocQiangmian value
        ' returns 0 before any geometry work.
        Dim fromStr As String = RevitDBOClass.GetProperValue(tjxQQ, CurEle.Document, DBStringConver.ocDonghua)
        If fromStr = DBStringConver.ocQiangmian Then
            '强面的通头洞算量算在梁下底面上
            Return 0
        Else
            ' Existing side terms get a separator before new terms are added. If no term follows,
            ' the trim at the end removes it again.
            If mlcSideAreaFormula.Length > 0 Then mlcSideAreaFormula = mlcSideAreaFormula & DBStringConver.ocjiafa
            ' The side face of tjxQQ is the reference surface, and all overlap areas are measured
            ' on it.
            Dim calcFace As Face = CalcGeometry3D.GetWallSideFace(tjxQQ)

            Dim p1 As Line = Nothing, p2 As Line = Nothing
            Dim dist1 As Double = 0, dist2 As Double = 0
            Dim fixDirStr As String = "x"

            ' The face builds a local 2D frame, made of p1, p2, the two distances and the fixed
            ' axis. The face and every opening outline are projected with the same frame so their
            ' 2D graphics can be overlaid. Note the distances come back in the order dist2, dist1.
            CalcGeometry3D.GetRelativeCoordinate(calcFace, p1, p2, dist2, dist1, fixDirStr)
            Dim faceBlock As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(calcFace, p1, p2, fixDirStr, dist1, dist2)

            Dim colCount As Integer = colCrossMCD.Count
            For i As Integer = 1 To colCount
                Dim colMCDEle As Element = CType(colCrossMCD.Item(i), Element)
                Dim hostElem As Element = Nothing
                If TypeOf colMCDEle Is FamilyInstance Then
                    hostElem = CType(colMCDEle, FamilyInstance).Host
                ElseIf TypeOf colMCDEle Is [Opening] Then
                    hostElem = CType(colMCDEle, [Opening]).Host
                End If

                ' Walls are accepted here even without a host, so curtain walls crossing the face
                ' can be measured through their cells.
                If Not hostElem Is Nothing OrElse TypeOf colMCDEle Is Wall Then
                    ' Elements not classed ocZhongjian are skipped, which is the reverse of the
                    ' filter in GetQQWindowParam. As a result, each opening is handled by only one
                    ' of the two methods.
                    If ElevationLib.MemoryProperDataClass.GetComponentClassName(colMCDEle, PubModule.m_doc, DBStringConver.ocDonghua) <> DBStringConver.ocZhongjian Then
                        Continue For
                    End If
                    Dim top As Integer = 0
                    Dim bot As Integer = 0
                    ' The outputs are named bot, top here and are passed to IsCross in that order.
                    ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, colMCDEle, bot, top)

                    Dim Mo As Integer = 0
                    If IsCross(upHeight, downHeight, bot, top, Mo) = True Then

                        '获取门窗的穿墙线段
                        If TypeOf colMCDEle Is Wall Then
                            Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, colMCDEle)
                        ElseIf TypeOf colMCDEle Is [Opening] Then
                            BaseGraphy.ConstructHoleLocation(PubModule.m_doc, colMCDEle)
                        Else
                            BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, colMCDEle)
                        End If

                        ' For an Opening in a real wall, its boundary is built using the wall
                        ' width in feet. All other cases take the element's own line and arc
                        ' geometry.
                        Dim colLineArc As Collection = Nothing
                        If TypeOf colMCDEle Is [Opening] Then
                            If TypeOf wallElem Is Wall Then
                                colLineArc = CalcGeometry3D.GetOpeningBoundary(colMCDEle, CType(wallElem, Wall).Width)
                            Else
                                colLineArc = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, colMCDEle, True)
                            End If
                        Else
                            colLineArc = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, colMCDEle, True)
                        End If

                        ' The boundary is filtered in place against the host wall before it is
                        ' closed into loops.
                        CalcGeometry3D.FilterLineArc(colLineArc, wallElem)

                        Dim lineArcCurveArr As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(colLineArc)

                        Dim curveArrArr As New CurveArrArray
                        ' When no boundary lines remain and the element is a curtain wall, each
                        ' curtain cell's curve loops become separate outlines. A cell that throws
                        ' while its loops are read is skipped silently, keeping any loops already
                        ' appended.
                        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
                            '获取幕墙的外轮廓线
                            If TypeOf colMCDEle Is Wall AndAlso CType(PubModule.m_doc.GetElement(colMCDEle.GetTypeId), WallType).Kind = WallKind.Curtain Then
                                Dim colCurtainCells As List(Of CurtainCell) = CType(colMCDEle, Wall).CurtainGrid.GetCurtainCells
                                If Not colCurtainCells Is Nothing AndAlso colCurtainCells.Count > 0 Then
                                    For Each curtaiCell As CurtainCell In colCurtainCells
                                        Try
                                            For Each curveLoop As CurveArray In curtaiCell.CurveLoops
                                                curveArrArr.Append(curveLoop)
                                            Next
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                            End If
                        Else
                            ' Otherwise the closed curve list forms a single outline loop.
                            If Not lineArcCurveArr Is Nothing AndAlso lineArcCurveArr.Count > 0 Then
                                Dim curveArr As New CurveArray
                                For Each mCurve As Curve In lineArcCurveArr
                                    curveArr.Append(mCurve)
                                Next
                                curveArrArr.Append(curveArr)
                            End If
                        End If
                        Dim holeDepth As Double = 0
                        ' The type's BAC value is read as a hole depth here. The reveal width on
                        ' each side is half of what the wall thickness leaves after that depth.
                        ' For example, (240 − 100) / 2 = 70 mm, and a missing value gives 120 mm.
                        Dim holeDepthStr As String = RevitDBOClass.GetProperValue(colMCDEle.Document.GetElement(colMCDEle.GetTypeId), colMCDEle.Document, BAC)
                        If Not holeDepthStr Is Nothing AndAlso IsNumeric(holeDepthStr) = True Then
                            holeDepth = CDbl(holeDepthStr)
                        End If
                        Dim doorSideWidth As Double = (wallWidth - holeDepth) / 2

                        ' These totals are declared inside the loop, so they restart for each
                        ' element and each element adds at most one term to each formula.
                        Dim interArea As Double = 0
                        Dim interSideWidth As Double = 0
                        Dim overGraphyArr() As GraphicsBlock = Nothing

                        Dim overSideGraphyArr() As GraphicsBlock = Nothing

                        ' A straight tjxQQ lies in one plane, so its first outline loop can be
                        ' shifted onto the face. A curved one is projected without the shift, in
                        ' the Else branch.
                        If TypeOf CType(tjxQQ.Location, LocationCurve).Curve Is Line Then
                            '首先获取洞与图元的顶边，得到顶边垂直于面的距离
                            If curveArrArr.IsEmpty Then Continue For
                            Dim topCurveArr As CurveArray = curveArrArr.Item(0)
                            ' The outline runs parallel to the face at some distance. The normal
                            ' at the face's parametric centre is scaled by that distance to give
                            ' the offset vector.
                            Dim disTopFace As Double = CalcPointToFaceDistance(topCurveArr.Item(0).GetEndPoint(0), calcFace)
                            Dim trueNormal As XYZ = calcFace.ComputeNormal(New UV(0.5, 0.5)) * disTopFace

                            ' The sign that brings the loop onto the face is not known in advance,
                            ' so both the positive and the negative translation are built.
                            Dim negVec As XYZ = trueNormal.Negate
                            Dim transTopBoundary As Transform = Transform.CreateTranslation(trueNormal)
                            Dim transTopBoundary1 As Transform = Transform.CreateTranslation(negVec)

                            Dim changedLineArcCurves1 As New CurveArray
                            Dim changedLineArcCurves2 As New CurveArray
                            For Each mCurve As Curve In topCurveArr
                                changedLineArcCurves1.Append(mCurve.CreateTransformed(transTopBoundary))
                                changedLineArcCurves2.Append(mCurve.CreateTransformed(transTopBoundary1))
                            Next
                            Dim MovedCurveCollGraphy As GraphicsBlock = Nothing
                            ' The shifted copy whose first point lies within PRECISION of the face
                            ' is projected. If the positive shift misses, the negative copy is
                            ' used.
                            If CalcPointToFaceDistance(CType(changedLineArcCurves1.Item(0), Curve).GetEndPoint(0), calcFace) < PRECISION Then
                                MovedCurveCollGraphy = CalcGeometry3D.Transform3DTo2DGraphy(changedLineArcCurves1, p1, p2, fixDirStr, dist1, dist2)
                            Else
                                MovedCurveCollGraphy = CalcGeometry3D.Transform3DTo2DGraphy(changedLineArcCurves2, p1, p2, fixDirStr, dist1, dist2)
                            End If

                            If Not MovedCurveCollGraphy Is Nothing Then


                                ' The overlap pieces between the face and the shifted opening
                                ' outline are summed into the area covered on this face.
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, faceBlock, MovedCurveCollGraphy, overGraphyArr)
                                If Not overGraphyArr Is Nothing Then
                                    For Each mBlock As GraphicsBlock In overGraphyArr
                                        interArea = interArea + mBlock.CalcArea
                                    Next

                                    If interArea > 0 Then
                                        ' Each formula term is the area divided by 1000 twice,
                                        ' followed by ocjiafa. For example, 1,500,000 gives "1.5",
                                        ' while retVal keeps the undivided 1,500,000.
                                        mlcAreaFormula = mlcAreaFormula & CTDbl((interArea / 1000) / 1000) & DBStringConver.ocjiafa
                                        retVal = retVal + interArea
                                        '计算完的算量在可视图中画出来

                                        If Not QM3DCheckIdClass.colMCD.Contains(colMCDEle.Id.IntegerValue.ToString) Then
                                            QM3DCheckIdClass.colMCD.Add(colMCDEle.Id.IntegerValue, colMCDEle.Id.IntegerValue.ToString, , )
                                        End If
                                    End If

                                    ' The length of the outline edges that GetNotOverObj1Line
                                    ' returns against the face becomes the reveal length. This
                                    ' step runs only when the overlap call returned pieces.
                                    OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, MovedCurveCollGraphy, faceBlock, overSideGraphyArr)
                                    If Not overSideGraphyArr Is Nothing Then
                                        For Each mBlock As GraphicsBlock In overSideGraphyArr
                                            interSideWidth = interSideWidth + mBlock.CalcLen
                                        Next
                                        If interSideWidth > 0 Then
                                            ' Side area is reveal length times reveal width. For
                                            ' example, 3000 × 70 adds 210,000 to mlcSideArea and
                                            ' the term "3" ocXing "0.07".
                                            mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(interSideWidth / 1000) & DBStringConver.ocXing & CTDbl(doorSideWidth / 1000) & DBStringConver.ocjiafa
                                            mlcSideArea = mlcSideArea + interSideWidth * doorSideWidth

                                            Dim targetElemId As Integer = colMCDEle.Id.IntegerValue
                                            '计算完的算量在可视图中画出来
                                            If Not QM3DCheckIdClass.colMCD.Contains(colMCDEle.Id.IntegerValue.ToString) Then
                                                QM3DCheckIdClass.colMCD.Add(colMCDEle.Id.IntegerValue, colMCDEle.Id.IntegerValue.ToString, , )
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        Else
                            ' For a curved face, every outline loop is projected directly. Overlap
                            ' areas and edge lengths are summed over all loops before one term per
                            ' element is written.
                            Dim colLineArcCurveBlocks As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(curveArrArr, p1, p2, fixDirStr, dist1, dist2)
                            If Not colLineArcCurveBlocks Is Nothing AndAlso colLineArcCurveBlocks.Count <> 0 Then

                                For Each mBlock As GraphicsBlock In colLineArcCurveBlocks

                                    If Not mBlock Is Nothing Then
                                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, faceBlock, mBlock, overGraphyArr)
                                        If Not overGraphyArr Is Nothing Then
                                            For Each mBlock1 As GraphicsBlock In overGraphyArr
                                                interArea = interArea + mBlock1.CalcArea
                                            Next

                                            OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, mBlock, faceBlock, overSideGraphyArr)
                                            If Not overSideGraphyArr Is Nothing Then
                                                For Each mBlock1 As GraphicsBlock In overSideGraphyArr
                                                    interSideWidth = interSideWidth + mBlock1.CalcLen
                                                Next

                                            End If
                                        End If
                                    End If
                                Next

                                '针对最后求出的每个area求面积

                                If interArea > 0 Then
                                    mlcAreaFormula = mlcAreaFormula & CTDbl((interArea / 1000) / 1000) & DBStringConver.ocjiafa
                                    retVal = retVal + interArea
                                    '计算完的算量在可视图中画出来

                                    If Not QM3DCheckIdClass.colMCD.Contains(colMCDEle.Id.IntegerValue.ToString) Then
                                        QM3DCheckIdClass.colMCD.Add(colMCDEle.Id.IntegerValue, colMCDEle.Id.IntegerValue.ToString, , )
                                    End If
                                End If

                                If interSideWidth > 0 Then
                                    mlcSideAreaFormula = mlcSideAreaFormula & CTDbl(interSideWidth / 1000) & DBStringConver.ocXing & CTDbl(doorSideWidth / 1000) & DBStringConver.ocjiafa
                                    mlcSideArea = mlcSideArea + interSideWidth * doorSideWidth

                                    Dim targetElemId As Integer = colMCDEle.Id.IntegerValue
                                    '计算完的算量在可视图中画出来
                                    If Not QM3DCheckIdClass.colMCD.Contains(colMCDEle.Id.IntegerValue.ToString) Then
                                        QM3DCheckIdClass.colMCD.Add(colMCDEle.Id.IntegerValue, colMCDEle.Id.IntegerValue.ToString, , )
                                    End If
                                End If

                            End If
                        End If
                    End If

                End If

            Next

            ' The last character is removed so the formula does not end with the separator
            ' appended after each term.
            If mlcAreaFormula.Length > 0 Then
                mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
            Else
                mlcAreaFormula = String.Empty
            End If

            ' The side formula is trimmed the same way. That covers the separator added on entry
            ' when this call contributed no side term.
            If mlcSideAreaFormula.Length > 0 Then
                mlcSideAreaFormula = mlcSideAreaFormula.Substring(0, mlcSideAreaFormula.Length - 1)
            Else
                mlcSideAreaFormula = String.Empty
            End If

            ' The returned area is in the raw 2D drawing units, before the division by a million
            ' applied to the formula text.
            Return retVal

        End If

    End Function
    ''' <summary>
    ''' Replaces the caller's collection with a new one. It holds each element of colQQ whose line
    ''' graphic overlaps CurGraphy, in colQQ order. If none overlap, the collection is empty rather
    ''' than Nothing.
    ''' </summary>
    Private Sub GetSubQQ(ByRef colCrossQQ As Collection)
        colCrossQQ = New Collection
        For Each mEle As Element In Me.colQQ
            Dim eleGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, mEle)
            Dim wallGraphy As GraphicsBlock = CurGraphy
            If OverlayClass.IsOverLineGraphy(eleGraphy, wallGraphy) = True Then
                colCrossQQ.Add(mEle)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the colTJX counterpart of GetSubQQ with the same CurGraphy overlap test. The caller
    ''' always receives a new collection, never Nothing.
    ''' </summary>
    Private Sub GetSubTJX(ByRef colCrossTJX As Collection)
        colCrossTJX = New Collection
        For Each mEle As Element In Me.colTJX
            Dim eleGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, mEle)
            Dim wallGraphy As GraphicsBlock = CurGraphy
            If OverlayClass.IsOverLineGraphy(eleGraphy, wallGraphy) = True Then
                colCrossTJX.Add(mEle)
            End If
        Next

    End Sub

End Class
