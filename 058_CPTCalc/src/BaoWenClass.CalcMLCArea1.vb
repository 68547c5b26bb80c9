' Measures how much of a decorated wall face is overlapped by holes (doors, windows, openings and
' walls classed as holes), returning that area and, through ByRef arguments, a side-strip area,
' their formula strings and a flat parameter list. The decorate face is first projected into a 2D
' frame; each candidate element's outline is projected into the same frame and compared with it.
' Overlap areas are summed. Outline lengths lying outside the face are multiplied by a per-element
' depth value. QM3DCheckIdClass.colMCD is shared state: any element id found there is skipped, and
' each element that contributes is added, so later calls with the same object never count it
' twice.
Imports Autodesk.Revit.DB

Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitDBOClass
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib.OverlayClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the summed overlap area in the projected units, without scaling. mlcSideArea is only
    ''' ever added to and is not reset here, so the caller must set it before calling. mlcParam must
    ''' be an existing collection because items are appended to it.
    ''' </summary>
    Private Function [CalcMLCArea1](colCrossMCD As Collection, crossObj As CadLib.GraphicsBlock, decorate As Element, wall As Element, ByRef mlcAreaFormula As String,
                                  ByRef mlcSideArea As Double, ByRef mlcSideAreaFormula As String,
                                  ByRef mlcParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                                  Optional isWQM As Boolean = False) As Double

        ' The formula strings are cleared before the empty-input exit, so an early return still
        ' gives empty formulas and 0.
        mlcSideAreaFormula = "" : mlcAreaFormula = ""
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            CalcMLCArea1 = 0 : Exit Function
        End If

        ' Revit widths are in feet, so multiplying by 304.8 gives millimetres; this value is only
        ' stored into mlcParam.
        Dim wallWid As Double = CType(wall, Wall).Width * 304.8
        Dim wallUDHeight As Integer = 0, wallDDHeight As Integer = 0
        ' These heights, taken from curEle, are the vertical range every candidate must cross in
        ' the main IsCross test below.
        GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, wallUDHeight, wallDDHeight)

        '装饰面的边线
        Dim faceDecorate As Face = CalcGeometry3D.GetWallSideFace(decorate)
        Dim lineByXY As Line = Nothing, lineByZ As Line = Nothing
        Dim faceDecorateLowX As Double = 0, faceDecorateLowY As Double = 0
        Dim relativeFlag As String = "LINE(510, 7690;440, 7720;300, 7700;455, 7841;71)"
        ' Fills lineByXY, lineByZ and the two low values. Every later Transform3DTo2DGraphy call
        ' reuses them, so all projected shapes share one 2D frame.
        CalcGeometry3D.GetRelativeCoordinate(faceDecorate, lineByXY, lineByZ, faceDecorateLowY, faceDecorateLowX, relativeFlag)
        Dim crossGraphy As CadLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(faceDecorate, lineByXY, lineByZ, relativeFlag, faceDecorateLowX, faceDecorateLowY)

        Dim mlcArea As Double = 0
        Dim cnt As Integer = colCrossMCD.Count
        For dwInd As Integer = 1 To cnt
            Dim crossMCD As Element = colCrossMCD(dwInd)
            Dim colMCDid = QM3DCheckIdClass.colMCD
            ' Ids are stored as strings, so the lookup uses the string form of the integer id.
            If colMCDid.Contains(crossMCD.Id.IntegerValue.ToString) = True Then Continue For

            Dim crossHost As Element = Nothing
            If TypeOf crossMCD Is FamilyInstance Then
                crossHost = CType(crossMCD, FamilyInstance).Host
            ElseIf TypeOf crossMCD Is Opening Then
                crossHost = CType(crossMCD, Opening).Host
            End If

            '只有门窗或洞口可以有洞口面积
            If crossHost Is Nothing AndAlso TypeOf crossMCD IsNot Wall Then Continue For

            If GetComponentClassName(crossMCD, PubModule.m_doc) <> _
                    BaoWenDecorateName_Hole Then Continue For

            Dim crossWid As Double = 0
            ' Reads the type parameter "洞口高度". When it is missing or not numeric, crossWid stays
            ' 0, so this element adds a zero side-area term but still adds its length.
            Dim crossHeightProperVale As String = GetProperValue(crossMCD.Document.GetElement(crossMCD.GetTypeId), crossMCD.Document, "洞口高度")
            If Not crossHeightProperVale Is Nothing AndAlso IsNumeric(crossHeightProperVale) = True Then
                crossWid = CType(crossHeightProperVale, Double)
            End If

            Dim crossOverHeight As Integer = 0, crossDDHeight As Integer = 0, crossUDHeight As Integer = 0
            ' crossOverHeight is never set and stays 0 as the tolerance passed to IsCross.
            GetMCDRealUDHeight(PubModule.m_doc, crossMCD, crossDDHeight, crossUDHeight)

            ' In this mode the element must also overlap the given wall's own height range, with
            ' zero tolerance.
            If isWQM = True Then
                Dim wallUDHeight1 As Integer = 0, wallDDHeight1 As Integer = 0
                GetWallAbsoluteUDHeight(wall.Document, wall, wallUDHeight1, wallDDHeight1)
                If BaseGraphy.IsCross(wallUDHeight1, wallDDHeight1, crossDDHeight, crossUDHeight, 0) = False Then Continue For
            End If

            '0.方案一 门窗的墙面减去门窗面积 — 天正墙面扣除门窗减去部分 
            If BaseGraphy.IsCross(wallUDHeight, wallDDHeight, crossDDHeight, crossUDHeight, crossOverHeight) = True Then
                '获取门窗或洞口坐标
                Dim crossLocation As CadLib.GraphicsBlock = Nothing
                If TypeOf crossMCD Is Wall Then
                    '内墙物理形态
                    crossLocation = GetLocationGraphy(PubModule.m_doc, PubModule.m_app, crossMCD)
                ElseIf TypeOf crossMCD Is Opening Then
                    crossLocation = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, crossMCD)
                Else
                    crossLocation = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, crossMCD)
                End If

                ' Only the part of the element's footprint that meets crossObj matters; with no
                ' intersection the element is skipped.
                Dim crossExistPart As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(crossLocation, crossObj)
                If crossExistPart Is Nothing Then Continue For

                Dim crossLineArc As Collection = Nothing
                If TypeOf crossMCD Is Opening Then
                    If TypeOf wall Is Wall Then
                        ' For an opening in a Wall, the wall's width is passed in internal units,
                        ' not the millimetre value above.
                        crossLineArc = CalcGeometry3D.GetOpeningBoundary(crossMCD, CType(wall, Wall).Width)
                    Else
                        crossLineArc = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, crossMCD, True)
                    End If
                Else
                    crossLineArc = CalcGeometry3D.GetAppointLineArc(PubModule.m_app, crossMCD, True)
                End If

                CalcGeometry3D.FilterLineArc(crossLineArc, wall)

                Dim crossBoundary As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(crossLineArc)

                Dim curveArrArr As New CurveArrArray
                ' With no boundary curves, only a curtain wall can contribute, using the curve
                ' loops of its cells. A cell that throws is skipped silently, and the remaining
                ' cells are still used.
                If crossLineArc Is Nothing OrElse crossLineArc.Count = 0 Then
                    If TypeOf crossMCD Is Wall AndAlso CType(PubModule.m_doc.GetElement(crossMCD.GetTypeId), WallType).Kind = WallKind.Curtain Then
                        Dim curtainCells As List(Of CurtainCell) = CType(CType(crossMCD, Wall).CurtainGrid.GetCurtainCells(), List(Of CurtainCell))
                        If curtainCells IsNot Nothing AndAlso curtainCells.Count > 0 Then
                            For Each cc In curtainCells
                                Try
                                    For Each cl As CurveArray In cc.CurveLoops
                                        curveArrArr.Append(cl)
                                    Next
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If
                Else
                    ' Otherwise the closed boundary becomes a single loop.
                    If Not crossBoundary Is Nothing AndAlso crossBoundary.Count > 0 Then
                        Dim curveArr As New CurveArray
                        For Each crv As Curve In crossBoundary
                            curveArr.Append(crv)
                        Next
                        curveArrArr.Append(curveArr)
                    End If
                End If

                ' 用FaceWall平行的面将墙面的每个边界偏移
                Dim unionGraphy() As CadLib.GraphicsBlock = Nothing
                Dim notUnionGraphy() As CadLib.GraphicsBlock = Nothing
                ' For a straight decorate wall, each loop is shifted onto the face before
                ' projecting; for other shapes the loops are projected as they are.
                If TypeOf (CType(decorate.Location, LocationCurve).Curve) Is Line Then
                    Dim dis As Double = 0, lineLen As Double = 0
                    For Each curveArr As CurveArray In curveArrArr
                        ' The offset distance comes from the loop's first point only, so the loop
                        ' is treated as parallel to the face. The normal is taken at the face's UV
                        ' midpoint.
                        Dim unionDis As Double = CalcPointToFaceDistance(curveArr.Item(0).GetEndPoint(0), faceDecorate)
                        Dim Normal As XYZ = faceDecorate.ComputeNormal(New UV(0.5, 0.5)) * unionDis
                        Dim Normal2 = Normal.Negate
                        Dim trans = Transform.CreateTranslation(Normal)
                        Dim trans2 = Transform.CreateTranslation(Normal2)

                        Dim curveArr1 As CurveArray = New CurveArray
                        Dim curveArr2 As CurveArray = New CurveArray
                        For Each crv As Curve In curveArr
                            curveArr1.Append(crv.CreateTransformed(trans))
                            curveArr2.Append(crv.CreateTransformed(trans2))
                        Next

                        Dim notFrontShell As CadLib.GraphicsBlock = Nothing
                        ' The side the loop lies on is not known, so both shifted copies are built
                        ' and the one that lands on the face is used. For example, a loop 120 away
                        ' gives copies at 0 and 240, and the copy at 0 is the one projected.
                        If CalcPointToFaceDistance(curveArr1.Item(0).GetEndPoint(0), faceDecorate) < PRECISION Then
                            notFrontShell = CalcGeometry3D.Transform3DTo2DGraphy(curveArr1, lineByXY, lineByZ, relativeFlag, faceDecorateLowX, faceDecorateLowY)
                        Else
                            notFrontShell = CalcGeometry3D.Transform3DTo2DGraphy(curveArr2, lineByXY, lineByZ, relativeFlag, faceDecorateLowX, faceDecorateLowY)
                        End If

                        If Not notFrontShell Is Nothing Then
                            ' dis collects the overlap area and lineLen collects the outline
                            ' length lying off the face, summed across every loop of this element.
                            GetOverGraphy(GraphicsMathLib.PubModule.CadObj, crossGraphy, notFrontShell, unionGraphy)
                            If Not unionGraphy Is Nothing Then
                                For Each unionObj In unionGraphy
                                    dis += unionObj.CalcArea
                                Next
                            End If


                            GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, notFrontShell, crossGraphy, notUnionGraphy)
                            If Not notUnionGraphy Is Nothing Then
                                For Each unionObj In notUnionGraphy
                                    lineLen += unionObj.CalcLen
                                Next
                            End If
                        End If
                    Next

                    If dis > 0 Then
                        ' The area is divided by 1000 twice for the formula, so a dis of 1,500,000
                        ' appears as 1.5, while mlcArea keeps the raw value.
                        mlcAreaFormula &= CTDbl(dis / 1000 / 1000) & "+"
                        mlcArea += dis
                        ' The id is recorded only when the element actually contributed area or
                        ' length.
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString())
                        End If
                    End If

                    If lineLen > 0 Then
                        ' The formula shows length/1000 times depth/1000, but mlcSideArea
                        ' accumulates the unscaled product lineLen*crossWid.
                        mlcSideAreaFormula &= CTDbl(lineLen / 1000) & "*" & CTDbl(crossWid / 1000) & "+"
                        mlcSideArea += lineLen * crossWid

                        ' mlcParam receives four entries per contributing element, always in this
                        ' order: wall width, depth, length, id. Readers must consume them in
                        ' groups of four.
                        mlcParam.Add(wallWid)
                        mlcParam.Add(crossWid)
                        mlcParam.Add(lineLen)
                        mlcParam.Add(crossMCD.Id.IntegerValue)

                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString())
                        End If
                    End If
                Else
                    ' A single projection call returns one 2D shape per loop, and an empty result
                    ' skips the element.
                    Dim crossGraphy2 As List(Of CadLib.GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy(curveArrArr, lineByXY, lineByZ, relativeFlag, faceDecorateLowX, faceDecorateLowY)

                    If crossGraphy2 Is Nothing OrElse crossGraphy2.Count = 0 Then Continue For

                    Dim dis As Double = 0, lineLen As Double = 0

                    For Each crossGraphy1 As CadLib.GraphicsBlock In crossGraphy2
                        If crossGraphy1 Is Nothing Then Continue For

                        ' Same accumulation as the straight-wall branch, but each projected shape
                        ' is compared with the face directly, with no shift onto it.
                        GetOverGraphy(GraphicsMathLib.PubModule.CadObj, crossGraphy, crossGraphy1, unionGraphy)
                        If Not unionGraphy Is Nothing Then
                            For Each unionObj In unionGraphy
                                dis += unionObj.CalcArea
                            Next
                        End If


                        GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, crossGraphy1, crossGraphy, notUnionGraphy)
                        If Not notUnionGraphy Is Nothing Then
                            For Each unionObj In notUnionGraphy
                                lineLen += unionObj.CalcLen
                            Next
                        End If
                    Next

                    ' Formula terms, raw totals and id recording follow the same rules as the
                    ' straight-wall branch above.
                    If dis > 0 Then
                        mlcAreaFormula &= CTDbl(dis / 1000 / 1000) & "+"
                        mlcArea += dis
                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString())
                        End If
                    End If

                    If lineLen > 0 Then
                        mlcSideAreaFormula &= CTDbl(lineLen / 1000) & "*" & CTDbl(crossWid / 1000) & "+"
                        mlcSideArea += lineLen * crossWid

                        mlcParam.Add(wallWid)
                        mlcParam.Add(crossWid)
                        mlcParam.Add(lineLen)
                        mlcParam.Add(crossMCD.Id.IntegerValue)

                        If Not QM3DCheckIdClass.colMCD.Contains(crossMCD.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(crossMCD.Id.IntegerValue, crossMCD.Id.IntegerValue.ToString())
                        End If
                    End If
                End If
            End If

        Next

        ' Each term ends with "+", so the last character is removed, for example "1.5+2+" becomes
        ' "1.5+2".
        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1)
        Else
            mlcAreaFormula = String.Empty
        End If

        If mlcSideAreaFormula.Length > 0 Then
            mlcSideAreaFormula = mlcSideAreaFormula.Substring(0, mlcSideAreaFormula.Length - 1)
        Else
            mlcSideAreaFormula = String.Empty
        End If

        ' Only the overlap area is returned; the side area reaches the caller through mlcSideArea.
        CalcMLCArea1 = mlcArea

    End Function
End Class
