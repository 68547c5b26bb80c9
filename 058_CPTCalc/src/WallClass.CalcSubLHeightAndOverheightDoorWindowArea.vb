' Computes two wall quantities from crossing elements: the summed upper heights of crossing pole
' components, and the area and templet area that crossing elements take up above a height
' threshold. CalcSubLHeight adds each qualifying pole's upper height to one of two running totals
' chosen by its component class. CalcSubOverheightDoorWindowArea clips each crossing element to
' the band above zcDownHeight plus CGCondition. It then measures that part either as width by
' clipped height or by projecting its outline onto the wall face and overlaying the two in 2D. The
' overheight method reads the class state isRectWall, zcDownHeight and curEle, so these must be
' set before it is called.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CADLib
Imports ElevationLib
Imports GraphicsLib
Imports CPTCalc.ComponentData
Imports CPTCalc.ParaCheck
Imports CPTCalc.zUnitConvert
Imports CADLib.Overlay
Imports GraphicsMathLib
Imports CPTCalc.PubFunc
Imports CPTCalc.ComponentDrv
Imports CPTCalc.BuildReinforce

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Adds the upper height from GetGriderHeight to qlHeight for each crossing FixedThinCutPole,
    ''' and to flHeight for each ThinCutPole. The totals are added onto the values passed in and are
    ''' not reset here, so callers must zero them first. A Nothing or empty collection leaves both
    ''' totals unchanged.
    ''' </summary>
    Private Sub CalcSubLHeight(ByVal colCrossQF As Collection, ByVal cutObj As CadLib.GraphicsBlock, ByRef qlHeight As Double, ByRef flHeight As Double)
        If colCrossQF IsNot Nothing AndAlso colCrossQF.Count <> 0 Then
            For Each ele As Element In colCrossQF
                ' Walls are skipped before the class-name lookup, so only non-wall elements are
                ' classified.
                If TypeOf ele Is Autodesk.Revit.DB.Wall Then Continue For
                Dim className As String = MemoryProperDataClass.GetComponentClassName(ele, PubModule.m_doc, ComponentClassString.IdString)
                If className = ComponentClassString.FixedThinCutPole OrElse className = ComponentClassString.ThinCutPole Then
                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, ele, upHeight, downHeight, PubModule.m_app)
                    If className = ComponentClassString.FixedThinCutPole Then
                        Dim qlGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, ele)
                        ' A pole whose line graphics cannot be built adds nothing to either total.
                        If qlGraphy IsNot Nothing Then
                            GetQFGPoleLen(qlGraphy)
                            qlHeight += upHeight
                        End If
                    ElseIf className = ComponentClassString.ThinCutPole Then
                        Dim flGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, ele)
                        If flGraphy IsNot Nothing Then
                            GetQFGPoleLen(flGraphy)
                            flHeight += upHeight
                        End If

                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Measures how much of each crossing element lies above the overheight line (zcDownHeight plus
    ''' CGCondition). It adds that area to doorWindowArea, and side length times wallPly to
    ''' doorWindowTempletArea. Both area outputs are reset to zero first, but col3DCheckId is only
    ''' added to. Each counted element's integer id is recorded there once, keyed by its string
    ''' form.
    ''' </summary>
    Private Sub CalcSubOverheightDoorWindowArea(ByVal colCrossMCD As Collection, ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal wall As Element, ByVal CGCondition As Double, ByVal condition As Double, ByRef doorWindowArea As Double, ByRef doorWindowTempletArea As Double, ByRef col3DCheckId As Collection)
        doorWindowArea = 0
        doorWindowTempletArea = 0
        ' Empty input, or a wall whose isRectWall flag is False, leaves both areas at zero.
        If IsNothing(colCrossMCD) OrElse colCrossMCD.Count = 0 OrElse isRectWall = False Then Return

        Dim wallPly As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)
        MemoryProperDataClass.GetComponentLineGraphy(doc, app, wall)
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        ' The absolute bottom is replaced by the zcDownHeight field, so the threshold is measured
        ' from that level; only the upper height comes from the wall itself.
        wallDownHeight = zcDownHeight

        ' A wall no taller than CGCondition has no overheight band. Example: with bottom 0, top
        ' 3000 and CGCondition 3600, the span 3000 is not above 3600, so nothing is counted.
        If wallUpHeight - wallDownHeight <= CGCondition Then Return

        For i As Integer = 1 To colCrossMCD.Count
            Dim mcdUpHeight As Double = 0
            Dim mcdDownHeight As Double = 0
            MemoryProperDataClass.GetMCDRealUDHeight(doc, CType(colCrossMCD(i), Element), mcdUpHeight, mcdDownHeight)
            ' An element whose top does not rise above the threshold cannot reach the band.
            If mcdUpHeight - wallDownHeight - CGCondition <= 0 Then Continue For

            ' The band runs from the threshold up to the wall top; IsCross fills crossHeight for
            ' the element's overlap with that band.
            Dim crossDownHeight As Double = wallDownHeight + CGCondition
            Dim crossHeight As Integer = 0
            If BaseGraphy.IsCross(wallUpHeight, crossDownHeight, mcdUpHeight, mcdDownHeight, crossHeight) = False Then Continue For
            ' 如果不在Z向相交, 则不计算
            Dim hostEle As Element = Nothing
            If TypeOf colCrossMCD(i) Is FamilyInstance Then
                hostEle = CType(colCrossMCD(i), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                hostEle = CType(colCrossMCD(i), Opening).Host
            End If
            ' Family instances and openings without a host are skipped; crossing walls are
            ' accepted without one.
            If hostEle Is Nothing AndAlso Not TypeOf colCrossMCD(i) Is Autodesk.Revit.DB.Wall Then Continue For
            Dim mcdEle As Element = CType(colCrossMCD(i), Element)
            Dim locationGraphy As CadLib.GraphicsBlock = Nothing
            If TypeOf colCrossMCD(i) Is Autodesk.Revit.DB.Wall Then
                locationGraphy = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, CType(colCrossMCD(i), Element))
            ElseIf TypeOf colCrossMCD(i) Is Opening Then
                locationGraphy = BaseGraphy.ConstructHoleLocation(doc, CType(colCrossMCD(i), Element))
            Else
                locationGraphy = BaseGraphy.ConstructDoorWindowLocation(doc, CType(colCrossMCD(i), Element))
            End If
            ' The location graphics only gates the element here; an element whose location cannot
            ' be built is skipped.
            If locationGraphy Is Nothing Then Continue For
            Dim categoryId As Integer = mcdEle.Category.Id.IntegerValue
            Dim mcdWidth As Double = 0
            Dim mcdHeight As Double = 0
            Dim rectWidth As Double = 0
            Dim rectHeight As Double = 0
            Dim isRect As Boolean = False

            MemoryProperDataClass.GetMCDWH(doc, mcdEle, mcdWidth, mcdHeight)
            ' Only the part inside the band counts, so the element's own height is replaced by
            ' crossHeight. Example: width 1000 and crossHeight 400 give a rectangular area of
            ' 400000.
            mcdHeight = crossHeight
            rectWidth = 0
            rectHeight = 0
            Dim mcdCurveArrs As CurveArrArray = Nothing
            ' MCDisRect chooses between rectangle and outline measurement, and returns the outline
            ' loops in mcdCurveArrs for the outline branch.
            isRect = MCDisRect(CType(colCrossMCD(i), Element), wall, rectWidth, rectHeight, mcdCurveArrs)
            Dim overArea As Double = 0
            Dim overLen As Double = 0

            If isRect = False Then
                ' Outline measurement uses the face from curEle, with the face and each outline
                ' mapped into one 2D frame from GetRelativeCoordinate.
                Dim wallFace As CurveArray = getWallCGface(curEle)
                Dim axisLine1 As Autodesk.Revit.DB.Line = Nothing
                Dim axisLine2 As Autodesk.Revit.DB.Line = Nothing
                Dim offsetY, offsetX As Double
                offsetX = 0
                offsetY = 0
                Dim rotateType As String = ComponentClassString.Rot3DAUtoXY
                CalcGeometry3D.GetRelativeCoordinate(wallFace, axisLine1, axisLine2, offsetY, offsetX, rotateType)

                Dim wallFaceGraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(wallFace, axisLine1, axisLine2, rotateType, offsetX, offsetY)
                Dim faceNormal As XYZ = Nothing
                Dim firstCurve As Curve = wallFace(0)
                Dim firstStart As XYZ = firstCurve.GetEndPoint(0)
                Dim firstEnd As XYZ = firstCurve.GetEndPoint(1)
                Dim firstLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(firstStart, firstEnd)

                ' The face normal is the cross product of the first edge with the first later edge
                ' that is neither parallel nor antiparallel to it within PRECISION. The face must
                ' have such an edge for faceNormal to be set.
                For j As Integer = 1 To wallFace.Size - 1
                    Dim nextCurve As Curve = wallFace(j)
                    Dim nextStart As XYZ = nextCurve.GetEndPoint(0)
                    Dim nextEnd As XYZ = nextCurve.GetEndPoint(1)
                    Dim nextLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(nextStart, nextEnd)
                    If Math.Abs(firstLine.Direction.AngleTo(nextLine.Direction) - Math.PI) >= PRECISION AndAlso Math.Abs(firstLine.Direction.AngleTo(nextLine.Direction)) >= PRECISION Then
                        faceNormal = firstLine.Direction.CrossProduct(nextLine.Direction)
                        Exit For
                    End If
                Next

                ' Each loop is shifted along the normal by its first point's distance to the face,
                ' both ways. The shift that lands that point on the face within PRECISION is kept,
                ' so loops on either side of the face are handled.
                For Each mcdCurves As CurveArray In mcdCurveArrs
                    Dim faceDistance As Double = DecorateClass.CalcPointToFaceDistance(mcdCurves(0).GetEndPoint(0), wallFace)
                    Dim moveVector As XYZ = faceNormal * faceDistance
                    Dim backVector As XYZ = moveVector.Negate
                    Dim moveTransform As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(moveVector)
                    Dim backTransform As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.CreateTranslation(backVector)
                    Dim movedCurves As New CurveArray
                    Dim backCurves As New CurveArray
                    For Each mcdCurve As Curve In mcdCurves
                        movedCurves.Append(mcdCurve.CreateTransformed(moveTransform))
                        backCurves.Append(mcdCurve.CreateTransformed(backTransform))
                    Next
                    Dim mcdGraphy As CadLib.GraphicsBlock = Nothing
                    If DecorateClass.CalcPointToFaceDistance(movedCurves(0).GetEndPoint(0), wallFace) < PRECISION Then
                        mcdGraphy = CalcGeometry3D.Transform3DTo2DGraphy(movedCurves, axisLine1, axisLine2, rotateType, offsetX, offsetY)
                    Else
                        mcdGraphy = CalcGeometry3D.Transform3DTo2DGraphy(backCurves, axisLine1, axisLine2, rotateType, offsetX, offsetY)
                    End If
                    If mcdGraphy Is Nothing Then Continue For

                    Dim overBlocks() As UnionBlock = Nothing
                    ' Each overlap block adds its area. Only block edges not on the wall face path
                    ' add to overLen, so edges shared with the face outline are excluded.
                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, wallFaceGraphy, mcdGraphy, overBlocks)
                    If overBlocks IsNot Nothing Then
                        For Each overBlock As UnionBlock In overBlocks
                            overArea += overBlock.CalcArea
                            For Each edgeGraphy As CadLib.GraphicsBlock In overBlock.data
                                If OverlayClass.IsOnObjPath(wallFaceGraphy, edgeGraphy) = False Then
                                    overLen += edgeGraphy.CalcLen
                                End If
                            Next
                        Next

                    End If

                Next

            End If

            Dim mcdClassName As String = MemoryProperDataClass.GetComponentClassName(CType(colCrossMCD(i), Element), PubModule.m_doc, ComponentClassString.IdString)
            ' Rectangles count width times clipped height and a perimeter of 2w+2h; outlines count
            ' overArea and overLen. Either counts only when its area exceeds condition. Example:
            ' 1000 by 400 with wallPly 200 adds 400000 area and 2800*200 = 560000 templet area.
            If mcdClassName = ComponentClassString.ThroughDoor OrElse mcdClassName = ComponentClassString.Openin OrElse mcdClassName = ComponentClassString.SingleHoldFireDoor Then
                If isRect Then
                    If mcdWidth * mcdHeight > condition Then
                        doorWindowArea += mcdWidth * mcdHeight
                        doorWindowTempletArea += (2 * mcdWidth + 2 * mcdHeight) * wallPly
                        ' col3DCheckId is a keyed Collection, so Add would throw on a repeated
                        ' key; checking the string key first stops an id from being added twice.
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                Else
                    If overArea > condition Then
                        doorWindowArea += overArea
                        doorWindowTempletArea += overLen * wallPly
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                End If
            ElseIf mcdClassName = ComponentClassString.TwoSlidingDoor Then
                ' Rectangular TwoSlidingDoor elements count only one width in the perimeter.
                ' Example: 1000 by 400 gives (1000 + 800) * wallPly.
                If isRect Then
                    If mcdWidth * mcdHeight > condition Then
                        doorWindowArea += mcdWidth * mcdHeight
                        doorWindowTempletArea += (mcdWidth + 2 * mcdHeight) * wallPly
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                Else
                    If overArea > condition Then
                        doorWindowArea += overArea
                        doorWindowTempletArea += overLen * wallPly
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                End If
            ElseIf mcdClassName = ComponentClassString.Floor Then
                ' Floor elements skip the condition check and always use the overlay values. A
                ' rectangular one therefore adds zero area, since overArea and overLen stay 0, but
                ' its id is still recorded.
                doorWindowArea += overArea
                doorWindowTempletArea += overLen * wallPly
                If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                    col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                End If
            Else
                ' All other classes follow the same rectangle and outline rules as ThroughDoor,
                ' including the 2w+2h perimeter.
                If isRect Then
                    If mcdWidth * mcdHeight > condition Then
                        doorWindowArea += mcdWidth * mcdHeight
                        doorWindowTempletArea += (2 * mcdWidth + 2 * mcdHeight) * wallPly
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                Else
                    If overArea > condition Then
                        doorWindowArea += overArea
                        doorWindowTempletArea += overLen * wallPly
                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.IntegerValue.ToString) Then
                            col3DCheckId.Add(colCrossMCD(i).Id.IntegerValue, colCrossMCD(i).Id.IntegerValue.ToString)
                        End If
                    End If
                End If

            End If

        Next

    End Sub
End Class
