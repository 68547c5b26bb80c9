' Works out a board base-layer value for an interior wall finish: board lengths times their
' overlap with the finish's height band, divided by the wall line length less any column width.
' The wall line is cut around crossing columns and then split against crossing floors and girders.
' The resulting lines are grouped by elevation and flattened into four-value records. A first pass
' adds the board overlaps inside the height band. A second pass subtracts overlaps for the
' crossing floors that the split step returns.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports BaseControlLib.ConstData
Imports BaseControlLib.EPWnd_Manager
Imports BaseControlLib.FormManagerClass
Imports BaseControlLib.PictureBoxControlClass
Imports BaseControlLib.UserControlClass
Imports CadLib
Imports CadLib.CurveDraw
Imports CadLib.FmGraphy
Imports CadLib.FrameMath
Imports CadLib.GraphicsMath
Imports CadLib.Revision_Line
Imports CadLib.RulesMathWall
Imports ComponentProper.MemoryComponentPropertyClass
Imports ElevationLib
Imports CPTCalc.LogicMath_Runli
Imports CPTCalc.QmMath_Runli

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    '获取内墙面防水板基层面积
    Private Function GetNQMBoardPly1(nqmDecorate As Element, poleOrWallAreaGraphy As GraphicsBlock,
                                lineGraphy As GraphicsBlock, mbGirderCondition As Double, colCrossFloor As Collection,
                                 colCrossGirder As Collection, colCrossPole As Collection, isCalcEdgeOverlay As Boolean,
                                ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                wallOrPoleLineParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double

        ' The method gives up only when both the floor and the girder collections are missing or
        ' empty; either one alone is enough to go on.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Return 0
            End If
        End If
        ' myMinZ and myMaxZ, set by the next call, form the height band that every later overlap
        ' test measures against.
        Dim myMinZ As Integer = 0, myMaxZ As Integer = 0 '湿贴高度
        Call MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, nqmDecorate, myMinZ, myMaxZ)
        ' Traced as written: with myMinZ 3000, myMaxZ 1000 and ultraCondition 500, the test 3000
        ' <= 1500 fails, so the band top becomes 1500; with myMinZ 1200 the method returns 0.
        If isUltra Then
            If myMinZ <= myMaxZ + ultraCondition Then
                '超过湿贴高度不计算防水板基层构造层  日期：2016年6月27日 10:46:32
                Return 0
            Else
                myMaxZ += ultraCondition
            End If
        End If
        Dim poleLineGraphy As GraphicsBlock = Nothing '墙线
        ' A line passed in by the caller is used as is, and the element's own wall line is looked
        ' up only when none is given.
        If lineGraphy IsNot Nothing Then
            poleLineGraphy = lineGraphy
        Else
            poleLineGraphy =
                MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, nqmDecorate) '墙线
        End If
        ' Returning here also keeps poleLineGraphy non-null for the length division at the end.
        If poleLineGraphy Is Nothing Then Return 0
        '尺寸参数集合
        Dim sizeParamNames As New Collection
        '墙高度，顶高度，底高度
        sizeParamNames.Add(SizeParamName, SizeParamName)
        '墙厚
        sizeParamNames.Add(ThickSizenameParamName, ThickSizenameParamName)
        '板厚
        sizeParamNames.Add(GirderthicknessParamName, GirderthicknessParamName)

        '名称参数集合
        Dim nameParamNames As New Collection
        '板类型
        nameParamNames.Add(CurveTypeParamName, CurveTypeParamName)

        ' poleWidth is set by the column step below and later taken off the wall length used as
        ' the divisor.
        Dim poleWidth As Double = 0
        '生成"墙"类型的线集合
        '1. poleLineGraphy与柱相交的处理，条件：(当柱宽度/柱长度)<= 40% 相交等大、大于延伸，小于为回退
        wallOrPoleLineParam = GetPoleOverLineGraphy(nqmDecorate, poleLineGraphy, myMinZ, myMaxZ,
                                                    colCrossPole, poleWidth)

        ' Receives the crossing floors from the split call; the second pass subtracts their board
        ' overlaps.
        Dim ordNQMCrossFloors As Collection = Nothing
        Dim lineGraphyParamsWithGirder =
                GetLevelLineGraphyWithGirderAndBoard(nqmDecorate, poleOrWallAreaGraphy, 1, 0, poleLineGraphy,
                                                     wallOrPoleLineParam, colCrossFloor, Nothing, isCalcEdgeOverlay,
                                                     Nothing, ordNQMCrossFloors)
        '图元信息集合：生成"墙"类型的线集合
        Dim ordFullLineGraphs =
                OrderLineGraphysByElevation(lineGraphyParamsWithGirder)
        ' Holds the sum of line length times overlap height, so it grows as length times height,
        ' not as length alone.
        Dim boardPlyLen As Double = 0
        If ordFullLineGraphs IsNot Nothing Then
            For Each ordLines As Collection In ordFullLineGraphs
                If ordLines.Count = 0 Then Continue For
                ' Each line becomes four consecutive entries: graphics, upper height, lower
                ' height, element id. The Step 4 loops below read them back at offsets i to i+3.
                Dim columnResults As New Collection
                For Each lineParam As LevelLineGraphy In ordLines
                    columnResults.Add(lineParam.lineGraphy)
                    columnResults.Add(lineParam.upheight)
                    columnResults.Add(lineParam.downheight)
                    columnResults.Add(lineParam.elem.Id.IntegerValue)
                Next
                Dim ordLineParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(poleLineGraphy, sizeParamNames, nameParamNames, columnResults, ordLineParam)
                If ordLineParam Is Nothing OrElse ordLineParam.Count <= 0 Then Continue For
                ' Collection indexes start at 1, so i runs 1, 5, 9 and so on over the four-value
                ' records.
                For i As Integer = 1 To ordLineParam.Count Step 4
                    ' An id of 0 has no element to look up, so that record is skipped.
                    If ordLineParam(i + 3) = 0 Then Continue For
                    Dim classType As String = MemoryProperDataClass.GetComponentClassName(
                                    PubModule.m_doc.GetElement(New ElementId(CInt(ordLineParam(i + 3)))),
                                    PubModule.m_doc, CurveTypeString)
                    Dim shuntMyMinZ As Integer = 0
                    ' The overlap height comes back in shuntMyMinZ. Example: a 3000-long board
                    ' line overlapping the band by 1200 adds 3,600,000.
                    If IsCross(myMinZ, myMaxZ, CInt(ordLineParam(i + 1)), CInt(ordLineParam(i + 2)), shuntMyMinZ) Then
                        If classType = BoardName Then
                            boardPlyLen += (CType(ordLineParam(i), GraphicsBlock).CalcLen * shuntMyMinZ)
                            ' The board id is recorded once even when several of its lines add
                            ' length, because the collection is keyed by the id text.
                            If QM3DCheckIdClass.colBoard.Contains(ordLineParam(i + 3).ToString) = False Then '防止生成重复的板数据

                                QM3DCheckIdClass.colBoard.Add(ordLineParam(i + 3), ordLineParam(i + 3).ToString)
                            End If
                        ElseIf classType = GirderName OrElse classType = RoomName OrElse classType = CurveTypeStringYb OrElse
                          classType = WallName OrElse classType = FootBeamName Then
                        End If
                    End If
                Next
            Next
        End If
        ' The second pass repeats the grouping and flattening on the crossing floors, but it
        ' subtracts instead of adding.
        Dim quanluoColl As Collection
        quanluoColl = OrderLineGraphysByElevation(ordNQMCrossFloors)
        If quanluoColl IsNot Nothing AndAlso quanluoColl.Count > 0 Then
            For Each ordLines As Collection In quanluoColl
                If ordLines.Count = 0 Then Continue For
                Dim columnResults As New Collection
                For Each lineParam As LevelLineGraphy In ordLines
                    columnResults.Add(lineParam.lineGraphy)
                    columnResults.Add(lineParam.upheight)
                    columnResults.Add(lineParam.downheight)
                    columnResults.Add(lineParam.elem.Id.IntegerValue)
                Next
                Dim ordLineParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(poleLineGraphy, sizeParamNames, nameParamNames, columnResults,
                                              ordLineParam)
                If ordLineParam Is Nothing OrElse ordLineParam.Count <= 0 Then Continue For
                For i As Integer = 1 To ordLineParam.Count Step 4
                    If ordLineParam(i + 3) = 0 Then Continue For
                    Dim strClassType As String = MemoryProperDataClass.GetComponentClassName(
                                PubModule.m_doc.GetElement(New ElementId(CInt(ordLineParam(i + 3)))),
                                PubModule.m_doc, CurveTypeString)
                    If strClassType = BoardName Then

                        Dim cross As Integer = 0
                        If IsCross(myMinZ, myMaxZ, CInt(ordLineParam(i + 1)), CInt(ordLineParam(i + 2)), cross) Then
                            ' A floor spanning more than 1000 in height subtracts the board
                            ' thickness from its type, not its overlap. Upper 3000 and lower 0
                            ' differ by 3000, so the thickness is used.
                            If Math.Abs(ordLineParam(i + 1) - ordLineParam(i + 2)) > 1000 Then
                                cross = MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc,
                                                                                PubModule.m_doc.GetElement(
                                                                                    New ElementId(
                                                                                        CInt(ordLineParam(i + 3)))))
                            End If
                            boardPlyLen -= (CType(ordLineParam(i), GraphicsBlock).CalcLen * cross)
                        End If
                    End If
                Next
            Next
        End If
        ' Example: a sum of 3,600,000 over a 4000 wall line with 400 of column width gives
        ' 3,600,000 / 3600 = 1000.
        Dim calcPlyLen As Double = poleLineGraphy.CalcLen - poleWidth
        ' A zero or negative net length returns 0 rather than dividing by it.
        If calcPlyLen > 0 Then
            Return boardPlyLen / calcPlyLen
        Else
            Return 0
        End If

    End Function

End Class
