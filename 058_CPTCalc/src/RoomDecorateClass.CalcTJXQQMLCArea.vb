' Computes how much of the side face of the frame element tjxQQ is covered by crossing elements of
' class "MC", and builds a matching text formula. The frame's side face is projected once into a
' 2D coordinate system. Each qualifying crossing element's boundary loops are projected into the
' same system and overlaid with it, and the overlap areas are summed. Positive per-element areas
' become formula terms, and those element ids are recorded in QM3DCheckIdClass.colMCD. The method
' also reads the instance fields m_doc, m_app and lineDecoDownHeight.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection

Imports System.Math

Imports RevitLib.PubClass

Imports CPTCalc.Model.PubModule
Imports CPTCalc.Model.PublicDrawCommand
Imports CPTCalc.Model.PublicComponent
Imports CPTCalc.RoomDecorate.JHDCommand
Imports CPTCalc.RoomDecorate.ConsDeclare
Imports CPTCalc.RoomDecorate.MathUint
Imports CPTCalc.RoomDecorate.CalcGeometry2D
Imports CPTCalc.RoomDecorate.CalcGeometry3D

Imports CadLib
Imports CadLib.CadCore
Imports CadLib.DrawCommand
Imports CadLib.CommonCommand

Imports Graphics2DLib
Imports BaseGraphy.Graphics2D

