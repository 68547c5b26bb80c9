' Builds a drawing-formula string that labels window positions, merging windows that sit within
' one unit of each other into one counted label, and measures how much of a wall-decoration
' element's height band is covered by boards and pole-type members. The area routine groups level
' lines by elevation and orders each group with GetOrderObjParamWithoutRepeat. It then adds each
' line's length times its overlap height into boardArea or girderArea. A second pass over
' mbColWallLineParam subtracts board overlap from boardArea. The final boardArea is divided by the
' element's line length to give boardPly.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.ModelSpaceData
Imports CadLib
Imports Func
Imports CommonLib
Imports ReportCommonLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
    '通过图块名称和旋转角度获取窗户公式
    Private Function ReturnWindowFormula(windowParam As Collection) As String
        ' An empty string is returned for a missing collection, and also when it has no entries.
        Dim resStr As String = ""
        If windowParam Is Nothing Then
            Return ""
        End If
        '将数组中的数据按照同名坐标组合,不同坐标相加
        Dim tempArrx As Double() = Nothing
        Dim tempArry As Double() = Nothing
        ' windowParam holds five items per window, and only the second and fourth of each group
        ' are kept, as x and y. A collection with 10 items yields two points.
        For loop1 = 1 To windowParam.Count Step 5
            If tempArrx Is Nothing Then
                ReDim tempArrx(0)
            Else
                ReDim Preserve tempArrx(tempArrx.Length)
            End If
            tempArrx(tempArrx.Length - 1) = windowParam(loop1 + 1)
            If tempArry Is Nothing Then
                ReDim tempArry(0)
            Else
                ReDim Preserve tempArry(tempArry.Length)
            End If
            tempArry(tempArry.Length - 1) = windowParam(loop1 + 3)
        Next
        If tempArrx Is Nothing Then
            Return ""
        End If

        '将相同的坐标合并,并记录有几个相同的
        Dim cnt As Integer = 1
        ' Zero marks a point already merged into an earlier one. Such a point is skipped as the
        ' outer point and produces no text.
        For loop1 = 0 To tempArrx.Length - 1
            Dim orgx As Double = tempArrx(loop1)
            Dim orgy As Double = tempArry(loop1)
            For loop2 = loop1 + 1 To tempArrx.Length - 1
                If tempArrx(loop1) = 0 Or tempArry(loop1) = 0 Then
                    Continue For
                End If
                ' Points closer than one unit on both axes count as the same place. With (1000.4,
                ' 2000), (1000, 2000.5) and (3000, 2000), the first absorbs the second, giving cnt
                ' 2, and the third stays alone.
                If Math.Abs(orgx - tempArrx(loop2)) < 1 And Math.Abs(orgy - tempArry(loop2)) < 1 Then
                    cnt = cnt + 1
                    tempArrx(loop2) = 0
                    tempArry(loop2) = 0
                End If
            Next
            ' A lone point gives one located label with no count. Coordinates are divided by 1000,
            ' so 3000 is written as 3.
            If cnt = 1 Then
                If orgx = 0 Then
                Else
                    '只定位不累加
                    resStr = resStr & "DW|H2;" & CTDbl(orgx / 1000) & ";" & CTDbl(orgy / 1000) & ";%%u5e73;"
                End If
            Else
                ' A merged point adds the count as a second small text at the first point's
                ' position, for example 2 in the case above.
                If orgx = 0 Then
                Else
                    '两个小数字上下放置，间距,角度0
                    resStr = resStr & "DW|H2;" & CTDbl(orgx / 1000) & ";" & CTDbl(orgy / 1000) & ";G2.4;" & cnt & "%%u6837,|H2;;;%%u5e73"
                End If
            End If
            ' cnt is shared by every outer iteration, so it must be reset here.
            cnt = 1
        Next
        Return resStr
    End Function
    '计算墙面材料表线段的高度
    Private Sub GetLineDecorateUpDownheight(doc As Document, attachWall As Element, deco As Element, ByRef upheight As Double, ByRef downheight As Double)
        Dim attachHeightup As Double = 0
        Dim attachHeightdown As Double = 0
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, attachWall, attachHeightup, attachHeightdown)
        Dim decoHeightup As Double = 0
        Dim decoHeightdown As Double = 0
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, deco, decoHeightup, decoHeightdown)
        ' The result is the overlap of the two vertical ranges: the lower top and the higher
        ' bottom. Ranges that do not overlap leave upheight below downheight.
        upheight = Math.Min(attachHeightup, decoHeightup)
        downheight = Math.Max(attachHeightdown, decoHeightdown)
    End Sub

    Private Sub GetPoleBWOverGirderAndBoardArea(bwElem As Element, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, isCalcEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double,
                                                wallLineParam As Collection, ByRef wallGirderBoardLineParam As Collection, ByRef boardArea As Double, ByRef boardPly As Double, ByRef girderArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' Nothing is measured only when both the floor and the girder collections are empty or
        ' missing.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Exit Sub
            End If
        End If
        ' These hold the element's top and bottom and define the band that every later overlap is
        ' measured against.
        Dim maxHeight As Integer = 0
        Dim minheight As Integer = 0
        '计算端头板的高度
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, bwElem, maxHeight, minheight)
        If isUltra = True Then '端头板长取到超高部位
            ' With isUltra, only the part above minheight plus ultraCondition counts. For example,
            ' heights 4000 and 0 with ultraCondition 3600 leave a 400-high band, while a top at
            ' 3600 or below ends the routine.
            If maxHeight <= minheight + ultraCondition Then
                Exit Sub
            Else
                minheight = minheight + ultraCondition
            End If
        End If
        ' This keeps the collection from being Nothing when it is passed to the call below.
        ' Existing contents are not cleared.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If

        Dim bwLine As GraphicsBlock
        bwLine = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, bwElem)
        ' Without a line for the element there is no length to measure along or divide by, so
        ' nothing is accumulated.
        If bwLine Is Nothing Then
            Exit Sub
        End If
        ' These keyed collections of component class names are passed as ordering parameters, and
        ' the same two are reused in both passes.
        Dim ColOrderParam As Collection = New Collection
        ColOrderParam.Add(oConst.PoleStr, oConst.PoleStr)
        ColOrderParam.Add(oConst.GirderPoleStr, oConst.GirderPoleStr)

        Dim PoleOrderParam As Collection = New Collection
        PoleOrderParam.Add(oConst.BoardStr, oConst.BoardStr)
        Dim mbColWallLineParam As Collection = Nothing
        ' wallMBLineParam feeds the adding pass. mbColWallLineParam starts as Nothing and is read
        ' later by the subtracting pass.
        Dim wallMBLineParam As Collection = GetLevelLineGraphyWithGirderAndBoard(bwElem, 1, mbGirderCondition, bwLine, wallLineParam, colCrossFloor, colCrossGirder, isCalcEdgeOverlay, wallGirderBoardLineParam, mbColWallLineParam)
        Dim AllLevelLineParam As Collection = OrderLineGraphysByElevation(wallMBLineParam)
        If Not AllLevelLineParam Is Nothing Then
            For Each levelLines As Collection In AllLevelLineParam
                If levelLines.Count = 0 Then
                    Continue For
                End If
                ' Each line is flattened into four items: graphic, top, bottom and element id. The
                ' ordered result is read back in the same layout.
                Dim tempPoleParam As Collection = New Collection
                For Each levelitem In levelLines
                    Dim levelline As LevelLineGraphy = DirectCast(levelitem, LevelLineGraphy)
                    tempPoleParam.Add(levelline.lineGraphy)
                    tempPoleParam.Add(levelline.upheight)
                    tempPoleParam.Add(levelline.downheight)
                    tempPoleParam.Add(levelline.elem.Id.IntegerValue)
                Next
                Dim ResultOrderParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(bwLine, ColOrderParam, PoleOrderParam, tempPoleParam, ResultOrderParam)
                If Not ResultOrderParam Is Nothing AndAlso ResultOrderParam.Count > 0 Then
                    For loop1 = 1 To ResultOrderParam.Count Step 4
                        ' An id of 0 carries no element and is skipped.
                        If ResultOrderParam(loop1 + 3) <> 0 Then
                            Dim componentName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(CInt(ResultOrderParam(loop1 + 3)))), PubModule.m_doc)

                            Dim intersectionHeight As Integer = 0
                            ' IsCross reports whether the line's vertical range meets the element
                            ' band and returns the overlap height. That height times the line
                            ' length gives the area.
                            If BaseGraphy.IsCross(maxHeight, minheight, ResultOrderParam(loop1 + 1), ResultOrderParam(loop1 + 2), intersectionHeight) Then
                                If componentName = oConst.BoardStr Then
                                    ' boardArea and girderArea are ByRef running totals that are
                                    ' added to and never reset here, so values passed in carry
                                    ' through.
                                    boardArea = boardArea + DirectCast(ResultOrderParam(loop1), GraphicsBlock).CalcLen() * intersectionHeight
                                    ' Ids are keyed by their string form, so each board is listed
                                    ' in the check class once, however many lines it contributes.
                                    If Not QM3DCheckIdClass.colBoard.Contains(ResultOrderParam(loop1 + 3).ToString) Then
                                        QM3DCheckIdClass.colBoard.Add(ResultOrderParam(loop1 + 3), ResultOrderParam(loop1 + 3).ToString)
                                    End If
                                ElseIf componentName = oConst.PoleStr OrElse componentName = oConst.fuzhuPoleStr _
                                 OrElse componentName = oConst.banfuzhuStr OrElse componentName = oConst.changfuzhuStr OrElse componentName = oConst.GirderPoleStr Then
                                    ' Any of the five pole-type class names adds to girderArea,
                                    ' and other names add nothing.
                                    girderArea = girderArea + DirectCast(ResultOrderParam(loop1), GraphicsBlock).CalcLen() * intersectionHeight
                                    If Not QM3DCheckIdClass.colgirder.Contains(ResultOrderParam(loop1 + 3).ToString) Then
                                        QM3DCheckIdClass.colgirder.Add(ResultOrderParam(loop1 + 3), ResultOrderParam(loop1 + 3).ToString)
                                    End If

                                End If

                            End If
                        End If
                    Next
                End If
            Next
        End If

        '墙面的材料表里面的梁不算，所以假梁不记录,记录在Param的梁，柱里面
        '计算假梁
        Dim MbElevationLines As Collection = OrderLineGraphysByElevation(mbColWallLineParam)
        If Not MbElevationLines Is Nothing AndAlso MbElevationLines.Count > 0 Then
            For Each mbElevationItem2 As Collection In MbElevationLines
                If mbElevationItem2.Count = 0 Then
                    Continue For
                End If
                ' Uses the same four-item layout as the adding pass.
                Dim temparam As Collection = New Collection
                For Each levelitem2 In mbElevationItem2
                    Dim LevelLineParam As LevelLineGraphy = DirectCast(levelitem2, LevelLineGraphy)
                    temparam.Add(LevelLineParam.lineGraphy)
                    temparam.Add(LevelLineParam.upheight)
                    temparam.Add(LevelLineParam.downheight)
                    temparam.Add(LevelLineParam.elem.Id.IntegerValue)
                Next
                Dim ResultOrderParam2 As Collection = Nothing
                GetOrderObjParamWithoutRepeat(bwLine, ColOrderParam, PoleOrderParam, temparam, ResultOrderParam2)

                If Not ResultOrderParam2 Is Nothing AndAlso ResultOrderParam2.Count > 0 Then
                    For loop1 = 1 To ResultOrderParam2.Count Step 4
                        If ResultOrderParam2(loop1 + 3) = 0 Then
                            Continue For
                        End If
                        Dim componentName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(CInt(ResultOrderParam2(loop1 + 3)))), PubModule.m_doc)
                        ' Only boards are subtracted in this pass.
                        If componentName <> oConst.BoardStr Then
                            Continue For
                        End If
                        Dim intersectionHeight As Integer = 0
                        If BaseGraphy.IsCross(maxHeight, minheight, ResultOrderParam2(loop1 + 1), ResultOrderParam2(loop1 + 2), intersectionHeight) Then
                            ' A board whose range spans more than 1000 uses the value from
                            ' GetBoardPlyByType instead of the overlap height. For example, a
                            ' range of 0 to 1500 differs by 1500 and takes that value.
                            If Math.Abs(ResultOrderParam2(loop1 + 1) - ResultOrderParam2(loop1 + 2)) > 1000 Then
                                intersectionHeight = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(CInt(ResultOrderParam2(loop1 + 3)))))
                            End If
                            ' This subtracts from the running total, so boardArea can end below
                            ' its value on entry.
                            boardArea = boardArea - DirectCast(ResultOrderParam2(loop1), GraphicsBlock).CalcLen() * intersectionHeight
                        End If
                    Next
                End If
            Next
        End If
        ' bwLine is already known to be non-null here. boardPly is the total area over the line
        ' length, so 360000 over 3000 gives 120, and it includes any boardArea passed in.
        If bwLine Is Nothing Then
        Else
            '计算板的层数
            boardPly = boardArea / bwLine.CalcLen
        End If
    End Sub
End Class
