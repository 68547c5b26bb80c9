' Works out, for one wall, how much area each kind of component meeting it covers within the
' wall's height band, and adds each amount to a ByRef total picked by component class name or
' priority. The wall's height range comes from GetWallAbsoluteUDHeight and is capped by
' upCondition above zcDownHeight; when isUltra is set, its lower bound is raised by
' ultraCondition. GetLevelLineGraphy gathers the area graphics of the crossing components and also
' hands back allOtherObjList. Both lists go through OrderAreaGraphysByElevation1 and
' GetOrderObjParamWithoutRepeat. The first pass adds to the totals, while the second pass only
' subtracts matching board areas. Totals are added to rather than reset, so callers must zero them
' for a fresh result.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib
Imports CADLib
Imports CptLib
Imports Func
Imports GraphicsMathLib
Imports LockClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "变量定义"
#End Region

    ''' <summary>
    ''' Every area output is ByRef and only ever increased (boardArea can also decrease), so calling
    ''' this repeatedly with the same variables sums across walls; col3DCheckId records the ids of
    ''' elements that were measured.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub GetWallModuleGirderBoardAreaByEntity( _
                              ByVal wall As Element, ByVal isDedParallel1 As Boolean, _
                              ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, _
                              ByVal isDedUnparallel As Boolean, ByVal isUltra As Boolean, _
                              ByVal ultraCondition As Double, _
                              ByVal upCondition As Double, Optional ByVal wallSideLineObj As GraphicsBlock = Nothing, _
                              Optional ByVal xs As Double = 0, _
                              Optional ByVal colCrossTWall As Collection = Nothing, Optional ByVal colCrossYZL As Collection = Nothing, _
                              Optional ByVal colCrossPole As Collection = Nothing, Optional ByVal colCrossMCD As Collection = Nothing, _
                              Optional ByVal colCrossRFQPole As List(Of PoleInfo) = Nothing, Optional ByVal colCrossHJD As Collection = Nothing, _
                              Optional ByVal colCrossGirder As Collection = Nothing, Optional ByVal colCrossRFQGirder As List(Of GirderInfo) = Nothing, Optional ByRef rfqGirderArea As Double = 0, Optional ByRef rfqverticalGirderArea As Double = 0, _
                              Optional ByVal colCrossFloor As Collection = Nothing, Optional ByVal colCrossStairs As Collection = Nothing, _
                              Optional ByVal colYXParam As Collection = Nothing, Optional ByVal colLJYParam As Collection = Nothing, Optional ByVal poleWallGirderLineParam As Collection = Nothing, Optional ByRef wallArea As Double = 0, Optional ByRef yzlArea As Double = 0, Optional ByRef poleArea As Double = 0, Optional ByRef rfqPoleArea As Double = 0, Optional ByRef hjdArea As Double = 0, _
                              Optional ByRef girderArea As Double = 0, Optional ByRef verticalGirderArea As Double = 0, Optional ByRef boardArea As Double = 0, Optional ByRef stairsArea As Double = 0, _
                              Optional ByRef yxArea As Double = 0, Optional ByRef ljyArea As Double = 0, Optional ByRef col3DCheckId As Collection = Nothing, _
                              Optional ByRef yzqarea As Double = 0, Optional ByVal colCrossYZQ As Collection = Nothing, Optional ByRef yzbArea As Double = 0, Optional ByVal colCrossYZB As Collection = Nothing, Optional ByRef yzneqArea As Double = 0, Optional ByRef yzzArea As Double = 0, Optional ByVal colCrossYZZ As Collection = Nothing)

        ' With no crossing collection holding anything there is nothing to measure, so the method
        ' leaves every output unchanged and skips the height lookup.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso _
            (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso _
            (colYXParam Is Nothing OrElse colYXParam.Count = 0) AndAlso _
            (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso _
            (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso _
            (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso _
            (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso _
            (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso _
            (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) AndAlso _
            (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) AndAlso _
            (colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0) AndAlso _
            (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso _
            (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso _
            (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then
            Exit Sub
        End If

        ' dicWallHeight acts as the upper bound of the band, since it is the value capped below
        ' and compared above upHeight plus ultraCondition; upHeight acts as the lower bound.
        Dim dicWallHeight As Double = 0
        Dim upHeight As Double = 0

        ' Both bounds are filled from the wall's document, so the band is in the same absolute
        ' elevations as each component's upHeight and downHeight.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, dicWallHeight, upHeight)
        ' Caps the top of the band at upCondition above zcDownHeight, e.g. zcDownHeight 3000,
        ' upCondition 2800 and a top of 6500 gives 3500 > 2800, so the top becomes 5800.
        If dicWallHeight - zcDownHeight > upCondition Then
            dicWallHeight = zcDownHeight + upCondition
        End If

        ' In ultra mode only the part of the wall above upHeight plus ultraCondition counts, e.g.
        ' a bound of 0 with ultraCondition 3600 raises it to 3600 when the top is 4000; with a top
        ' of 3500 the method returns and nothing is added.
        If isUltra Then
            If dicWallHeight > upHeight + ultraCondition Then
                upHeight = upHeight + ultraCondition
            Else
                Exit Sub
            End If
        End If

        '取墙高程范围内的所有区域图块
        Dim allOtherObjList As Collection = Nothing '得到一个组合的链表
        ' allOtherObjList starts as Nothing and is the source of the second, subtracting pass
        ' below, while the returned collection drives the adding pass.
        Dim colAllAreaGraphy As Collection = GetLevelLineGraphy(wall, isDedParallel1, isDedParallel2, isDedParallel3, _
                                                                                  isDedUnparallel, xs, wallSideLineObj, poleWallGirderLineParam, _
                                                                                  colCrossYZL, colCrossPole, _
                                                                                  colCrossMCD, colCrossRFQPole, colCrossHJD, _
                                                                                  colCrossTWall, _
                                                                                  colCrossGirder, colCrossRFQGirder, colCrossFloor, colCrossStairs, _
                                                                                  colYXParam, colLJYParam, _
                                                                                  allOtherObjList, colCrossYZQ, colCrossYZB, colCrossYZZ)
        '执行同一高程下图形的顺序排列的判断（不会含重复的）
        Dim colAreaGraphyGroups As Collection = OrderAreaGraphysByElevation1(colAllAreaGraphy)
        ' Each group holds graphics at one elevation, and each group is deduplicated separately.
        If Not colAreaGraphyGroups Is Nothing Then
            For Each colAreaGraphy As Collection In colAreaGraphyGroups
                ' Empty groups are skipped so the deduplication step never gets an empty input.
                If colAreaGraphy.Count = 0 Then Continue For
                '确定面积筛除重复项
                Dim colOrderObjParam As Collection = Nothing
                ' colOrderObjParam is produced here and may come back Nothing or empty, which the
                ' check below covers.
                GetOrderObjParamWithoutRepeat(wallSideLineObj, colAreaGraphy, colOrderObjParam)
                '加入这里循环加入面积
                If Not colOrderObjParam Is Nothing AndAlso colOrderObjParam.Count > 0 Then
                    For Each orderObjParam As CptLib.OverObjClass In colOrderObjParam
                        ' An id of 0 cannot be turned into a document element, so such entries add
                        ' no area and are not recorded.
                        If orderObjParam.id = 0 Then Continue For
                        Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(orderObjParam.id)), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        ' ply is filled by IsCross as the overlap used as the height factor, so
                        ' each contribution is CalcLen * ply, e.g. CalcLen 5 with ply 300 adds
                        ' 1500.
                        Dim ply As Integer = 0
                        ' Components whose height range does not cross the wall's band contribute
                        ' nothing and are not added to col3DCheckId.
                        If Not BaseGraphy.IsCross(dicWallHeight, upHeight, orderObjParam.upHeight, orderObjParam.downHeight, ply) Then Continue For
                        ' Stair landings are matched by element type before any class-name test,
                        ' so they go only to stairsArea whatever their class name is.
                        If TypeOf m_doc.GetElement(New ElementId(orderObjParam.id)) Is Architecture.StairsLanding Then
                            stairsArea = stairsArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850) OrElse _
                               classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334) OrElse _
                               classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860) OrElse _
                               classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6868) Then
                            poleArea = poleArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2254) Then
                            hjdArea = hjdArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468) OrElse classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478) Then
                            wallArea = wallArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                            ' When the component spans more than 1000 in height, the board ply
                            ' from its type replaces the overlap as the factor; shorter boards
                            ' keep the overlap from IsCross.
                            If Math.Abs(orderObjParam.upHeight - orderObjParam.downHeight) > 1000 Then
                                ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(orderObjParam.id)))
                            End If
                            boardArea = boardArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206) OrElse _
                            classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780) OrElse _
                            classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788) OrElse _
                            classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798) Then
                            ' Within these class names, priority 8 counts as girderArea and every
                            ' other priority counts as verticalGirderArea.
                            If orderObjParam.priority = 8 Then
                                girderArea = girderArea + orderObjParam.obj.CalcLen * ply
                            Else
                                verticalGirderArea = verticalGirderArea + orderObjParam.obj.CalcLen * ply

                            End If

                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2318) Then
                            yxArea = yxArea + orderObjParam.obj.CalcLen * ply
                        ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11770) Then
                            ljyArea = ljyArea + orderObjParam.obj.CalcLen * ply
                        ElseIf orderObjParam.priority = 2 Then
                            If classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11722) Then
                                yzlArea = yzlArea + orderObjParam.obj.CalcLen * ply
                            ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11732) OrElse classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11744) Then
                                yzqarea = yzqarea + orderObjParam.obj.CalcLen * ply
                            ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11688) Then
                                yzbArea = yzbArea + orderObjParam.obj.CalcLen * ply
                            ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11756) Then
                                yzneqArea = yzneqArea + orderObjParam.obj.CalcLen * ply
                            ElseIf classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11712) Then
                                yzzArea = yzzArea + orderObjParam.obj.CalcLen * ply
                            End If
                        ElseIf orderObjParam.priority = 5 Then
                            rfqPoleArea = rfqPoleArea + orderObjParam.obj.CalcLen * ply
                        ElseIf orderObjParam.priority = 10 Then
                            rfqGirderArea = rfqGirderArea + orderObjParam.obj.CalcLen * ply
                        ElseIf orderObjParam.priority = 11 Then
                            rfqverticalGirderArea = rfqverticalGirderArea + orderObjParam.obj.CalcLen * ply
                        End If
                        ' Keyed by the id's string, so an element measured in several groups or on
                        ' several calls is recorded only once.
                        If (Not col3DCheckId.Contains(orderObjParam.id.ToString())) Then
                            col3DCheckId.Add(orderObjParam.id, orderObjParam.id.ToString())
                        End If
                    Next
                End If
            Next
        End If

        '将挂板区域块求出来，去除相同位置处的重复


        Dim colAllLYZ As Collection = allOtherObjList

        ' The second list goes through the same grouping and deduplication as the first, so its
        ' entries line up with the same height band.
        Dim colLYZGroups As Collection = OrderAreaGraphysByElevation1(colAllLYZ)

        If Not colLYZGroups Is Nothing Then
            For Each toColAllLYZ As Collection In colLYZGroups
                ' Empty groups are skipped here for the same reason as in the first pass.
                If toColAllLYZ.Count = 0 Then Continue For

                Dim colOrderObjParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(wallSideLineObj, toColAllLYZ, colOrderObjParam)
                '加入这里循环加入面积
                If Not colOrderObjParam Is Nothing AndAlso colOrderObjParam.Count > 0 Then
                    For Each orderObjParam As CptLib.OverObjClass In colOrderObjParam
                        ' Same id-0 guard as the first pass; nothing here touches col3DCheckId.
                        If orderObjParam.id = 0 Then Continue For
                        Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(orderObjParam.id)), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        Dim ply As Integer = 0
                        ' The crossing test and ply use the same band as the first pass, so what
                        ' is removed matches what was added for the same height.
                        If Not BaseGraphy.IsCross(dicWallHeight, upHeight, orderObjParam.upHeight, orderObjParam.downHeight, ply) Then Continue For
                        ' Only the board class name is acted on in this pass; every other class in
                        ' the second list is ignored.
                        If classname = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                            ' The same ply substitution as the first pass is applied, so the
                            ' subtracted amount is computed the same way as an added board amount.
                            If Math.Abs(orderObjParam.upHeight - orderObjParam.downHeight) > 1000 Then
                                ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(orderObjParam.id)))
                            End If
                            ' Board area found in the second list is removed from boardArea, and
                            ' the total can drop below zero if more is removed than was added.
                            boardArea = boardArea - orderObjParam.obj.CalcLen * ply

                        End If
                    Next
                End If
            Next
        End If

End Sub

End Class
