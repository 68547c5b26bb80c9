' Measures how much of a pole's side outline is covered by walls, windows, doors, parapets and the
' YZ-family components, within a height band. The band is the pole's absolute height range, capped
' above by upCondition and optionally raised below by ultraCondition. For each side line, crossing
' components are gathered, sorted into elevation groups, de-duplicated by
' GetOrderObjParamWithoutRepeat, and each surviving segment is credited as length times the
' overlap integer from IsCross. Facade classes go to the return value and the other named classes
' go to the ByRef totals. A second pass over MCD crossings adds parapet and MC opening sides to
' windowSideArea.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.SqlDB
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events
Imports CommonUtility
Imports CptConstant
Imports CptBaseClass
Imports DevExpress.Data
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "计算电杆杆模侧"
    '根据电杆杆开洞信息、电杆杆模数高度，绘制出要生成gn的轮廓图范围
    Private Function GetPoleModuleOverWallArea(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal colPoleSideLine As Collection, ByVal colCrossYZZ As Collection,
                                               ByVal colCrossYZL As Collection, ByVal colCrossWall As Collection, ByVal colCrossQFG As Collection,
                                               ByVal colCrossMCD As Collection, ByVal isQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean,
                                               ByVal wallGirderBoardLineParam As List(Of OverObjClass), ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal upCondition As Double,
                                               ByRef wallLineParam As List(Of OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef windowSideArea As Double,
                                               ByRef MCDArea As Double, ByRef col3DCheckId As Collection, ByRef yzqarea As Double, ByVal colCrossYZQ As Collection,
                                               ByRef yzbArea As Double, ByVal colCrossYZB As Collection, ByRef yzneqArea As Double) As Double
        ' Only the six crossing collections are checked here; colCrossQFG alone never makes the
        ' function do any work.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then Return 0
        Dim outArea As Double = 0
        Dim upheight As Integer = 0
        Dim downheight As Integer = 0
        ' upheight and downheight are filled by reference and become the vertical band that every
        ' segment is tested against.
        GetPoleAbsoluteUDHeight(m_doc, pole, upheight, downheight)

        ' Caps the top at upCondition above zcDownHeight, e.g. zcDownHeight 1000, upCondition
        ' 3000, upheight 5000 gives 4000; the Double result is stored back into an Integer.
        If upheight - zcDownHeight > upCondition Then upheight = zcDownHeight + upCondition
        ' In ultra mode the bottom is raised by ultraCondition, e.g. down 0, ultraCondition 3600:
        ' an upheight of 3000 returns 0, while 4000 leaves the band 3600 to 4000.
        If isUltra Then
            If upheight <= downheight + ultraCondition Then Return 0
            downheight = downheight + ultraCondition
        End If

        ' Created only when the caller passes Nothing, so the list filled below is handed back
        ' through the ByRef argument.
        If wallLineParam Is Nothing Then wallLineParam = New List(Of OverObjClass)
        ' Each name is added with itself as key, so the three name groups can be looked up by
        ' name; a repeated key would make Add throw.
        Dim windowParam As Collection = New Collection()
        windowParam.Add("YZZ.室外地坪", "YZZ.室外地坪")
        windowParam.Add("YZL.室外地坪", "YZL.室外地坪")
        windowParam.Add("YZQ.室外地坪", "YZQ.室外地坪")
        windowParam.Add("YZQ.室外地坹", "YZQ.室外地坹")
        windowParam.Add("YZB.室外地坪", "YZB.室外地坪")
        windowParam.Add("YZNEQ.室外地坪", "YZNEQ.室外地坪")

        Dim doorParam As Collection = New Collection()
        doorParam.Add("墙", "墙")
        doorParam.Add("窗", "窗")

        Dim wallOtherParam As Collection = New Collection()
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(0), CommonConst.ListWallCheckCollection(0))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(1), CommonConst.ListWallCheckCollection(1))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(2), CommonConst.ListWallCheckCollection(2))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(3), CommonConst.ListWallCheckCollection(3))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(4), CommonConst.ListWallCheckCollection(4))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(5), CommonConst.ListWallCheckCollection(5))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(8), CommonConst.ListWallCheckCollection(8))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(9), CommonConst.ListWallCheckCollection(9))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(13), CommonConst.ListWallCheckCollection(13))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(14), CommonConst.ListWallCheckCollection(14))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(16), CommonConst.ListWallCheckCollection(16))
        wallOtherParam.Add(CommonConst.ListWallCheckCollection(17), CommonConst.ListWallCheckCollection(17))

        ' The ByRef totals are never reset, so every area below is added on top of whatever the
        ' caller passed in.
        If colPoleSideLine Is Nothing OrElse colPoleSideLine.Count = 0 Then Return 0
        For Each lineGraphy As GraphicsBlock In colPoleSideLine
            ' For a Q wall the girder and board line list is updated from the QFG crossings before
            ' it is used to build the level lines.
            If isQWall Then GetGZZOverQFGLineParam(pole, colCrossQFG, lineGraphy, wallGirderBoardLineParam)
            Dim secondHeightLevelLines As List(Of LevelLineGraphy) = GetGZZMYCLevelLineGraphyWithWall(pole, 1, lineGraphy, wallGirderBoardLineParam,
                                                                                                 colCrossYZZ, colCrossYZL, colCrossWall, colCrossMCD,
                                                                                                   isCalcEdgeOverlay, wallLineParam, colCrossYZQ, colCrossYZB)
            Dim allLevelOrderLines As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(secondHeightLevelLines) '移除叠合并分组
            ' Holds the element ids credited to outArea for this side line only; it is passed to
            ' the MCD search below.
            Dim tempIds As New Collection
            If Not allLevelOrderLines Is Nothing Then
                For Each sameLevelLinesParam As List(Of LevelLineGraphy) In allLevelOrderLines
                    If sameLevelLinesParam.Count = 0 Then Continue For
                    ' Flattened into groups of four: line, top, bottom, element id; retParam is
                    ' read back in the same layout.
                    Dim sameLevelLineParam As New Collection
                    For Each contentParam As LevelLineGraphy In sameLevelLinesParam
                        sameLevelLineParam.Add(contentParam.lineGraphy)
                        sameLevelLineParam.Add(contentParam.upheight)
                        sameLevelLineParam.Add(contentParam.downheight)
                        sameLevelLineParam.Add(contentParam.elem.Id.IntegerValue)

                    Next
                    Dim retParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(lineGraphy, windowParam, doorParam, wallOtherParam, sameLevelLineParam, retParam)
                    If retParam Is Nothing OrElse retParam.Count <= 0 Then Continue For
                    ' j points at the line of each group of four, so j + 1 to j + 3 are its top,
                    ' bottom and element id.
                    For j = 1 To retParam.Count Step 4
                        ' Entries with element id 0 carry no element and are skipped before any
                        ' lookup.
                        If retParam(j + 3) = 0 Then Continue For
                        Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(retParam(j + 3)))), m_doc)
                        Dim id As Integer = 0
                        ' Only segments whose height range crosses the band count; id receives the
                        ' integer used as the height factor of the area.
                        If IsCross(upheight, downheight, retParam(j + 1), retParam(j + 2), id) Then
                            If className = CommonConst.WallClass OrElse className = CommonConst.WindowClass OrElse
                                    className = CommonConst.DoorClass OrElse className = CommonConst.OtherFacadeClass Then
                                ' Skipping here also keeps the element out of tempIds, so the MCD
                                ' pass is not told about it.
                                If isQWall AndAlso (className = "墙" OrElse className = "窗") Then Continue For
                                ' The string key guards against the duplicate-key error
                                ' Collection.Add raises when an element appears in several groups.
                                If Not tempIds.Contains(CStr(CInt(retParam(j + 3)))) Then
                                    tempIds.Add(CInt(retParam(j + 3)), CStr(CInt(retParam(j + 3))))
                                End If
                                ' Area is segment length times the overlap from IsCross, e.g.
                                ' length 2000 and id 3000 adds 6,000,000.
                                outArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                            Else
                                ' Class names not matched by any branch add no area but still
                                ' reach col3DCheckId below.
                                If className = "女儿墙" OrElse className = "女儿墙窗" OrElse className = "女儿墙门" OrElse
                                    className = "MC.室外地坪" OrElse className = "MC.看台面" OrElse className = "MC.屋顶" OrElse className = "女儿墙外饰面" OrElse className = "女儿墙透窗" Then
                                    MCDArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                ElseIf className = "YZZ.室外地坪" Then
                                    yzzArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                ElseIf className = "YZL.室外地坪" Then
                                    yzlArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                ElseIf className = "YZQ.室外地坪" OrElse className = "YZQ.室外地坹" Then
                                    yzqarea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                ElseIf className = "YZB.室外地坪" Then
                                    yzbArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                ElseIf className = "YZNEQ.室外地坪" Then
                                    yzneqArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                                End If
                                ' col3DCheckId is never created here, so the caller must supply an
                                ' existing collection.
                                If Not col3DCheckId.Contains(retParam(j + 3).ToString) Then
                                    col3DCheckId.Add(retParam(j + 3), retParam(j + 3).ToString)
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            '****************寻找和梯段凸台相交的线******************************************
            Dim allLevelLineParams As List(Of LevelLineGraphy) = GetLevelLineGraphyWithMCD(pole, poleAreaGraphy, lineGraphy, wallGirderBoardLineParam, colCrossMCD, tempIds)
            Dim allLevelOrderLinesWindow As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(allLevelLineParams) '移除叠合并分组

            If Not allLevelOrderLinesWindow Is Nothing Then
                For Each sameLevelLinesParam As List(Of LevelLineGraphy) In allLevelOrderLinesWindow
                    If sameLevelLinesParam.Count = 0 Then Continue For
                    Dim sameLevelLineParam As New Collection
                    For Each contentParam As LevelLineGraphy In sameLevelLinesParam
                        sameLevelLineParam.Add(contentParam.lineGraphy)
                        sameLevelLineParam.Add(contentParam.upheight)
                        sameLevelLineParam.Add(contentParam.downheight)
                        sameLevelLineParam.Add(contentParam.elem.Id.IntegerValue)
                    Next
                    Dim retParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(lineGraphy, windowParam, doorParam, wallOtherParam, sameLevelLineParam, retParam)
                    If retParam Is Nothing OrElse retParam.Count <= 0 Then Continue For
                    For j = 1 To retParam.Count Step 4
                        If retParam(j + 3) = 0 Then Continue For
                        Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(retParam(j + 3)))), m_doc)
                        ' Unlike the first pass, the class name is filtered before the band test,
                        ' and only these opening and facing classes count.
                        If className = "女儿墙窗" OrElse className = "女儿墙门" OrElse className = "女儿墙透窗" OrElse
                             className = "MC.墙窗" OrElse className = "MC.墙门" OrElse className = "MC.洞口" OrElse
                            className = "女儿墙外饰面" OrElse className = "MC.墙身洞口" Then
                            Dim id As Integer = 0
                            If IsCross(upheight, downheight, retParam(j + 1), retParam(j + 2), id) Then
                                ' Opening sides use the same length-times-overlap rule but
                                ' accumulate only into windowSideArea.
                                windowSideArea += CType(retParam(j), GraphicsBlock).CalcLen() * id
                            End If
                        End If
                    Next
                Next
            End If
        Next
        ' Only the facade total is returned; every other area leaves through the ByRef arguments.
        Return outArea
    End Function
#End Region
End Class
