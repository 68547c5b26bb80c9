' Computes how much of a pole's vertical extent is overlapped by crossing components along each of
' its side lines, weighting each overlap by the length of the component's line piece. The vertical
' window is the pole's absolute up and down heights, optionally narrowed by ultraCondition. For
' each side line there are two passes. The first gathers level line pieces from the cross
' collections, groups them by elevation, and orders and deduplicates them through
' GetOrderObjParamWithoutRepeat; it sums YZ-class overlaps into the return value and MCD overlaps
' into MCDArea, and records the counted ids in colWallId. The second pass hands colWallId to
' GetLevelLineGraphyWithMCD and adds its YZ-class overlaps to windowSideArea.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.DB.Mechanical
Imports CadLib
Imports CPTCalc.ComponentClass


Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' The ByRef totals MCDArea and windowSideArea are only added to, never reset, so callers must
    ''' initialise them. col3DCheckId is written to without a Nothing check, so it must be a live
    ''' Collection.
    ''' </summary>
    Private Function GetPoleModuleOverWallArea(pole As Element, poleAreaGraphy As GraphicsBlock, _
        ByVal colPoleSideLine As Collection, _
        ByVal colCrossYZZ As Collection, _
        ByVal colCrossYZL As Collection, _
        ByVal colCrossWall As Collection, _
        ByVal colCrossQFG As Collection, _
        ByVal colCrossMCD As Collection, _
        ByVal isQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean, _
        wallGirderBoardLineParam As List(Of CptLib.OverObjClass), _
        ByVal isUltra As Boolean, _
        ByVal ultraCondition As Double, _
        ByRef wallLineParam As List(Of CptLib.OverObjClass), _
        ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef windowSideArea As Double, ByRef MCDArea As Double, _
        ByRef col3DCheckId As Collection, _
        ByRef yzqarea As Double, ByVal colCrossYZQ As Collection, _
        ByRef yzbArea As Double, ByVal colCrossYZB As Collection, _
        ByRef yzneqArea As Double) As Double
        ' All six nested tests together return 0 only when every one of these collections is
        ' Nothing or empty. colCrossQFG is not part of this test.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
                If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                    If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                        If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                            If colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0 Then
                                Return 0
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim area As Double = 0
        Dim upheight As Integer = 0
        Dim downheight As Integer = 0
        ' Fills the two integer heights by reference; every IsCross test below measures against
        ' this window.
        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, upheight, downheight)
        If isUltra Then
            ' For example, with upheight 3000, downheight 0 and ultraCondition 2800, the check
            ' 3000 <= 2800 is false, so work continues and downheight becomes 2800. With
            ' ultraCondition 3000 the method returns 0.
            If upheight <= downheight + ultraCondition Then
                Return 0
            End If
            ' CInt rounds to the nearest integer (ties go to even), so a fractional ultraCondition
            ' is not simply truncated.
            downheight = CInt(downheight + ultraCondition)
        End If

        ' Makes sure the level-line lookup below always receives a list it can use.
        If wallLineParam Is Nothing Then
            wallLineParam = New List(Of CptLib.OverObjClass)
        End If

        ' These are lookup sets whose keys equal their values, passed to
        ' GetOrderObjParamWithoutRepeat. Adding a duplicate key would make Collection.Add throw.
        Dim colWallBoardLineParam As New Collection
        colWallBoardLineParam.Add("YZZ", "YZZ")
        colWallBoardLineParam.Add("YZL", "YZL")
        colWallBoardLineParam.Add("MCD", "MCD")
        colWallBoardLineParam.Add("YZQ", "YZQ")
        colWallBoardLineParam.Add("YLD", "YLD")
        colWallBoardLineParam.Add("YLDND", "YLDND")

        Dim GZZOverLine As New Collection


        GZZOverLine.Add("GZZ", "GZZ")
        GZZOverLine.Add("GZZND", "GZZND")


        ' This set is passed only to the second-pass ordering call.
        Dim poleName As New Collection
        poleName.Add("YZZ", "YZZ")
        poleName.Add("YZL", "YZL")
        poleName.Add("YZQ", "YZQ")
        poleName.Add("YZB", "YZB")
        poleName.Add("YZNEQ", "YZNEQ")

        ' This check comes after the height lookup, so an empty side-line set still costs that
        ' call but yields 0.
        If colPoleSideLine Is Nothing OrElse colPoleSideLine.Count = 0 Then
            Return 0
        End If

        For Each pPole As GraphicsBlock In colPoleSideLine
            '处理腹板和翼缘上存在构件的情况
            '获取柱边上的构件
            If isQWall Then
                ' Runs before the level-line lookup, which receives the same
                ' wallGirderBoardLineParam list.
                GetGZZOverQFGLineParam(pole, colCrossQFG, pPole, wallGirderBoardLineParam)
            End If
            Dim llineGraphy As List(Of LevelLineGraphy) = GetGZZMYCLevelLineGraphyWithWall(pole,
                                                                                           1,
                                                                                           pPole,
                                                                                           wallGirderBoardLineParam,
                                                                                           colCrossYZZ,
                                                                                           colCrossYZL,
                                                                                           colCrossWall, colCrossMCD, _
                                                                                           isCalcEdgeOverlay, _
                                                                                           wallLineParam, _
                                                                                           colCrossYZQ, colCrossYZB)
            ' A Nothing result skips the whole first pass for this side line.
            Dim qllineGraphy As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(llineGraphy)
            ' Starts empty for each side line, so the second pass only sees ids counted on the
            ' current side line.
            Dim colWallId As New Collection
            If qllineGraphy IsNot Nothing Then
                For Each pLineGraphy As List(Of LevelLineGraphy) In qllineGraphy
                    If pLineGraphy.Count = 0 Then
                        Continue For
                    End If
                    ' Flattens each piece into four consecutive entries: line block, top, bottom,
                    ' element id. The loops below read the ordered output using the same stride.
                    Dim collineGraphy As New Collection
                    For Each pGraphy As LevelLineGraphy In pLineGraphy
                        collineGraphy.Add(pGraphy.lineGraphy)
                        collineGraphy.Add(pGraphy.upheight)
                        collineGraphy.Add(pGraphy.downheight)
                        collineGraphy.Add(pGraphy.elem.Id.IntegerValue)
                    Next
                    Dim olineGraphy As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(pPole, colWallBoardLineParam, GZZOverLine, collineGraphy, olineGraphy)
                    If olineGraphy Is Nothing OrElse olineGraphy.Count <= 0 Then
                        Continue For
                    End If

                    ' Entry i is the line block, i+1 the top, i+2 the bottom and i+3 the element
                    ' id. For example, the second piece starts at index 5.
                    For i As Integer = 1 To olineGraphy.Count Step 4
                        ' An id of 0 marks an entry with no element, so it is skipped before
                        ' GetElement is called.
                        If olineGraphy(i + 3) = 0 Then
                            Continue For
                        End If
                        Dim _ClassfiyName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(olineGraphy(i + 3)))), m_doc)
                        Dim crossValue As Integer = 0
                        ' The contribution is the line length times the crossValue that IsCross
                        ' leaves. For example, a 500-long piece with crossValue 3000 adds
                        ' 1,500,000.
                        If IsCross(upheight, downheight, olineGraphy(i + 1), olineGraphy(i + 2), crossValue) Then

                            Select Case _ClassfiyName
                                Case "YZZ", "YZL", "YZQ", "YZB"
                                    '平面处理环墙时将墙体的外皮线也处理出来,区域强制设置为YZZ
                                    If isQWall AndAlso (_ClassfiyName = "YZZ" OrElse _ClassfiyName = "YZL") Then
                                        ' Continue For also skips the col3DCheckId registration
                                        ' below for these pieces.
                                        Continue For
                                    End If
                                    ' The guard avoids a duplicate-key exception when the same
                                    ' component appears in several elevation groups.
                                    If colWallId.Contains(CInt(olineGraphy(i + 3))) = False Then
                                        colWallId.Add(CInt(olineGraphy(i + 3)), CInt(olineGraphy(i + 3)))
                                    End If
                                    area += (DirectCast(olineGraphy(i), GraphicsBlock).CalcLen() * crossValue)
                                Case "MCD"
                                    MCDArea += (DirectCast(olineGraphy(i), GraphicsBlock).CalcLen() * crossValue)
                            End Select
                            ' Every crossing piece is registered here, whatever its class, keyed
                            ' by the id's string form.
                            If col3DCheckId.Contains(olineGraphy(i + 3).ToString) = False Then
                                col3DCheckId.Add(olineGraphy(i + 3), olineGraphy(i + 3).ToString)
                            End If
                        End If
                    Next
                Next
            End If
            '根据腹板上是否存在构件筛选实体
            Dim llineGraphy1 As List(Of LevelLineGraphy)
            ' The ids gathered in the first pass steer which entities this lookup returns for the
            ' current side line.
            llineGraphy1 = GetLevelLineGraphyWithMCD(pole, poleAreaGraphy, pPole, wallGirderBoardLineParam, colCrossMCD, colWallId)

            Dim qllineGraphy1 As List(Of List(Of LevelLineGraphy))
            qllineGraphy1 = OrderLineGraphysByElevation(llineGraphy1)
            If qllineGraphy1 IsNot Nothing Then
                For Each pLineGraphy As List(Of LevelLineGraphy) In qllineGraphy1
                    If pLineGraphy.Count = 0 Then
                        Continue For
                    End If
                    Dim collineGraphy As New Collection
                    For Each pGraphy As LevelLineGraphy In pLineGraphy
                        collineGraphy.Add(pGraphy.lineGraphy)
                        collineGraphy.Add(pGraphy.upheight)
                        collineGraphy.Add(pGraphy.downheight)
                        collineGraphy.Add(pGraphy.elem.Id.IntegerValue)
                    Next
                    Dim olineGraphy As Collection = Nothing
                    ' This overload also receives poleName, the YZ-class name set.
                    GetOrderObjParamWithoutRepeat(pPole, colWallBoardLineParam, GZZOverLine, poleName, collineGraphy, olineGraphy)

                    If olineGraphy Is Nothing OrElse olineGraphy.Count <= 0 Then
                        Continue For
                    End If

                    For i As Integer = 1 To olineGraphy.Count Step 4

                        If olineGraphy(i + 3) = 0 Then
                            Continue For
                        End If
                        Dim _ClassfiyName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(olineGraphy(i + 3)))), m_doc)
                        Select Case _ClassfiyName
                            ' YZNEQ is counted here but not in the first pass, and MCD pieces are
                            ' ignored in this pass.
                            Case "YZZ", "YZL", "YZQ", "YZB", "YZNEQ"
                                Dim crossValue As Integer = 0
                                If IsCross(upheight, downheight, olineGraphy(i + 1), olineGraphy(i + 2), crossValue) Then
                                    ' Accumulates across all side lines and groups onto the
                                    ' caller's existing value.
                                    windowSideArea += (DirectCast(olineGraphy(i), GraphicsBlock).CalcLen() * crossValue)
                                End If
                        End Select

                    Next

                Next
            End If
        Next
        ' Only the first-pass YZ-class total is returned; the MCD and window-side totals leave
        ' through their ByRef arguments.
        Return area
    End Function
End Class