Imports GraphicsMathLib.PubModule
Imports GraphicsMathLib.OverlayClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' colCrossMCD is a 1-based Collection of elements. mlcAreaFormula is reset before any early
    ''' return, so the caller gets only this call's terms. The return value is the summed overlap
    ''' area as reported by GraphicsBlock.CalcArea, before the division by one million that the
    ''' formula terms use.
    ''' </summary>
    Private Function CalcTJXQQMLCArea(ByVal colCrossMCD As Collection _
                                    , ByVal tjxQQ As Element _
                                    , ByVal wall As Element _
                                    , ByRef mlcAreaFormula As String _
                                    , ByRef QM3DCheckIdClass As QM3DCheckIdClass _
                                    , ByVal tjxUpheight As Double _
                                    ) As Double

        mlcAreaFormula = "" '天架下面装修面积公式
        Dim allMCDArea As Double = 0.0
        ' Missing or empty input yields 0 with an empty formula, because the formula was cleared
        ' just above.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        ' A frame whose TYPE property is "展就" contributes nothing; both early returns leave
        ' QM3DCheckIdClass unchanged.
        If CType(RevitLib.RevitDBOClass.GetProperValue(tjxQQ, m_doc, "TYPE"), String) = "展就" Then
            Return 0
        End If

        Dim tjxZFace As Face = CalcGeometry3D.GetWallSideFace(tjxQQ) '天架侧面

        Dim xDir, yDir As Line
        Dim xDistance As Double
        Dim yDistance As Double
        Dim FaceDir As String = "X+"
        ' xDir, yDir, both distances and FaceDir are filled here and reused unchanged in every
        ' later Transform3DTo2DGraphy call, so the frame and the crossing elements land in one 2D
        ' system and can be overlaid.
        CalcGeometry3D.GetRelativeCoordinate(tjxZFace, xDir, yDir, yDistance, xDistance, FaceDir) '得到平面图坐标系，左，下
        Dim tjxGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(tjxZFace, xDir, yDir, FaceDir, xDistance, yDistance) '将天架左右侧面变换到附墙平面图上

        For iCrossMCD As Integer = 1 To colCrossMCD.Count
            '找到门窗、开洞的 母楼板、附墙架、MC的墙  由他们得到模型线或圆弧
            Dim ele As Element = colCrossMCD.Item(iCrossMCD)
            Dim host As Element = Nothing
            If TypeOf ele Is FamilyInstance Then
                host = CType(ele, FamilyInstance).Host
            ElseIf TypeOf ele Is Opening Then
                host = CType(ele, Opening).Host
            End If
            ' Only hosted family instances, hosted openings and walls go on; any other element is
            ' skipped without error.
            If host IsNot Nothing OrElse TypeOf ele Is Wall Then

                If CStr(ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, m_doc, "TYPE")) = "MC" Then
                    Dim mcdFace As Face = Nothing
                    Dim mcdzFace As Face = Nothing
                    Dim sideFaces2 As Face() = Nothing
                    CalcGeometry3D.DivideMCDSideFace(ele, mcdFace, sideFaces2, mcdzFace)

                    Dim iMinLRHeight As Integer = 0
                    Dim iMinUDHeight As Integer = 0
                    Dim iMaxUDHeight As Integer = 0
                    ' The element's lower and upper heights are read here; iMinLRHeight is then
                    ' set equal to the lower one before the crossing test.
                    ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, ele, iMinUDHeight, iMaxUDHeight)
                    iMinLRHeight = iMinUDHeight
                    ' The frame band runs from lineDecoDownHeight up to lineDecoDownHeight +
                    ' tjxUpheight; an element that IsCross does not report as crossing this band
                    ' adds no area.
                    If BaseGraphy.IsCross(lineDecoDownHeight + tjxUpheight, lineDecoDownHeight, iMinUDHeight, iMaxUDHeight, iMinLRHeight) Then
                        If TypeOf ele Is Wall Then
                            ' Location data is built according to the element's type before its
                            ' boundary curves are requested.
                            Graphics2D.GetLocationGraphy(m_doc, m_app, ele)
                        ElseIf TypeOf ele Is Opening Then
                            BaseGraphy.ConstructHoleLocation(m_doc, ele)
                        Else
                            BaseGraphy.ConstructDoorWindowLocation(m_doc, ele)
                        End If
                        '取开间内墙面线
                        Dim mcdLinearcs As Collection = Nothing
                        If TypeOf ele Is Opening Then
                            ' A hosted opening in a Wall takes its boundary using that wall's
                            ' width; otherwise the generic line-arc extraction is used.
                            If TypeOf wall Is Wall Then
                                mcdLinearcs = CalcGeometry3D.GetOpeningBoundary(ele, CType(wall, Wall).Width)
                            Else
                                mcdLinearcs = CalcGeometry3D.GetAppointLineArc(m_app, ele, True)
                            End If
                        Else
                            mcdLinearcs = CalcGeometry3D.GetAppointLineArc(m_app, ele, True)
                        End If

                        ' The line-arcs are filtered against the wall before closed curves are
                        ' formed from them.
                        CalcGeometry3D.FilterLineArc(mcdLinearcs, wall)
                        '取封闭曲线
                        Dim collCurves As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(mcdLinearcs)

                        '取曲线
                        Dim curArrarr As New CurveArrArray
                        ' With no line-arcs, only a curtain wall can still contribute, through the
                        ' curve loops of its curtain cells; for any other element curArrarr stays
                        ' empty.
                        If mcdLinearcs Is Nothing OrElse mcdLinearcs.Count = 0 Then
                            If TypeOf ele Is Wall Then
                                If CType(m_doc.GetElement(ele.GetTypeId), WallType).Kind = WallKind.Curtain Then
                                    Dim listCurtainCells As List(Of CurtainCell) _
                                        = CType(ele, Wall).CurtainGrid.GetCurtainCells()
                                    If Not listCurtainCells Is Nothing AndAlso listCurtainCells.Count > 0 Then
                                        For Each cell As CurtainCell In listCurtainCells
                                            ' A cell whose loops cannot be read is skipped, and
                                            ' the remaining cells are still collected.
                                            Try
                                                For Each curArr As CurveArray In cell.CurveLoops
                                                    curArrarr.Append(curArr)
                                                Next
                                            Catch ex As Exception

                                            End Try

                                        Next

                                    End If
                                End If
                            End If
                        Else
                            ' All closed curves go into a single CurveArray, so on this branch
                            ' curArrarr holds at most one loop.
                            If Not collCurves Is Nothing AndAlso collCurves.Count > 0 Then
                                Dim curArray As New CurveArray
                                For Each cur As Curve In collCurves
                                    curArray.Append(cur)
                                Next
                                curArrarr.Append(curArray)
                            End If
                        End If


                        Dim allMCDArea2 As Double = 0.0


                        Dim mcdGraphy() As GraphicsBlock = Nothing

                        Dim tjxLine As Curve = CType(tjxQQ.Location, LocationCurve).Curve
                        ' A straight frame location uses the single-loop path below; any other
                        ' location curve, such as an arc, projects every loop.
                        If TypeOf tjxLine Is Line AndAlso curArrarr.IsEmpty Then
                            ' A straight frame with no closed curves adds no area.
                        ElseIf TypeOf tjxLine Is Line Then

                            ' Only the first loop is used on this path, so curtain cells beyond
                            ' the first add nothing for a straight frame.
                            Dim zMianArr = curArrarr.Item(0)

                            ' The loop may lie off the frame face. Its first point's distance d to
                            ' the face is used to make two copies shifted by +d and -d along the
                            ' face normal sampled at UV (0.5, 0.5).
                            Dim dis1 As Double = CalcPointToFaceDistance(zMianArr.Item(0).GetEndPoint(0), tjxZFace)
                            Dim Translation1 As XYZ = tjxZFace.ComputeNormal(New UV(0.5, 0.5)).Multiply(dis1)
                            Dim Translation2 As XYZ = Translation1.Negate
                            Dim transform1 As Transform = Transform.CreateTranslation(Translation1)
                            Dim transform2 As Transform = Transform.CreateTranslation(Translation2)

                            Dim curarr1 As CurveArray = New CurveArray
                            Dim curarr2 As CurveArray = New CurveArray

                            For Each cur As Curve In zMianArr
                                curarr1.Append(cur.CreateTransformed(transform1))
                                curarr2.Append(cur.CreateTransformed(transform2))
                            Next

                            Dim mcdGraphy1 As GraphicsBlock = Nothing
                            ' If the +d copy's first point lies within PRECISION of the face, that
                            ' copy is projected; otherwise the -d copy is projected without a
                            ' further check.
                            If CalcPointToFaceDistance(curarr1.Item(0).GetEndPoint(0), tjxZFace) < PRECISION Then

                                mcdGraphy1 = CalcGeometry3D.Transform3DTo2DGraphy(curarr1, xDir, yDir, FaceDir, xDistance, yDistance)
                            Else
                                mcdGraphy1 = CalcGeometry3D.Transform3DTo2DGraphy(curarr2, xDir, yDir, FaceDir, xDistance, yDistance)
                            End If
                            If Not mcdGraphy1 Is Nothing Then
                                ' GetOverGraphy fills mcdGraphy with the overlap of the frame
                                ' outline and the element outline, possibly as several blocks, and
                                ' their areas are summed.
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tjxGraphy, mcdGraphy1, mcdGraphy)
                                If Not mcdGraphy Is Nothing Then
                                    For Each blo As GraphicsBlock In mcdGraphy
                                        allMCDArea2 += blo.CalcArea '计算面积
                                    Next
                                    If allMCDArea2 > 0 Then
                                        ' Example: a summed overlap of 1,500,000 adds the CTDbl
                                        ' value of 1.5 followed by "+". The element id is added to
                                        ' colMCD only if its id text is not already a key, so an
                                        ' element is recorded once.
                                        mlcAreaFormula &= CTDbl(allMCDArea2 / 1000 / 1000) & "+"
                                        allMCDArea += allMCDArea2 '计算面积
                                        If Not QM3DCheckIdClass.colMCD.Contains(ele.Id.IntegerValue.ToString) Then
                                            QM3DCheckIdClass.colMCD.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                        End If

                                    End If

                                End If
                            End If


                        Else
                            ' Each projected loop is overlaid with the frame separately, and every
                            ' overlap area for this element accumulates in allMCDArea2.
                            Dim grs As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(curArrarr, xDir, yDir, FaceDir, xDistance, yDistance)
                            If Not grs Is Nothing AndAlso grs.Count <> 0 Then

                                For Each gr As GraphicsBlock In grs
                                    If Not gr Is Nothing Then

                                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tjxGraphy, gr, mcdGraphy)
                                        If Not mcdGraphy Is Nothing Then
                                            For Each blo As GraphicsBlock In mcdGraphy
                                                allMCDArea2 += blo.CalcArea '计算面积
                                            Next
                                        End If
                                    End If
                                Next
                                ' As on the straight path, only a positive total produces a
                                ' formula term and records the element id.
                                If allMCDArea2 > 0 Then
                                    mlcAreaFormula &= CTDbl(allMCDArea2 / 1000 / 1000) & "+"
                                    allMCDArea += allMCDArea2 '计算面积
                                    If Not QM3DCheckIdClass.colMCD.Contains(ele.Id.IntegerValue.ToString) Then
                                        QM3DCheckIdClass.colMCD.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                    End If

                                End If
                            End If


                        End If


                    End If

                End If
            End If
        Next

        If mlcAreaFormula.Length > 0 Then
            ' Drops the trailing "+"; for terms 1.5 and 2 the result reads as the two values
            ' joined by one "+".
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If
        ' The total is the raw sum of overlap areas, not the divided values shown in the formula.
        Return allMCDArea
    End Function

End Class
