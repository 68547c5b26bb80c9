' Measures how much of a wall-side decoration face is covered by the doors, windows, openings and
' walls that cross it, in two overloads of CalcTJXQQMLCArea. Both overloads project the
' decoration's side face into a 2D frame once and keep that frame. Each crossing element that
' passes the host, category and height filters has its outline projected into the same frame, and
' the overlap with the face is summed. Each element's overlap area is appended as a square-metre
' term to a "+"-joined formula string, and each counted element id is recorded in
' QM3DCheckIdClass.colMCD. The second overload also totals side strips, each a side length times
' half of the wall width less a type offset, and keeps a running side length per element id.
Imports System.Data.SQLite
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CommonLib
Imports ComponentLib
Imports EWDrawConversionLib
Imports Func
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports Graphics2DLib
Imports ComponentProper
Imports CptLib
Imports Autodesk.Revit.UI.Selection
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    '增加  墙装修幅面分别跟踪  计算竖向踢脚线时与墙交接处所占墙及踢脚线所占面积
    Private Function CalcTJXQQMLCArea(ByVal colCrossMCD As Collection, ByVal tjxQQ As Element, ByVal wall As Element, ByRef mlcAreaFormula As String, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' The formula is cleared before the empty-input check, so the early return of 0 hands back
        ' an empty formula.
        mlcAreaFormula = ""
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        Dim mlcTotalArea = 0.0#
        Dim up, down As Integer
        ' CInt rounds to the nearest integer with ties to even, so a height of 150.5 becomes 150
        ' before it is compared with each element's heights.
        up = CInt(lineDecoUpHeight)
        down = CInt(lineDecoDownHeight)
        Dim fcWall = CalcGeometry3D.GetWallSideFace(tjxQQ)
        Dim edgeStart As Line = Nothing
        Dim edgeEnd As Line = Nothing
        Dim area As Double = 0
        Dim length As Double = 0
        Dim Xdir As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        CalcGeometry3D.GetRelativeCoordinate(fcWall, edgeStart, edgeEnd, length, area, Xdir)
        Dim gFace As CADLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(fcWall, edgeStart, edgeEnd, Xdir, area, length)
        Dim mcdFaceCount As Integer = colCrossMCD.Count
        Dim mcdSingle As Element, mcdHost As Element
        ' VB Collection indexing starts at 1, so the loop runs from 1 to Count inclusive.
        For j = 1 To mcdFaceCount
            mcdSingle = colCrossMCD(j)
            mcdHost = Nothing
            If TypeOf mcdSingle Is FamilyInstance Then
                mcdHost = DirectCast(mcdSingle, FamilyInstance).Host
            ElseIf TypeOf mcdSingle Is Opening Then
                mcdHost = DirectCast(mcdSingle, Opening).Host
            End If
            ' Walls are kept with or without a host, but any other element needs a host. An
            ' unhosted family instance, or an element that is neither a FamilyInstance nor an
            ' Opening, is skipped.
            If mcdHost Is Nothing AndAlso TypeOf mcdSingle IsNot Wall Then Continue For
            Dim strTjxComponent As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(mcdSingle, m_doc, "ModelCategory")
            ' Only elements whose ModelCategory class name is exactly "内墙面" go on to be measured.
            If strTjxComponent <> "内墙面" Then Continue For
            Dim uprealHeight As Integer = 0, downrealHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdSingle, uprealHeight, downrealHeight)
            Dim interFaceHeight As Integer = 0
            ' The element is kept only when BaseGraphy.IsCross reports that its real upper and
            ' lower heights cross the decoration's up/down band.
            If Not BaseGraphy.IsCross(up, down, uprealHeight, downrealHeight, interFaceHeight) Then
                Continue For
            End If
            ' Each element kind goes through its own location builder before its boundary curves
            ' are read: walls, openings, and everything else (hosted family instances).
            If TypeOf mcdSingle Is Wall Then
                Graphics2D.GetLocationGraphy(m_doc, m_app, mcdSingle)
            ElseIf TypeOf mcdSingle Is Opening Then
                BaseGraphy.ConstructHoleLocation(m_doc, mcdSingle)
            Else
                BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdSingle)
            End If
            Dim drawLines As Collection = Nothing
            If TypeOf mcdSingle Is Opening Then
                '对于墙洞的特殊处理
                If TypeOf wall Is Wall Then
                    ' For an opening in a Wall, the boundary is built from the opening together
                    ' with the wall's width, not from the generic line/arc extraction.
                    drawLines = CalcGeometry3D.GetOpeningBoundary(mcdSingle, DirectCast(wall, Wall).Width)
                Else
                    drawLines = CalcGeometry3D.GetAppointLineArc(m_app, mcdSingle, True)
                End If
            Else
                drawLines = CalcGeometry3D.GetAppointLineArc(m_app, mcdSingle, True)
            End If
            ' The curves are first filtered against the wall. Closed curves are then taken from
            ' what remains. Both results decide which outline source is used below.
            CalcGeometry3D.FilterLineArc(drawLines, wall)
            Dim drawCloseCurves As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(drawLines)
            Dim outline As New CurveArrArray
            If drawLines Is Nothing OrElse drawLines.Count = 0 Then
                ' A curtain wall often yields no line or arc boundary after filtering. In that
                ' case each curtain cell's curve loops become separate loops of the outline.
                If TypeOf mcdSingle Is Wall AndAlso DirectCast(m_doc.GetElement(mcdSingle.GetTypeId), WallType).Kind = WallKind.Curtain Then
                    Dim cWallGrid = DirectCast(mcdSingle, Wall).CurtainGrid
                    Dim lstCurtainCell As List(Of CurtainCell) = cWallGrid.GetCurtainCells
                    If lstCurtainCell IsNot Nothing AndAlso lstCurtainCell.Count > 0 Then
                        For Each sCurtainCell In lstCurtainCell
                            ' A failure while reading one cell's loops is swallowed, so that cell
                            ' adds nothing and the remaining cells are still read.
                            Try
                                For Each sCurvLoop As CurveArray In sCurtainCell.CurveLoops
                                    outline.Append(sCurvLoop)
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            ElseIf drawCloseCurves IsNot Nothing AndAlso drawCloseCurves.Count > 0 Then
                ' All the closed curves are packed into one CurveArray, so this case gives an
                ' outline with a single loop.
                Dim curveArr As New CurveArray
                For Each curv In drawCloseCurves
                    curveArr.Append(curv)
                Next
                outline.Append(curveArr)
            End If
            Dim areaQQ As Double = 0
            Dim gFaceQQ() As GraphicsBlock = Nothing
            ' On a straight wall every loop is used, with only the first point of its
            ' first curve. The loop is shifted by its distance from the face in both normal
            ' directions, because the side it lies on is not known.
            If TypeOf DirectCast(tjxQQ.Location, LocationCurve).Curve Is Line Then
                For Each qqlst As CurveArray In outline
                Dim dis = CalcPointToFaceDistance(DirectCast(qqlst.Item(0), Curve).GetEndPoint(0), fcWall)
                ' The normal is sampled at the middle of the face's UV range (0.5, 0.5). On a
                ' planar face it is the same everywhere.
                Dim lineQQVector = fcWall.ComputeNormal(New UV(0.5, 0.5)) * dis
                Dim lineQQVectorNegate = lineQQVector.Negate
                Dim QQTrans = Transform.CreateTranslation(lineQQVector)
                Dim QQNegateTrans = Transform.CreateTranslation(lineQQVectorNegate)
                Dim curveArr = New CurveArray
                Dim curveArrNegate = New CurveArray
                For Each curv As Curve In qqlst
                    curveArr.Append(curv.CreateTransformed(QQTrans))
                    curveArrNegate.Append(curv.CreateTransformed(QQNegateTrans))
                Next
                Dim FqqTrans As GraphicsBlock = Nothing
                ' Worked case: if the loop's first point sits at distance d on the side the normal
                ' points to, the +normal copy lands at 2d and fails the test, so the negated copy,
                ' which sits on the face, is used. If it sits on the other side, the +normal copy
                ' lands on the face.
                Dim linePoint = DirectCast(curveArr.Item(0), Curve).GetEndPoint(0)
                Dim linePointDis = CalcPointToFaceDistance(linePoint, fcWall)
                If linePointDis < PRECISION Then
                    FqqTrans = CalcGeometry3D.Transform3DTo2DGraphy(curveArr, edgeStart, edgeEnd, Xdir, area, length)
                Else
                    FqqTrans = CalcGeometry3D.Transform3DTo2DGraphy(curveArrNegate, edgeStart, edgeEnd, Xdir, area, length)
                End If
                If FqqTrans IsNot Nothing Then
                    ' The overlap of the face with this loop is returned in gFaceQQ, and its
                    ' pieces are summed with CalcArea into the element's areaQQ, across all loops.
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gFace, FqqTrans, gFaceQQ)
                    If gFaceQQ IsNot Nothing Then
                        For Each subGraphyBlock In gFaceQQ
                            areaQQ += subGraphyBlock.CalcArea
                        Next '段的循环
                    End If
                End If
                Next '环的循环
            Else
                ' On a curved decoration the whole outline is projected in one call, which gives
                ' one 2D shape per loop. Each shape is overlaid on the face separately.
                Dim lstFqq = CalcGeometry3D.Transform3DTo2DGraphy(outline, edgeStart, edgeEnd, Xdir, area, length)
                ' If the projection yields nothing, the element is skipped without a formula term
                ' or a recorded id.
                If lstFqq Is Nothing OrElse lstFqq.Count = 0 Then Continue For

                For Each subFqq In lstFqq
                    If subFqq Is Nothing Then Continue For
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gFace, subFqq, gFaceQQ)
                    If gFaceQQ IsNot Nothing Then
                        For Each subGraphyBlock In gFaceQQ
                            areaQQ += subGraphyBlock.CalcArea
                        Next '段的循环
                    End If
                Next '环的循环

            End If
            ' An element with no positive overlap adds no formula term and is not recorded as
            ' checked.
            If areaQQ <= 0 Then Continue For
            ' Areas here are in square millimetres, so the term divides by 1000 twice. For
            ' example, 2,500,000 mm² becomes 2.5 m² before it is passed to CTDbl.
            mlcAreaFormula &= CTDbl(areaQQ / 1000 / 1000) & "+"
            mlcTotalArea += areaQQ
            ' Collection.Add throws on a duplicate key, so the id string is checked first. An
            ' element counted by more than one call is recorded once.
            If Not QM3DCheckIdClass.colMCD.Contains(mcdSingle.Id.IntegerValue.ToString) Then
                QM3DCheckIdClass.colMCD.Add(mcdSingle.Id.IntegerValue, mcdSingle.Id.IntegerValue.ToString)
            End If
        Next '门窗幕墙楼板洞墙扣减循环
        ' Every term ends with "+", so the last character is dropped. For example, "1.2+0.8+"
        ' becomes "1.2+0.8".
        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If
        Return mlcTotalArea
    End Function

    '增加  墙装修幅面分别跟踪  布局瓷砖时与墙交接处所占墙及瓷砖所占面积
    Private Function CalcTJXQQMLCArea(ByVal colCrossMCD As Collection, ByVal tjxQQ As Element, ByVal wall As Element, ByRef mlcAreaFormula As String, ByRef mlcSideArea As Double, ByRef mlcSideAreaFormula As String, ByRef dicMCDSideSubLen As Dictionary(Of Integer, Double), ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' Only mlcAreaFormula is cleared here. mlcSideArea, mlcSideAreaFormula and
        ' dicMCDSideSubLen are only added to, so the caller must initialise them and may carry
        ' totals across calls.
        mlcAreaFormula = ""
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        Dim mlcTotalArea = 0.0#
        Dim up, down As Integer
        up = CInt(lineDecoUpHeight)
        down = CInt(lineDecoDownHeight)
        ' wall must be a Wall here or the DirectCast throws. Its width in feet is converted to
        ' millimetres, so 0.5 ft gives 152.4.
        Dim sideLength = (DirectCast(wall, Wall).Width * 304.8)
        Dim fcWall = CalcGeometry3D.GetWallSideFace(tjxQQ)
        Dim edgeStart As Line = Nothing
        Dim edgeEnd As Line = Nothing
        Dim area As Double = 0
        Dim length As Double = 0
        Dim Xdir As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        CalcGeometry3D.GetRelativeCoordinate(fcWall, edgeStart, edgeEnd, length, area, Xdir)
        Dim gFace As CADLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(fcWall, edgeStart, edgeEnd, Xdir, area, length)
        Dim mcdFaceCount As Integer = colCrossMCD.Count
        Dim mcdSingle As Element, mcdHost As Element
        For j = 1 To mcdFaceCount
            mcdSingle = colCrossMCD(j)
            mcdHost = Nothing
            If TypeOf mcdSingle Is FamilyInstance Then
                mcdHost = DirectCast(mcdSingle, FamilyInstance).Host
            ElseIf TypeOf mcdSingle Is Opening Then
                mcdHost = DirectCast(mcdSingle, Opening).Host
            End If
            If mcdHost Is Nothing AndAlso TypeOf mcdSingle IsNot Wall Then Continue For
            Dim strTjxComponent As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(mcdSingle, m_doc, "ModelCategory")
            If strTjxComponent <> "内墙面" Then Continue For
            Dim uprealHeight As Integer = 0, downrealHeight As Integer = 0
            ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdSingle, uprealHeight, downrealHeight)
            Dim interFaceHeight As Integer = 0
            If Not BaseGraphy.IsCross(up, down, uprealHeight, downrealHeight, interFaceHeight) Then
                Continue For
            End If
            If TypeOf mcdSingle Is Wall Then
                Graphics2D.GetLocationGraphy(m_doc, m_app, mcdSingle)
            ElseIf TypeOf mcdSingle Is Opening Then
                BaseGraphy.ConstructHoleLocation(m_doc, mcdSingle)
            Else
                BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdSingle)
            End If
            Dim drawLines As Collection = Nothing
            If TypeOf mcdSingle Is Opening Then
                '对于墙洞的特殊处理
                If TypeOf wall Is Wall Then
                    drawLines = CalcGeometry3D.GetOpeningBoundary(mcdSingle, DirectCast(wall, Wall).Width)
                Else
                    drawLines = CalcGeometry3D.GetAppointLineArc(m_app, mcdSingle, True)
                End If
            Else
                drawLines = CalcGeometry3D.GetAppointLineArc(m_app, mcdSingle, True)
            End If
            CalcGeometry3D.FilterLineArc(drawLines, wall)
            Dim drawCloseCurves As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(drawLines)
            Dim outline As New CurveArrArray
            If drawLines Is Nothing OrElse drawLines.Count = 0 Then
                If TypeOf mcdSingle Is Wall AndAlso DirectCast(m_doc.GetElement(mcdSingle.GetTypeId), WallType).Kind = WallKind.Curtain Then
                    Dim cWallGrid = DirectCast(mcdSingle, Wall).CurtainGrid
                    Dim lstCurtainCell As List(Of CurtainCell) = cWallGrid.GetCurtainCells
                    If lstCurtainCell IsNot Nothing AndAlso lstCurtainCell.Count > 0 Then
                        For Each sCurtainCell In lstCurtainCell
                            Try
                                For Each sCurvLoop As CurveArray In sCurtainCell.CurveLoops
                                    outline.Append(sCurvLoop)
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            ElseIf drawCloseCurves IsNot Nothing AndAlso drawCloseCurves.Count > 0 Then
                Dim curveArr As New CurveArray
                For Each curv In drawCloseCurves
                    curveArr.Append(curv)
                Next
                outline.Append(curveArr)
            End If
            Dim areaQQ As Double = 0
            Dim gFaceQQ() As GraphicsBlock = Nothing
            ' The offset is read as a parameter of the element's type. A missing or non-numeric
            ' value leaves it at 0.
            Dim offStr As String = RevitLib.RevitDBOClass.GetProperValue(mcdSingle.Document.GetElement(mcdSingle.GetTypeId), mcdSingle.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6736))
            Dim offsetValue As Double = 0
            If offStr IsNot Nothing AndAlso IsNumeric(offStr) Then
                offsetValue = CDbl(offStr)
            End If
            ' Worked case: with a 200 mm wall and a 50 mm offset, each side strip is (200 − 50) /
            ' 2 = 75 mm deep.
            Dim mcdsideLengthHalf As Double = (sideLength - offsetValue) / 2
            Dim areaSide As Double = 0
            Dim lenSide As Double = 0
            Dim gFaceSide() As GraphicsBlock = Nothing
            Dim gFaceSideQQ() As GraphicsBlock = Nothing
            If TypeOf DirectCast(tjxQQ.Location, LocationCurve).Curve Is Line Then
                For Each qqlst As CurveArray In outline
                ' On a straight decoration, area and side length are reset for each loop. Each
                ' loop therefore gives its own formula terms, while the curved branch gives one
                ' term per element.
                areaQQ = 0
                lenSide = 0
                Dim dis = CalcPointToFaceDistance(DirectCast(qqlst.Item(0), Curve).GetEndPoint(0), fcWall)
                Dim lineQQVector = fcWall.ComputeNormal(New UV(0.5, 0.5)) * dis
                Dim lineQQVectorNegate = lineQQVector.Negate
                Dim QQTrans = Transform.CreateTranslation(lineQQVector)
                Dim QQNegateTrans = Transform.CreateTranslation(lineQQVectorNegate)
                Dim curveArr = New CurveArray
                Dim curveArrNegate = New CurveArray
                For Each curv As Curve In qqlst
                    curveArr.Append(curv.CreateTransformed(QQTrans))
                    curveArrNegate.Append(curv.CreateTransformed(QQNegateTrans))
                Next
                Dim FqqTrans As GraphicsBlock = Nothing
                Dim linePoint = DirectCast(curveArr.Item(0), Curve).GetEndPoint(0)
                Dim linePointDis = CalcPointToFaceDistance(linePoint, fcWall)
                If linePointDis < PRECISION Then
                    FqqTrans = CalcGeometry3D.Transform3DTo2DGraphy(curveArr, edgeStart, edgeEnd, Xdir, area, length)
                Else
                    FqqTrans = CalcGeometry3D.Transform3DTo2DGraphy(curveArrNegate, edgeStart, edgeEnd, Xdir, area, length)
                End If


                If FqqTrans IsNot Nothing Then
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gFace, FqqTrans, gFaceQQ)
                    If gFaceQQ IsNot Nothing Then
                        For Each subGraphyBlock In gFaceQQ
                            areaQQ += subGraphyBlock.CalcArea
                        Next '段的循环
                        ' Area, the formula term and the id record are handled inside the loop, so
                        ' an element with several curtain-cell loops can add several area terms.
                        If areaQQ > 0 Then
                            mlcAreaFormula &= CTDbl(areaQQ / 1000 / 1000) & "+"
                            mlcTotalArea += areaQQ
                            If Not QM3DCheckIdClass.colMCD.Contains(mcdSingle.Id.IntegerValue.ToString) Then
                                QM3DCheckIdClass.colMCD.Add(mcdSingle.Id.IntegerValue, mcdSingle.Id.IntegerValue.ToString)
                            End If
                        End If
                        ' The line pieces that GetNotOverObj1Line returns for this loop against
                        ' the face are summed with CalcLen into lenSide. This runs even when the
                        ' overlap area is zero.
                        GraphicsMathLib.OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, FqqTrans, gFace, gFaceSide)
                        If gFaceSide IsNot Nothing Then
                            For Each subGraphyBlock In gFaceSide
                                lenSide += subGraphyBlock.CalcLen
                            Next '段的循环
                            If lenSide > 0 Then
                                ' The term is side length times strip depth, both in metres. For
                                ' example, 1200 mm of side length and a 75 mm depth give
                                ' "1.2*0.075+", and 90,000 mm² is added to mlcSideArea.
                                mlcSideAreaFormula &= CTDbl(lenSide / 1000) & "*" & CTDbl(mcdsideLengthHalf / 1000) & "+"
                                mlcSideArea += lenSide * mcdsideLengthHalf
                                '增加记录非完全包含
                                Dim subLenSide As Double = lenSide
                                ' Side length builds up per element id across loops and calls. For
                                ' example, a stored 600 plus a new 400 is replaced by 1000.
                                If dicMCDSideSubLen.ContainsKey(mcdSingle.Id.IntegerValue) Then
                                    subLenSide += dicMCDSideSubLen(mcdSingle.Id.IntegerValue)
                                    dicMCDSideSubLen.Remove(mcdSingle.Id.IntegerValue)
                                End If
                                dicMCDSideSubLen.Add(mcdSingle.Id.IntegerValue, subLenSide)

                                If Not QM3DCheckIdClass.colMCD.Contains(mcdSingle.Id.IntegerValue.ToString) Then
                                    QM3DCheckIdClass.colMCD.Add(mcdSingle.Id.IntegerValue, mcdSingle.Id.IntegerValue.ToString)
                                End If
                            End If '侧面长度大于0
                        End If '有侧垂面
                    End If
                End If
                Next '环的循环
            Else
                ' On a curved decoration, areaQQ and lenSide add up over every projected piece of
                ' the element. One area term and one side term are then written per element.
                Dim lstFqq = CalcGeometry3D.Transform3DTo2DGraphy(outline, edgeStart, edgeEnd, Xdir, area, length)
                If lstFqq Is Nothing OrElse lstFqq.Count = 0 Then Continue For

                For Each subFqq In lstFqq
                    If subFqq Is Nothing Then Continue For
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, gFace, subFqq, gFaceQQ)
                    If gFaceQQ IsNot Nothing Then
                        For Each subGraphyBlock In gFaceQQ
                            areaQQ += subGraphyBlock.CalcArea
                        Next '段的循环
                        ' Side length is gathered only for pieces that returned an overlap result.
                        GraphicsMathLib.OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, subFqq, gFace, gFaceSideQQ)
                        If gFaceSideQQ IsNot Nothing Then
                            For Each subGraphyBlock In gFaceSideQQ
                                lenSide += subGraphyBlock.CalcLen
                            Next '段的循环
                        End If
                    End If
                Next '环的循环
                If areaQQ > 0 Then
                    mlcAreaFormula &= CTDbl(areaQQ / 1000 / 1000) & "+"
                    mlcTotalArea += areaQQ
                    If Not QM3DCheckIdClass.colMCD.Contains(mcdSingle.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colMCD.Add(mcdSingle.Id.IntegerValue, mcdSingle.Id.IntegerValue.ToString)
                    End If
                End If
                ' Side accounting mirrors the straight branch: the formula term, the running
                ' mlcSideArea, the per-id running length and the id record.
                If lenSide > 0 Then
                    mlcSideAreaFormula &= CTDbl(lenSide / 1000) & "*" & CTDbl(mcdsideLengthHalf / 1000) & "+"
                    mlcSideArea += lenSide * mcdsideLengthHalf
                    '增加记录非完全包含
                    Dim subLenSide As Double = lenSide
                    If dicMCDSideSubLen.ContainsKey(mcdSingle.Id.IntegerValue) Then
                        subLenSide += dicMCDSideSubLen(mcdSingle.Id.IntegerValue)
                        dicMCDSideSubLen.Remove(mcdSingle.Id.IntegerValue)
                    End If
                    dicMCDSideSubLen.Add(mcdSingle.Id.IntegerValue, subLenSide)
                    If Not QM3DCheckIdClass.colMCD.Contains(mcdSingle.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colMCD.Add(mcdSingle.Id.IntegerValue, mcdSingle.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next '门窗幕墙楼板洞墙扣减循环
        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If
        ' The side formula loses its final "+" just as the area formula does. If no side terms
        ' were ever added, it becomes empty.
        If mlcSideAreaFormula.Length > 0 Then
            mlcSideAreaFormula = mlcSideAreaFormula.Substring(0, mlcSideAreaFormula.Length - 1)
        Else
            mlcSideAreaFormula = String.Empty
        End If
        ' Only the overlap area is returned. The side results go back through the ByRef arguments.
        Return mlcTotalArea
    End Function
End Class
