' Measures how a board element (called ldm here) meets the walls, poles, trenches and SBJC
' elements around it, for the quantity calculations of DecorateClass. GetLDMQJParam keeps walls
' whose height range touches the board and clips each wall's location line to the board's bottom
' outline. For each clipped piece it collects the length, the pole side length from
' GetLDMColumnSideLen and the mcd values from GetSubMCDArea, then merges walls of nearly equal
' height into one record. GetLDMAreaFormula builds the board area and a text formula in metres
' with openings deducted, while GetTrenchArea and GetSBJCArea sum the plan overlap of trenches and
' SBJC elements with the board. The measuring methods record the ids they counted in caller-owned
' Collections keyed by the id string, and they read the shared members m_doc, m_app, curEle,
' CurGraphy and CadObj for the current board.
Imports Autodesk.Revit.DB
Imports CadLib.CADCommon
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports BaseControlLib
Imports CptLib
Imports GraphicsMathLib
Imports CadLib
Imports CPTCalc.CPTParamStr
Imports Func
Imports Graphics2DLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns one LDMQJParam per distinct wall height for the walls in colInterQJ that meet board
    ''' ldm. colmaxQJ and colMinQj also receive each kept wall id, split at FSHeightCondition. The
    ''' result is empty when colInterQJ is empty or the board has no bottom outline.
    ''' </summary>
    Private Function GetLDMQJParam(doc As Document, ldm As Element, colCrossWall As Collection,
                                   colCrossPole As Collection, colInterQJ As Collection,
                                   FSHeightCondition As Double, ByVal DedMcmPRECISION As Double,
                                   ByRef colmaxQJ As Collection, ByRef colMinQj As Collection) As Collection
        Dim result As New Collection
        If colInterQJ Is Nothing OrElse colInterQJ.Count = 0 Then
            Return result
        End If

        Dim ldmUpHeight As Double = 0
        Dim ldmDownHeight As Double = 0
        ' The board's absolute top and bottom heights are used only to decide which walls touch
        ' it.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(doc, ldm, ldmUpHeight, ldmDownHeight)
        Dim ldmAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ldm)
        If ldmAreaObj Is Nothing Then
            Return result
        End If

        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        Dim lastHeight As Double = 0
        For Each elem As Element In colInterQJ
            MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, elem, wallUpHeight, wallDownHeight)
            ' A wall is kept when its height range crosses the board's, or when its bottom lies
            ' within 5 of the board top, so walls standing on the board also count.
            If BaseGraphy.IsCross(wallUpHeight, wallDownHeight, ldmUpHeight, ldmDownHeight) OrElse
             Math.Abs(wallDownHeight - ldmUpHeight) < 5 Then
                If TypeOf elem Is Wall Then
                    Dim lastWall As Wall = elem
                    ' Wall.Width is in feet; multiplying by 304.8 gives millimetres, and half of
                    ' it is used as the offset for the wall area outline.
                    Dim wp As Double = lastWall.Width * 304.8
                    Dim lineObj As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, doc.Application, elem)
                    If lineObj IsNot Nothing Then
                        Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(lineObj, wp / 2)

                        Dim obj As GraphicsBlock() = Nothing
                        ' obj receives the pieces of the wall location line that overlap the board
                        ' bottom outline; a wall with no overlap adds no record.
                        OverlayClass.GetOverObj1Graphy(CadObj, lineObj, ldmAreaObj, obj)
                        If obj IsNot Nothing Then
                            lastHeight = GetWallHeight(doc, elem)

                            Dim lineLen As Double = 0
                            Dim param_columnSideLen As Double = 0
                            Dim mcdLen As Double = 0
                            Dim lineArea As Double = 0
                            Dim mcdFormula As String = String.Empty
                            Dim mcdSideArea As Double = 0
                            Dim mcdSideFormula As String = String.Empty
                            Dim greaterHeight As Double = 0
                            ' These id sets are filled per segment and later merged across walls
                            ' of equal height.
                            Dim qjPole3DCheckId As New Collection
                            Dim colMcd3DCheckId As New Collection
                            ' Lengths and mcd totals accumulate over all overlapping pieces of the
                            ' same wall before the wall's record is built.
                            For Each aa In obj
                                Dim overLine As GraphicsBlock = CType(aa, GraphicsBlock)

                                lineLen += overLine.CalcLen
                                param_columnSideLen += GetLDMColumnSideLen(colCrossPole,
                                 ldm, CurGraphy, overLine, qjPole3DCheckId)

                                GetSubMCDArea(ldm, m_doc,
                                            m_app,
                                            lastHeight, mcdLen, DedMcmPRECISION, greaterHeight, lineArea, mcdFormula,
                                            mcdSideArea, mcdSideFormula, colMcd3DCheckId, overLine, elem)
                            Next
                            ' The split is strict, so a wall exactly at FSHeightCondition goes to
                            ' colMinQj. Both collections are keyed by the id string, so a given
                            ' wall id can be added only once to each.
                            If lastHeight > FSHeightCondition Then
                                colmaxQJ.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                            Else
                                colMinQj.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                            End If


                            Dim param1 As New LDMQJParam
                            param1.height = lastHeight
                            param1.len = lineLen
                            param1.columnSideLen = param_columnSideLen
                            param1.mcdLen = mcdLen
                            param1.mcdArea = lineArea
                            param1.elem = elem
                            param1.colPole3DCheckId = qjPole3DCheckId
                            param1.colMCD3DCheckId = colMcd3DCheckId
                            param1.mcdSideFormula = mcdSideFormula
                            param1.mcdSideArea = mcdSideArea
                            result.Add(param1)
                        End If
                    End If
                End If
            End If
        Next
        ' Second pass: groups records by height. A record that is already absorbed is marked by
        ' zero height and zero length and is skipped. Example: A(3000, len 5000), B(3000.4, 2000),
        ' C(2800, 1000) gives A(3000, 7000) and C(2800, 1000).
        Dim result1 As New Collection
        If result.Count > 0 Then
            Dim iCount As Integer = result.Count
            For i As Integer = 1 To iCount
                Dim lastHeight1 As Double = CType(result(i), LDMQJParam).height
                Dim lastQJLen1 As Double = CType(result(i), LDMQJParam).len
                Dim lastTotalQJLen1 As Double = CType(result(i), LDMQJParam).len
                Dim lastTotalmcdLen As Double = CType(result(i), LDMQJParam).mcdLen
                Dim lastTotalmcdArea As Double = CType(result(i), LDMQJParam).mcdArea
                Dim lastTotalmcdSideArea As Double = CType(result(i), LDMQJParam).mcdSideArea
                Dim lastTotalmcdSideFormula As String = CType(result(i), LDMQJParam).mcdSideFormula
                Dim lastTotalColumnSidePeri As Double = CType(result(i), LDMQJParam).columnSideLen

                Dim colPole3DCheckId As Collection = CType(result(i), LDMQJParam).colPole3DCheckId
                Dim colMcd3DCheckId As Collection = CType(result(i), LDMQJParam).colMCD3DCheckId

                ' A record whose height and length are both zero is dropped, whether it was zero
                ' from the start or was absorbed by an earlier record.
                If lastHeight1 <> 0 OrElse lastQJLen1 <> 0 Then
                    For j As Integer = (i + 1) To result.Count
                        Dim lastHeight2 As Double = CType(result(j), LDMQJParam).height
                        Dim lastQJLen2 As Double = CType(result(j), LDMQJParam).len
                        If lastHeight2 = 0 AndAlso lastQJLen2 = 0 Then
                        Else
                            ' Heights are compared with the first record of the group, not
                            ' chained, so each candidate must lie within 1 of lastHeight1 itself.
                            If (Math.Abs(lastHeight1 - lastHeight2) < 1) Then
                                lastTotalQJLen1 += lastQJLen2
                                lastTotalmcdLen += CType(result(j), LDMQJParam).mcdLen
                                lastTotalmcdArea += CType(result(j), LDMQJParam).mcdArea
                                lastTotalmcdSideArea += CType(result(j), LDMQJParam).mcdSideArea
                                lastTotalColumnSidePeri += CType(result(j), LDMQJParam).columnSideLen
                                ' The side formulas are joined with no separator here; one "+" is
                                ' prefixed when the merged record is built.
                                lastTotalmcdSideFormula += CType(result(j), LDMQJParam).mcdSideFormula


                                ' Zeroing the absorbed record stops both the outer loop and later
                                ' inner loops from counting it again.
                                result(j).height = 0
                                result(j).len = 0

                                ' Pole and mcd ids from absorbed walls are merged into the group's
                                ' sets, skipping ids already present.
                                For Each id As Integer In CType(result(j), LDMQJParam).colPole3DCheckId
                                    If Not colPole3DCheckId.Contains(id.ToString) Then
                                        colPole3DCheckId.Add(id, id.ToString)
                                    End If
                                Next
                                For Each id As Integer In CType(result(j), LDMQJParam).colMCD3DCheckId

                                    If Not colMcd3DCheckId.Contains(id.ToString) Then
                                        colMcd3DCheckId.Add(id, id.ToString)
                                    End If
                                Next
                            End If
                        End If
                    Next
                    Dim param As New LDMQJParam
                    param.height = lastHeight1
                    param.len = lastTotalQJLen1
                    param.columnSideLen = lastTotalColumnSidePeri
                    param.mcdLen = lastTotalmcdLen
                    param.mcdArea = lastTotalmcdArea
                    param.mcdSideArea = lastTotalmcdSideArea
                    param.mcdSideFormula = "+" & lastTotalmcdSideFormula

                    param.colMCD3DCheckId = colMcd3DCheckId
                    param.colPole3DCheckId = colPole3DCheckId
                    result1.Add(param)
                End If
            Next
        End If

        Return result1
    End Function

    ''' <summary>
    ''' Returns the net outline length that poles linked to the board add where they sit on a wall
    ''' piece. Poles come from GetLDMRelationPole, and AreaObj is the outline the caller measures
    ''' against. Each counted pole id is added once to col3DCheckId.
    ''' </summary>
    Private Function GetLDMColumnSideLen(colCrossPole As Collection, ldm As Element,
                                         AreaObj As CadLib.GraphicsBlock, jqLineObj As CadLib.GraphicsBlock,
                                         ByRef col3DCheckId As Collection) As Double
        Dim result As Double = 0
        If jqLineObj Is Nothing Then
            Return result
        End If
        Dim sumLen As Double = 0
        Dim lds As List(Of Element) = GetLDMRelationPole(colCrossPole, ldm)
        If lds Is Nothing OrElse lds.Count = 0 Then
            Return result
        End If

        For Each ld As Element In lds

            Dim tmpComp As GraphicsBlock = Nothing

            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ld, tmpComp)

            ' Poles without a usable plan outline or with non-positive area contribute nothing.
            If tmpComp Is Nothing OrElse tmpComp.CalcArea <= 0 Then
                Continue For
            End If

            ' A pole lying wholly inside AreaObj, as judged by LayerObjectClass.IsFullContain,
            ' adds no side length.
            If LayerObjectClass.IsFullContain(AreaObj, tmpComp) = True Then
                Continue For
            End If

            ' Only poles that the wall piece actually crosses are measured.
            If OverlayClass.IsLineOverAreaGraphy(jqLineObj, tmpComp) = False Then
                Continue For
            End If

            '计算扣减周长
            Dim ldm_Dk_Objs As GraphicsBlock() = Nothing
            ' The pieces found for the pole outline against AreaObj are added and the pieces for
            ' AreaObj against the pole are subtracted. Example: 600 added and 400 subtracted gives
            ' 200 for this pole, and the sum can go negative.
            OverlayClass.GetNotOverObj1Line(CadObj, tmpComp, AreaObj, ldm_Dk_Objs)
            Dim areaObj_Dk_Objs As GraphicsBlock() = Nothing
            OverlayClass.GetNotOverObj1Line(CadObj, AreaObj, tmpComp, areaObj_Dk_Objs)
            If ldm_Dk_Objs Is Nothing = False Then
                For i As Integer = 0 To ldm_Dk_Objs.Length - 1
                    sumLen += ldm_Dk_Objs(i).CalcLen
                Next
                ' The pole id is recorded if either direction yields pieces, and the Contains
                ' check prevents a duplicate-key add.
                If col3DCheckId.Contains(ld.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(ld.Id.IntegerValue, ld.Id.IntegerValue.ToString)
                End If
            End If
            If areaObj_Dk_Objs Is Nothing = False Then
                For i As Integer = 0 To areaObj_Dk_Objs.Length - 1
                    sumLen -= areaObj_Dk_Objs(i).CalcLen
                Next
                If col3DCheckId.Contains(ld.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(ld.Id.IntegerValue, ld.Id.IntegerValue.ToString)
                End If
            End If
        Next
        result = sumLen
        Return result
    End Function

    ''' <summary>
    ''' Appends the board area expression to formula and sets length, width and area, subtracting
    ''' holes from ldmHole whose area is at least condition. It returns False only when the
    ''' non-rectangular path finds a bottom edge that is neither a line nor an arc.
    ''' </summary>
    Private Function GetLDMAreaFormula(ByVal ldmHole As Collection,
                                     ByRef length As Double, ByRef width As Double, ByRef area As Double,
                                     ByRef formula As String,
                                       ByVal xs As Double,
                                     Optional ByVal condition As Double = 0) As Boolean
        GetLDMAreaFormula = True
        ' When CalcArea succeeds on CurGraphy, the board is written as length*width in metres.
        ' Example: 6000 by 4000 with one 1000 by 500 hole gives "(6*4-(1*0.5))", and area becomes
        ' 23,500,000 mm².
        If CalcArea(CurGraphy, length, width, area) = True Then
            If ldmHole IsNot Nothing AndAlso ldmHole.Count > 0 Then
                Dim totaKJArea As Double = 0
                Dim sigleKJAreaFormula As String = ""
                For Each aa In ldmHole
                    Dim gp As GraphicsBlock = CType(aa, GraphicsBlock)
                    Dim cArea As Double = gp.CalcArea
                    If cArea < condition Then
                        Continue For
                    End If
                    Dim length1 As Double = 0
                    Dim width1 As Double = 0
                    Dim area1 As Double = 0
                    If CalcArea(gp, length1, width1, area1) = True Then
                        totaKJArea += area1
                        If sigleKJAreaFormula <> "" Then
                            sigleKJAreaFormula &= "+"
                        End If
                        ' Rectangular holes are written as length*width in metres; other holes,
                        ' below, use their area divided by 1000*1000 to give m².
                        sigleKJAreaFormula &= CTDbl(length1 / 1000) & "*" & CTDbl(width1 / 1000)
                    Else
                        If sigleKJAreaFormula <> "" Then
                            sigleKJAreaFormula &= "+"
                        End If
                        totaKJArea += gp.CalcArea
                        sigleKJAreaFormula &= CTDbl(gp.CalcArea / 1000 / 1000)
                    End If
                Next
                area -= totaKJArea
                formula = formula & "(" & CTDbl(length / 1000) & "*" & CTDbl(width / 1000) & "-(" &
                    sigleKJAreaFormula & "))"
            Else
                formula = formula & "(" & CTDbl(length / 1000) & "*" & CTDbl(width / 1000) & ")"
            End If
        Else
            ' When xs is 1, this solid check is skipped and area keeps the value CalcArea left.
            If xs <> 1 Then


                Dim curDBSolids() As Solid =
                                      CalcGeometry3D.GetSolids(curEle, False,
                        ViewDetailLevel.Fine)

                If curDBSolids IsNot Nothing AndAlso curDBSolids.Length > 0 Then
                    Intersect.GetUnionSolid(curDBSolids)

                    Dim curUpFace As Face = CalcGeometry3D.GetBottomFace(curEle, True)
                    Dim Edges As List(Of CurveLoop) = curUpFace.GetEdgesAsCurveLoops
                    If Edges IsNot Nothing AndAlso Edges.Count > 0 Then
                        For Each Edge In Edges
                            For Each Curve1 In Edge
                                ' Any curve other than a line or an arc marks the outline as
                                ' unsupported. The area is then taken from the bottom face, and
                                ' holes are not deducted.
                                If TypeOf Curve1 Is Line OrElse TypeOf Curve1 Is Arc Then

                                Else
                                    GetLDMAreaFormula = False
                                End If
                            Next
                        Next
                    End If
                    If GetLDMAreaFormula = False Then
                        ' The face area is in square feet; 304.8*304.8 converts it to mm².
                        area = CalcGeometry3D.GetBottomFace(curEle, True).Area * 304.8 * 304.8
                    End If
                End If
            End If
            If ldmHole IsNot Nothing AndAlso ldmHole.Count > 0 AndAlso GetLDMAreaFormula = True Then

                Dim totaKJArea As Double = 0
                Dim sigleKJAreaFormula As String = ""
                For Each aa In ldmHole
                    Dim gp As GraphicsBlock = CType(aa, GraphicsBlock)
                    Dim cArea As Double = gp.CalcArea
                    If cArea < condition Then
                        Continue For
                    End If
                    Dim length1 As Double = 0
                    Dim width1 As Double = 0
                    Dim area1 As Double = 0
                    If CalcArea(gp, length1, width1, area1) = True Then
                        If sigleKJAreaFormula <> "" Then
                            sigleKJAreaFormula &= "+"
                        End If
                        ' In this branch a rectangular hole is deducted as length1*width1, and any
                        ' other hole by the area1 that CalcArea returned.
                        totaKJArea += length1 * width1
                        sigleKJAreaFormula &= CTDbl(length1 / 1000) & "*" & CTDbl(width1 / 1000)
                    Else
                        If sigleKJAreaFormula <> "" Then
                            sigleKJAreaFormula &= "+"
                        End If
                        totaKJArea += area1
                        sigleKJAreaFormula &= CTDbl(area1 / 1000 / 1000)
                    End If
                Next


                ' The formula shows the gross area before the holes are subtracted from area on
                ' the next step.
                formula = formula & CTDbl(area / 1000 / 1000) & "-(" & sigleKJAreaFormula & ")"


                area -= totaKJArea
            Else
                formula = formula & CTDbl(area / 1000 / 1000)
            End If

        End If
    End Function


    ''' <summary>
    ''' Sums the plan area shared by the board outline and each trench's largest-area outline, and
    ''' records the id of each trench that has an overlap.
    ''' </summary>
    Private Function GetTrenchArea(ByVal colCrossTrench As Collection,
        ByVal ldmAreaGraphy As GraphicsBlock, ByRef col3DCheckId As Collection) As Double
        If colCrossTrench Is Nothing OrElse colCrossTrench.Count = 0 Then Return 0
        If ldmAreaGraphy Is Nothing Then
            Return 0
        End If
        Dim res As Double = 0
        For i As Integer = 1 To colCrossTrench.Count
            ' An exception while handling one trench skips that trench only, and the totals for
            ' the others remain.
            Try
                Dim tc As GraphicsBlock = Nothing

                ' Only the largest-area outline of each trench element is compared with the board.
                tc = CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, colCrossTrench(i))

                If tc Is Nothing Then Continue For
                Dim obj As GraphicsBlock() = Nothing
                OverlayClass.GetOverGraphy(CadObj, ldmAreaGraphy, tc, obj)
                If obj Is Nothing Then Continue For
                For Each c As GraphicsBlock In obj
                    res += c.CalcArea
                Next
                If col3DCheckId.Contains(colCrossTrench(i).Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(colCrossTrench(i).Id.IntegerValue, colCrossTrench(i).Id.IntegerValue.ToString)
                End If

            Catch ex As Exception

            End Try
        Next
        Return res
    End Function

    ''' <summary>
    ''' Sums the plan overlap between the current board and each SBJC element whose height range
    ''' meets it. Only overlaps larger than condition are counted, and the ids of counted elements
    ''' are recorded.
    ''' </summary>
    Private Function GetSBJCArea(ByVal colCrossSBJC As Collection,
                                 ByVal condition As Double, ByRef col3DCheckId As Collection) As Double
        Dim res As Double = 0
        If colCrossSBJC Is Nothing OrElse colCrossSBJC.Count = 0 Then
            Return res
        End If

        Dim ldmUpHeight As Double = 0
        Dim ldmDownHeight As Double = 0
        ' The heights and plan outline come from curEle, the current board, rather than from a
        ' parameter.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, ldmUpHeight, ldmDownHeight)
        Dim lastLDMGraphy As GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, lastLDMGraphy)
        If lastLDMGraphy Is Nothing Then

            Return 0
        End If

        For Each ld As Element In colCrossSBJC
            Dim tmpComp As GraphicsBlock = Nothing
            Dim upHeight As Double = 0
            Dim downHeight As Double = 0

            MemoryProperDataClass.GetDLCTUpDownHeight(m_doc, m_app, ld, upHeight, downHeight)
            ' Heights are converted with CInt before the crossing test. An element whose bottom
            ' lies within 20 of the board top also counts, a wider tolerance than the 5 used for
            ' walls.
            If BaseGraphy.IsCross(CInt(ldmUpHeight), CInt(ldmDownHeight), CInt(upHeight), CInt(downHeight)) = True _
             OrElse Math.Abs(downHeight - ldmUpHeight) < 20 Then
                ' The element's lowest outline is the one compared with the board.
                tmpComp = CalcGeometry2D.GetLowestTopestAreaGraphy(m_doc, m_app, ld).lowestGraphy
                If tmpComp Is Nothing Then Continue For
                Dim obj As GraphicsBlock() = Nothing
                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, lastLDMGraphy, tmpComp, obj)
                If obj Is Nothing Then Continue For
                Dim lastArea As Double = 0
                For Each c As GraphicsBlock In obj
                    lastArea += c.CalcArea
                Next
                ' The test is strict: with condition 0, any positive overlap is added, while a
                ' total exactly equal to condition is dropped.
                If lastArea > condition Then
                    res += lastArea
                    If col3DCheckId.Contains(ld.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(ld.Id.IntegerValue, ld.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next
        Return res
    End Function

End Class
