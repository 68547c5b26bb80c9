' Measures how much of one pole's outline, within one level band, is covered by slabs, girders,
' stairs, other poles and similar members, and adds the covered amounts into the caller's ByRef
' totals. The pole's band is first clipped to a window above zcDownHeight, and also above
' downHeight when isUltra is set. Each crossing pole is then turned into stacked height segments,
' with an alternating two-style split for elements that Judgement.IsGZZMYC accepts. Each outline
' line from TransAreaobjToLineObj is passed with those segments to
' GetLevelLineGraphyWithGirderAndBoard, and the returned overlaps are grouped by
' OrderAreaGraphysByElevation, de-duplicated by GetOrderObjParamWithoutRepeat and sorted into
' totals by PlugInType class name. The second list that call fills is used only to subtract slab
' overlaps from boardArea.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' The area outputs and col3DCheckId are ByRef accumulators that this method only adds to, or
    ''' subtracts from in the case of boardArea, and never resets. Callers must zero the totals and
    ''' pass a non-Nothing col3DCheckId before the first call. wallGirderBoardLineParam may be
    ''' Nothing and is created here.
    ''' </summary>
    Private Sub GetGZZMYCModuleOverGirderAndBoardArea(ByVal pole As Element, ByVal poleLg As LevelAreaGraphy, _
                                                      ByVal mbGirderCondition As Double, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, _
                                                      ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossPole As Collection, ByVal colCrossStairs As Collection, _
                                                      ByVal isCalcBoardEdgeOverlay As Boolean, ByVal isCalcGirderEdgeOverlay As Boolean, _
                                                      ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal upCondition As Double, ByVal wallLineParam As List(Of OverObjClass), _
                                                      ByVal colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), _
                                                      ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, _
                                                      ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef poleArea As Double, ByRef col3DCheckId As Collection)
        Dim juge As Judgement = New Judgement()
        Dim polecrosscount As Integer
        Dim upDownCrossCount As Integer

        ' Nothing is computed unless at least one of the five crossing collections holds members;
        ' with all of them empty or Nothing, the outputs are left untouched.
        If (Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse _
            (Not colCrossStairs Is Nothing AndAlso colCrossStairs.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse _
            (Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count <> 0) Then
            Dim tempUpHeight As Integer
            Dim tempDownHeight As Integer
            ' Working copies of the band, so the clipping below does not change poleLg; they are
            ' held as Integer values.
            tempUpHeight = poleLg.upheight
            tempDownHeight = poleLg.downheight
            Dim colPoleAreaLineObj As Collection = TransAreaobjToLineObj(poleLg.areaGraphy)

            ' Keeps only the part of the band below zcDownHeight + upCondition, and a band
            ' starting at or above that limit contributes nothing. Example: zcDownHeight 3000 and
            ' upCondition 500 turn a band of 2800–4000 into 2800–3500, while a band starting at
            ' 3600 exits.
            If tempDownHeight < (Me.zcDownHeight + upCondition) Then
                If tempUpHeight - Me.zcDownHeight > upCondition Then
                    tempUpHeight = Me.zcDownHeight + upCondition
                End If
            Else
                Exit Sub
            End If

            ' In ultra mode the band is also clipped from below at downHeight + ultraCondition.
            ' Example: with that limit at 3600, a band whose top is at or below 3600 exits, and a
            ' band of 3000–4200 becomes 3600–4200.
            If isUltra Then
                If tempUpHeight <= downHeight + ultraCondition Then
                    Exit Sub
                Else
                    If tempDownHeight <= downHeight + ultraCondition Then
                        tempDownHeight = downHeight + ultraCondition
                    End If
                End If
            End If
            ' Created here because the list is passed on to GetLevelLineGraphyWithGirderAndBoard,
            ' and through ByRef the caller's reference receives the new instance.
            If wallGirderBoardLineParam Is Nothing Then
                wallGirderBoardLineParam = New List(Of OverObjClass)
            End If
            ' colLevelposPole collects the height segments of crossing poles as LevelAreaGraphy
            ' entries, so the overlap search below sees each pole as stacked slices with their own
            ' outlines.
            If (Not colPoleAreaLineObj Is Nothing) AndAlso (colPoleAreaLineObj.Count <> 0) Then
                Dim colLevelposPole As Collection = New Collection()
                If (Not colCrossPole Is Nothing) AndAlso (colCrossPole.Count <> 0) Then

                    For Each polegrp As Element In colCrossPole
                        Dim poleUpHeight As Integer = 0
                        Dim poleDownHeight As Integer = 0
                        ' Each crossing pole's absolute top and bottom are compared with the
                        ' clipped band, and poles outside it are skipped entirely.
                        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, polegrp, poleUpHeight, poleDownHeight)
                        Dim crossFlg As Integer = 0
                        If BaseGraphy.IsCross(tempUpHeight, tempDownHeight, poleUpHeight, poleDownHeight, crossFlg) Then

                            Dim areaObj As CadLib.GraphicsBlock = Nothing
                            ' Poles whose area outline cannot be obtained are skipped and add no
                            ' segment.
                            Dim bRet As Boolean = ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, polegrp, areaObj)
                            If bRet = True Then
                                ' Elements accepted by IsGZZMYC are split into alternating slices
                                ' with two different outlines; other poles take the Else branch.
                                If juge.IsGZZMYC(m_doc, polegrp, areaObj) Then
                                    ' Any exception while reading parameters or building outlines
                                    ' is caught and ignored, so such a pole contributes no slices,
                                    ' or only those added before the failure.
                                    Try
                                        Dim poleLen As Double = poleUpHeight - poleDownHeight
                                        ' Each parameter is looked up on the element type first,
                                        ' but the fallback differs: this first offset falls back
                                        ' to a second type parameter, while the other values fall
                                        ' back to the same name on the instance.
                                        Dim gzzmycLen1 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "模板样式1位置的偏差量")
                                        If gzzmycLen1 Is Nothing Then
                                            gzzmycLen1 = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "模板样式2位置的偏差量")
                                        End If
                                        Dim gzzmycLen2 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "接地柜式2样式位置的偏差量")
                                        If gzzmycLen2 Is Nothing Then
                                            gzzmycLen2 = RevitLib.RevitVersionClass.GetElemParameter(polegrp, "接地柜式2样式位置的偏差量")
                                        End If
                                        Dim gzzmycSt1Len1 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "接地柜模板1样式1Z轴方向模板长度")
                                        If gzzmycSt1Len1 Is Nothing Then
                                            gzzmycSt1Len1 = RevitLib.RevitVersionClass.GetElemParameter(polegrp, "接地柜模板1样式1Z轴方向模板长度")
                                        End If

                                        Dim gzzmycSt1Len2 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "接地柜模板1样式1Z轴方向长度")
                                        If gzzmycSt1Len2 Is Nothing Then
                                            gzzmycSt1Len2 = RevitLib.RevitVersionClass.GetElemParameter(polegrp, "接地柜模板1样式1Z轴方向长度")
                                        End If

                                        Dim gzzmycSt2Len1 As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(polegrp.GetTypeId()), "接地柜模板2样式1Z轴方向模板长度")
                                        If gzzmycSt2Len1 Is Nothing Then
                                            gzzmycSt2Len1 = RevitLib.RevitVersionClass.GetElemParameter(polegrp, "接地柜模板2样式1Z轴方向模板长度")
                                        End If
                                        ' Values are converted from Revit's internal feet to
                                        ' millimetres (1 ft = 304.8 mm) and rounded to whole
                                        ' numbers by CInt before being stored as Double. Example:
                                        ' 0.5 ft gives 152.4, which is stored as 152.
                                        Dim gzzmycSt1W As Double = CInt(gzzmycLen1.AsDouble() * 304.8)
                                        Dim gzzmycSt2W As Double = CInt(gzzmycLen2.AsDouble() * 304.8)

                                        Dim gzzmycSt1L1 As Double = CInt(gzzmycSt1Len1.AsDouble() * 304.8)
                                        Dim gzzmycSt1L2 As Double = CInt(gzzmycSt1Len2.AsDouble() * 304.8)
                                        Dim gzzmycSt2L1 As Double = CInt(gzzmycSt2Len1.AsDouble() * 304.8)

                                        ' The first outline comes from ConstructGZZMYCAreaObj
                                        ' using both offsets and the style-1 template length, and
                                        ' the second from ConstructPoleAreaObj using only the two
                                        ' offsets; the slices alternate between them.
                                        Dim gzzmycSt1Area As CadLib.GraphicsBlock = ConstructGZZMYCAreaObj(m_doc, polegrp, gzzmycSt1W, gzzmycSt2W, gzzmycSt1L1, 0)
                                        Dim gzzmycSt2Area As CadLib.GraphicsBlock = ConstructPoleAreaObj(polegrp, gzzmycSt1W, gzzmycSt2W)
                                        Dim tempLine As LevelAreaGraphy
                                        ' areaUphight is the bottom of the next slice and starts
                                        ' at the pole bottom. The loop runs only while the
                                        ' combined slice height is positive, so if the two lengths
                                        ' sum to zero or less, no slices are added.
                                        Dim areaUphight As Double = poleDownHeight
                                        Do While poleUpHeight > areaUphight AndAlso gzzmycSt1L2 + gzzmycSt2L1 > 0
                                            ' Each pass lays a style-1 slice of height gzzmycSt1L2
                                            ' and then a style-2 slice of height gzzmycSt2L1, and
                                            ' a slice that would pass the pole top is cut there
                                            ' and ends the loop. Example: a pole from 0 to 3000
                                            ' with lengths 1000 and 500 gives 0–1000, 1000–1500,
                                            ' 1500–2500 and a cut slice of 2500–3000.
                                            If poleUpHeight > areaUphight + gzzmycSt1L2 Then
                                                tempLine = New LevelAreaGraphy()
                                                tempLine.areaGraphy = gzzmycSt1Area
                                                tempLine.downheight = areaUphight
                                                tempLine.upheight = areaUphight + gzzmycSt1L2
                                                tempLine.elem = polegrp
                                                colLevelposPole.Add(tempLine)
                                                areaUphight = areaUphight + gzzmycSt1L2
                                            Else
                                                Dim tempLine1 As LevelAreaGraphy = New LevelAreaGraphy()
                                                tempLine1.areaGraphy = gzzmycSt1Area
                                                tempLine1.downheight = areaUphight
                                                tempLine1.upheight = poleUpHeight
                                                tempLine1.elem = polegrp
                                                colLevelposPole.Add(tempLine1)
                                                Exit Do
                                            End If
                                            If poleUpHeight > areaUphight Then
                                                If poleUpHeight > areaUphight + gzzmycSt2L1 Then
                                                    Dim tempLine2 As LevelAreaGraphy = New LevelAreaGraphy()
                                                    tempLine2.areaGraphy = gzzmycSt2Area
                                                    tempLine2.downheight = areaUphight
                                                    tempLine2.upheight = areaUphight + gzzmycSt2L1
                                                    tempLine2.elem = polegrp
                                                    colLevelposPole.Add(tempLine2)
                                                    areaUphight = areaUphight + gzzmycSt2L1
                                                Else
                                                    Dim tempLine1 As LevelAreaGraphy = New LevelAreaGraphy()
                                                    tempLine1.areaGraphy = gzzmycSt2Area
                                                    tempLine1.downheight = areaUphight
                                                    tempLine1.upheight = poleUpHeight
                                                    tempLine1.elem = polegrp
                                                    colLevelposPole.Add(tempLine1)
                                                    Exit Do
                                                End If
                                            Else
                                                Exit Do
                                            End If
                                        Loop
                                    Catch ex As Exception

                                    End Try
                                Else
                                    ' A pole that is not split becomes a single segment from its
                                    ' own bottom to its own top with its full outline, not clipped
                                    ' to the band.
                                    Dim tempLine As LevelAreaGraphy = New LevelAreaGraphy()
                                    tempLine.areaGraphy = areaObj
                                    tempLine.downheight = poleDownHeight
                                    tempLine.upheight = poleUpHeight
                                    tempLine.elem = polegrp
                                    colLevelposPole.Add(tempLine)
                                End If

                            End If

                        End If
                    Next
                End If
                Dim colFilterCatory As Collection = New Collection()
                colFilterCatory.Add("墙", "墙")
                colFilterCatory.Add("外建筑墙", "外建筑墙")
                colFilterCatory.Add("预留孔", "预留孔")
                colFilterCatory.Add("楼板", "楼板")
                colFilterCatory.Add("蓄水池", "蓄水池")
                colFilterCatory.Add("现浇板", "现浇板")
                colFilterCatory.Add("梁", "梁")
                colFilterCatory.Add("砼梁", "砼梁")
                colFilterCatory.Add("钢梁", "钢梁")
                colFilterCatory.Add("钢支撑", "钢支撑")
                Dim colOverFilterCatory As Collection = New Collection()
                colOverFilterCatory.Add("砼梁", "砼梁")
                colOverFilterCatory.Add("砼次梁", "砼次梁")
                colOverFilterCatory.Add("钢梁", "钢梁")
                colOverFilterCatory.Add("钢次梁", "钢次梁")
                colOverFilterCatory.Add("砼支撑", "砼支撑")
                Dim colOverFilterTemp As Collection = New Collection()
                colOverFilterTemp.Add("砼板")
                Dim colEdgeOverClass As Collection = New Collection()
                colEdgeOverClass.Add("钢柱", "钢柱")
                polecrosscount = 0
                ' Each outline line of the pole is handled on its own, and the overlap lengths
                ' found for it are multiplied by the crossing count and summed into the totals.
                For Each item As CadLib.GraphicsBlock In colPoleAreaLineObj
                    polecrosscount += 1

                    Dim wallEleVate As List(Of OverObjClass) = Nothing
                    ' The call returns the girder, slab and other overlapping objects for this
                    ' line, using the clipped band and the pole segments built above. It also
                    ' fills wallEleVate through ByRef with the list used for the slab deduction
                    ' further down. wallEleVate is set to Nothing on each pass, so a list from the
                    ' previous line cannot carry over.
                    Dim wallGirderBoard As List(Of OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, item, tempUpHeight, tempDownHeight, wallLineParam, colLevelposPole, colLJYParam, colCrossFloor, colCrossGirder,
                                            colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, _
                                            isCalcGirderEdgeOverlay, wallGirderBoardLineParam, wallEleVate)
                    ' Overlaps are grouped by elevation, and each group is then reduced against
                    ' this line by GetOrderObjParamWithoutRepeat before counting; empty groups are
                    ' skipped.
                    Dim orderedWall As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(wallGirderBoard)
                    If (Not orderedWall Is Nothing) Then
                        For Each wgitem As List(Of OverObjClass) In orderedWall
                            If wgitem.Count = 0 Then
                                Continue For
                            End If
                            Dim wallGirderBoardTemp As List(Of OverObjClass) = Nothing
                            GetOrderObjParamWithoutRepeat(item, wgitem, wallGirderBoardTemp)
                            If (Not wallGirderBoardTemp Is Nothing) AndAlso (wallGirderBoardTemp.Count > 0) Then
                                For Each temp As OverObjClass In wallGirderBoardTemp
                                    ' Entries with id 0 have no element to look up and are
                                    ' skipped.
                                    If temp.id = 0 Then
                                        Continue For
                                    End If
                                    ' The class name is read from the element's PlugInType value,
                                    ' and the exact string comparisons below depend on it.
                                    Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(temp.id)), m_doc, "PlugInType")
                                    upDownCrossCount = 0
                                    ' Only overlaps whose own height range crosses the clipped
                                    ' band count, and IsCross writes the multiplier applied to the
                                    ' overlap length.
                                    If BaseGraphy.IsCross(tempUpHeight, tempDownHeight, temp.upHeight, temp.downHeight, upDownCrossCount) Then
                                        ' The branches are tested in order and the first match
                                        ' wins, so an object is added to one total at most. An
                                        ' LJY-priority or StairsLanding element is caught before
                                        ' the 钢柱 check, and priority 3 is the last case, for
                                        ' rfqGirderArea. An object matching no branch is not added
                                        ' to any total but is still recorded below.
                                        If classname = "砼板" Then
                                            boardArea = boardArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf classname = "砼梁" OrElse classname = "砼次梁" OrElse classname = "钢梁" OrElse classname = "钢次梁" OrElse _
                                            classname = "砼支撑" Then
                                            girderArea = girderArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf classname = "构造柱" Then
                                            jclArea = jclArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf temp.priority = ID_Priority.LJY Then
                                            ljyArea = ljyArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf TypeOf m_doc.GetElement(New ElementId(temp.id)) Is StairsLanding Then
                                            stairsArea = stairsArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf classname = "钢柱" Then
                                            poleArea = poleArea + temp.obj.CalcLen() * upDownCrossCount
                                        ElseIf (temp.priority = 3) Then
                                            rfqGirderArea = rfqGirderArea + temp.obj.CalcLen() * upDownCrossCount
                                        End If
                                        ' col3DCheckId is keyed by the id string, so each element
                                        ' id is stored once across all lines and across calls that
                                        ' share the collection.
                                        If col3DCheckId.Contains(temp.id.ToString()) = False Then
                                            col3DCheckId.Add(temp.id, temp.id.ToString())
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    ' The second list is processed the same way, but only 砼板 entries are used, and
                    ' their overlap is subtracted from boardArea. Nothing found here is recorded
                    ' in col3DCheckId.
                    Dim orderWalls As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(wallEleVate)
                    If Not orderWalls Is Nothing AndAlso orderWalls.Count > 0 Then
                        For Each wallitem As List(Of OverObjClass) In orderWalls
                            If wallitem.Count = 0 Then
                                Continue For
                            End If
                            Dim wallTemp As List(Of OverObjClass) = Nothing
                            GetOrderObjParamWithoutRepeat(item, wallitem, wallTemp)
                            If Not wallTemp Is Nothing AndAlso wallTemp.Count > 0 Then
                                For Each tempWall As OverObjClass In wallTemp
                                    If tempWall.id = 0 Then
                                        Continue For
                                    End If
                                    Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tempWall.id)), m_doc, "PlugInType")
                                    If classname = "砼板" Then
                                        upDownCrossCount = 0
                                        If BaseGraphy.IsCross(tempUpHeight, tempDownHeight, tempWall.upHeight, tempWall.downHeight, upDownCrossCount) Then
                                            ' When the entry spans more than 1000 in height, the
                                            ' IsCross multiplier is replaced by the value
                                            ' GetBoardPlyByType returns for the element before the
                                            ' subtraction.
                                            If Math.Abs(tempWall.upHeight - tempWall.downHeight) > 1000 Then
                                                upDownCrossCount = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(tempWall.id)))
                                            End If
                                            boardArea = boardArea - tempWall.obj.CalcLen() * upDownCrossCount
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    End If


                Next

            End If
        End If
    End Sub
End Class
