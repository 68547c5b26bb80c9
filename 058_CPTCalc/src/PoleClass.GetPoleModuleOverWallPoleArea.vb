' Measures how much of a pole's outline is overlapped by crossing walls, other poles, RFQ poles
' and several pole subtypes, and splits that overlap area into separate totals. Each routine
' clamps the pole's vertical range, gets the pole's area graphic, breaks it into line graphics,
' and for each line collects overlapping segments, groups them by elevation and removes repeats.
' It then multiplies each segment's length by its vertical overlap with the pole. The result goes
' into a bucket picked by the segment's priority, or for priority 2 by the component's class name.
' The Double return value holds only the priority 5 and 6 share, and every other bucket is passed
' back through a ByRef argument.
Option Explicit On
Imports CadLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports ComponentLib.ComponentClass
Imports rvtGeometry = Autodesk.Revit.DB
Imports BaseControlLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Reads the pole's absolute top and bottom from the element itself. PoleArea is zeroed on
    ''' entry, but yzzArea, yzlArea, yzqarea, yzbArea, yzneqArea and RFQPoleArea are only added to,
    ''' so callers must zero them first or they keep growing across calls.
    ''' </summary>
    Private Function GetPoleModuleOverWallPoleArea(ByVal pole As Element, ByVal colCrossYZZ As Microsoft.VisualBasic.Collection, ByVal colCrossYZL As Microsoft.VisualBasic.Collection, ByVal colCrossYZQ As Microsoft.VisualBasic.Collection, ByVal colCrossWall As Microsoft.VisualBasic.Collection, ByVal colCrossPole As Microsoft.VisualBasic.Collection, ByVal colCrossRFQPole As List(Of PoleInfo), ByVal colCrossQFG As Microsoft.VisualBasic.Collection, ByVal isQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean, ByVal wallGirderBoardLineParam As List(Of CptLib.OverObjClass), ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef wallLineParam As List(Of CptLib.OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef yzqarea As Double, ByRef PoleArea As Double, ByRef RFQPoleArea As Double, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Microsoft.VisualBasic.Collection, ByRef yzneqArea As Double) As Double
        ' Leaves at once when none of the crossing sets has an entry, because nothing could then
        ' overlap the pole. colCrossQFG is not part of this test.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return 0.0
        End If
        Dim total As Double = 0.0
        PoleArea = 0.0
        Dim intUpHeight As Integer = 0, downHeight As Integer = 0
        ' Both heights are Integers filled by reference, and every later IsCross test uses this
        ' range.
        GetPoleAbsoluteUDHeight(m_doc, pole, intUpHeight, downHeight)
        ' With isUltra set, only the part of the pole above downHeight + ultraCondition is
        ' counted. For example, with bottom 0 and ultraCondition 3600, a top of 3000 returns 0,
        ' while a top of 4500 moves the bottom up to 3600 and leaves a band of 900.
        If isUltra Then
            If intUpHeight <= downHeight + ultraCondition Then
                Return 0.0
            End If
            downHeight += ultraCondition
        End If
        ' Makes sure the line-collection helper gets a list rather than Nothing. Because the
        ' argument is ByRef, the caller also receives the new list.
        If wallLineParam Is Nothing Then
            wallLineParam = New List(Of OverObjClass)()
        End If
        Dim graphy As GraphicsBlock = Nothing
        ' The graphic is filled by reference, and when no outline can be built the pole
        ' contributes no area.
        GetComponentAreaGraphy(m_doc, m_app, pole, graphy)
        If graphy Is Nothing Then
            Return 0.0
        End If
        ' The area outline is turned into a collection of line graphics, and each one is processed
        ' on its own below.
        Dim lineGraphys As Microsoft.VisualBasic.Collection = TransAreaobjToLineObj(graphy)
        If lineGraphys Is Nothing OrElse lineGraphys.Count = 0 Then
            Return 0.0
        End If
        For Each lineGraphy As CadLib.GraphicsBlock In lineGraphys
            ' For walls of the Q kind this runs before the line collection, so any change it makes
            ' to wallGirderBoardLineParam is already there when that list is passed on.
            If isQWall Then
                GetGZZOverQFGLineParam(pole, colCrossQFG, lineGraphy, wallGirderBoardLineParam)
            End If
            ' Collects every segment on this line that overlaps the pole. Each item carries an id,
            ' a priority, an up and down height, and a geometry object whose length is measured
            ' below.
            Dim allLineParam As List(Of OverObjClass) = GetLevelLineGraphyWithWallPole(pole, 1, lineGraphy, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossWall, isQWall, colCrossPole, colCrossRFQPole, isCalcEdgeOverlay, wallLineParam, colCrossYZB)
            ' Groups the segments by elevation so that each group can be ordered and cleared of
            ' repeats separately.
            Dim elevationLineParams As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(allLineParam)
            If elevationLineParams Is Nothing Then
                Continue For
            End If

            For Each elevationalLineParam As List(Of OverObjClass) In elevationLineParams
                If elevationalLineParam.Count = 0 Then
                    Continue For
                End If
                Dim OrderAreaGraphysParam As List(Of OverObjClass) = Nothing
                ' Builds, against this line, an ordered list for this elevation group that has no
                ' repeated segments, so overlapping stretches are not counted twice.
                GetOrderObjParamWithoutRepeat(lineGraphy, elevationalLineParam, OrderAreaGraphysParam)
                If OrderAreaGraphysParam Is Nothing OrElse OrderAreaGraphysParam.Count <= 0 Then
                    Continue For
                End If

                For Each areaParam As OverObjClass In OrderAreaGraphysParam
                    ' Segments with id 0 have no element behind them, so they are neither counted
                    ' nor recorded.
                    If areaParam.id = 0 Then
                        Continue For
                    End If
                    Dim areau As Integer = 0
                    ' IsCross checks the pole's range against the segment's range and returns the
                    ' shared height in areau. Area is length × areau, so a segment 1200 long with
                    ' an overlap of 2800 adds 3,360,000 to its bucket.
                    If IsCross(intUpHeight, downHeight, areaParam.upHeight, areaParam.downHeight, areau) Then
                        Dim componentPriority As Integer = areaParam.priority
                        ' Priority routes the area: 3 goes to PoleArea, 4 to RFQPoleArea, 5 and 6
                        ' to the returned total, and 2 is split by class name. Any other priority
                        ' adds nothing, but its id is still recorded below.
                        If componentPriority = 3 Then
                            PoleArea = PoleArea + areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 5 Then
                            ' On a Q wall, priority 5 segments are skipped by moving to the next
                            ' segment. That also skips the id recording at the end of this block.
                            If isQWall Then
                                Continue For
                            End If
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 6 Then
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 4 Then
                            RFQPoleArea += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 2 Then
                            ' Priority 2 segments are sorted by the class name of their element in
                            ' the document. A name that matches none of the five cases adds no
                            ' area.
                            Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(areaParam.id)), m_doc, ComponentClass.YZ)
                            If className = ComponentClass.YZZ_Supplementpole Then
                                yzzArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZL_Losspole Then
                                yzlArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZQ_StartPole OrElse className = ComponentClass.Q_Start Then
                                yzqarea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZB_Cable Then
                                yzbArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZNEQ Then
                                yzneqArea += areaParam.obj.CalcLen() * areau
                            End If
                        End If
                        ' The Contains check prevents a duplicate string key, which Collection.Add
                        ' would reject with an exception. It also keeps each crossing id recorded
                        ' once across all lines and elevations.
                        If Not (col3DCheckId.Contains(areaParam.id)) Then
                            col3DCheckId.Add(areaParam.id, areaParam.id.ToString())

                        End If
                    End If
                Next
            Next
        Next
        ' Holds only priority 6 area, plus priority 5 area when the wall is not a Q wall.
        Return total
    End Function

    ''' <summary>
    ''' Works the same way as the first routine, except that the pole's top and bottom come from the
    ''' caller as Doubles instead of being read from the element. These values are used both for the
    ''' overlap test and for collecting the line segments.
    ''' </summary>
    Private Function GetPoleModuleOverWallPoleArea1(ByVal pole As Element, ByVal poleUpheight As Double, ByVal poleDownheight As Double, ByVal colCrossYZZ As Microsoft.VisualBasic.Collection, ByVal colCrossYZL As Microsoft.VisualBasic.Collection, ByVal colCrossYZQ As Microsoft.VisualBasic.Collection, ByVal colCrossWall As Microsoft.VisualBasic.Collection, ByVal colCrossPole As Microsoft.VisualBasic.Collection, ByVal colCrossRFQPole As List(Of PoleInfo), ByVal colCrossQFG As Microsoft.VisualBasic.Collection, ByVal isQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean, ByVal wallGirderBoardLineParam As List(Of CptLib.OverObjClass), ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef wallLineParam As List(Of CptLib.OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef yzqarea As Double, ByRef PoleArea As Double, ByRef RFQPoleArea As Double, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Microsoft.VisualBasic.Collection, ByRef yzneqArea As Double) As Double
        ' Uses the same empty-input exit as above.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return 0.0
        End If
        Dim total As Double = 0.0
        PoleArea = 0.0
        ' The ultra offset is applied to the heights passed in. Since poleDownheight is ByVal, the
        ' caller's value is not changed.
        If isUltra Then
            If poleUpheight <= poleDownheight + ultraCondition Then
                Return 0.0
            End If
            poleDownheight += ultraCondition
        End If
        If wallLineParam Is Nothing Then
            wallLineParam = New List(Of OverObjClass)()
        End If
        Dim graphy As GraphicsBlock = Nothing
        GetComponentAreaGraphy(m_doc, m_app, pole, graphy)
        If graphy Is Nothing Then
            Return 0.0
        End If
        Dim lineGraphys As Microsoft.VisualBasic.Collection = TransAreaobjToLineObj(graphy)
        If lineGraphys Is Nothing OrElse lineGraphys.Count = 0 Then
            Return 0.0
        End If
        For Each lineGraphy As CadLib.GraphicsBlock In lineGraphys
            If isQWall Then
                GetGZZOverQFGLineParam(pole, colCrossQFG, lineGraphy, wallGirderBoardLineParam)
            End If
            ' Unlike the first routine, the variant collector also receives the supplied heights,
            ' so the segments it gathers can depend on the caller's range.
            Dim allLineParam As List(Of OverObjClass) = GetLevelLineGraphyWithWallPole1(pole, 1, poleUpheight, poleDownheight, lineGraphy, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossWall, isQWall, colCrossPole, colCrossRFQPole, isCalcEdgeOverlay, wallLineParam, colCrossYZB)
            Dim elevationLineParams As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(allLineParam)
            If elevationLineParams Is Nothing Then
                Continue For
            End If

            For Each elevationalLineParam As List(Of OverObjClass) In elevationLineParams
                If elevationalLineParam.Count = 0 Then
                    Continue For
                End If
                Dim OrderAreaGraphysParam As List(Of OverObjClass) = Nothing
                GetOrderObjParamWithoutRepeat(lineGraphy, elevationalLineParam, OrderAreaGraphysParam)
                If OrderAreaGraphysParam Is Nothing OrElse OrderAreaGraphysParam.Count <= 0 Then
                    Continue For
                End If

                For Each areaParam As OverObjClass In OrderAreaGraphysParam
                    If areaParam.id = 0 Then
                        Continue For
                    End If
                    Dim areau As Integer = 0
                    ' The overlap test uses the supplied Double heights, including the raised
                    ' bottom when isUltra is set.
                    If IsCross(poleUpheight, poleDownheight, areaParam.upHeight, areaParam.downHeight, areau) Then
                        Dim componentPriority As Integer = areaParam.priority
                        If componentPriority = 3 Then
                            PoleArea = PoleArea + areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 5 Then
                            ' As above, priority 5 on a Q wall is skipped together with its id
                            ' recording.
                            If isQWall Then
                                Continue For
                            End If
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 6 Then
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 4 Then
                            RFQPoleArea += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 2 Then
                            Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(areaParam.id)), m_doc, ComponentClass.YZ)
                            If className = ComponentClass.YZZ_Supplementpole Then
                                yzzArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZL_Losspole Then
                                yzlArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZQ_StartPole OrElse className = ComponentClass.Q_Start Then
                                yzqarea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZB_Cable Then
                                yzbArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZNEQ Then
                                yzneqArea += areaParam.obj.CalcLen() * areau
                            End If
                        End If
                        ' Uses the same once-only id recording as in the first routine.
                        If Not (col3DCheckId.Contains(areaParam.id)) Then
                            col3DCheckId.Add(areaParam.id, areaParam.id.ToString())

                        End If
                    End If
                Next
            Next
        Next
        ' Holds the same priority 5 and 6 share as the first routine.
        Return total
    End Function

    ''' <summary>
    ''' Works like the first routine but limits the pole's top to upCondition above the class member
    ''' zcDownHeight before any other height rule runs.
    ''' </summary>
    Private Function GetPoleModuleOverWallPoleArea(ByVal pole As Element, ByVal colCrossYZZ As Microsoft.VisualBasic.Collection, ByVal colCrossYZL As Microsoft.VisualBasic.Collection, ByVal colCrossYZQ As Microsoft.VisualBasic.Collection, ByVal colCrossWall As Microsoft.VisualBasic.Collection, ByVal colCrossPole As Microsoft.VisualBasic.Collection, ByVal listCrossRFQPole As List(Of PoleInfo), ByVal colCrossQFG As Microsoft.VisualBasic.Collection, ByVal IsQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean, ByVal wallGirderBoardLineParam As List(Of CptLib.OverObjClass), ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal upCondition As Double, ByRef wallLineParam As List(Of CptLib.OverObjClass), ByRef yzzArea As Double, ByRef yzlArea As Double, ByRef yzqarea As Double, ByRef PoleArea As Double, ByRef rfqPoleArea As Double, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, ByRef yzbArea As Double, ByVal colCrossYZB As Microsoft.VisualBasic.Collection, ByRef yzneqArea As Double) As Double
        ' Uses the same early exit; the RFQ crossings arrive here as listCrossRFQPole.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (listCrossRFQPole Is Nothing OrElse listCrossRFQPole.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            Return 0.0
        End If
        Dim total As Double = 0.0
        PoleArea = 0.0
        Dim intUpHeight As Integer = 0, intDownHeight As Integer = 0
        GetPoleAbsoluteUDHeight(m_doc, pole, intUpHeight, intDownHeight)
        ' Caps the counted top. For example, with zcDownHeight 0, upCondition 4000 and a pole top
        ' of 5200, the top becomes 4000, and a top of 3500 stays as it is.
        If (intUpHeight - zcDownHeight) > upCondition Then
            intUpHeight = zcDownHeight + upCondition
        End If
        ' The ultra rule runs after the cap, so it compares against the capped top. A cap of 4000
        ' with ultraCondition 3600 and bottom 0 leaves only 400 of height to count.
        If isUltra Then
            If intUpHeight <= intDownHeight + ultraCondition Then
                Return 0.0
            End If
            intDownHeight += ultraCondition
        End If
        If wallLineParam Is Nothing Then
            wallLineParam = New List(Of OverObjClass)()
        End If
        Dim graphy As GraphicsBlock = Nothing
        GetComponentAreaGraphy(m_doc, m_app, pole, graphy)
        If graphy Is Nothing Then
            Return 0.0
        End If
        Dim lineGraphys As Microsoft.VisualBasic.Collection = TransAreaobjToLineObj(graphy)
        If lineGraphys Is Nothing OrElse lineGraphys.Count = 0 Then
            Return 0.0
        End If
        For Each lineGraphy As CadLib.GraphicsBlock In lineGraphys
            If IsQWall Then
                GetGZZOverQFGLineParam(pole, colCrossQFG, lineGraphy, wallGirderBoardLineParam)
            End If
            ' Uses the same collector as the first routine, so the cap and ultra offset affect
            ' only the IsCross test, not which segments are gathered.
            Dim allLineParam As List(Of OverObjClass) = GetLevelLineGraphyWithWallPole(pole, 1, lineGraphy, wallGirderBoardLineParam, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossWall, IsQWall, colCrossPole, listCrossRFQPole, isCalcEdgeOverlay, wallLineParam, colCrossYZB)
            Dim elevationLineParams As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(allLineParam)
            If elevationLineParams Is Nothing Then
                Continue For
            End If

            For Each elevationalLineParam As List(Of OverObjClass) In elevationLineParams
                If elevationalLineParam.Count = 0 Then
                    Continue For
                End If
                Dim OrderAreaGraphysParam As List(Of OverObjClass) = Nothing
                GetOrderObjParamWithoutRepeat(lineGraphy, elevationalLineParam, OrderAreaGraphysParam)
                If OrderAreaGraphysParam Is Nothing OrElse OrderAreaGraphysParam.Count <= 0 Then
                    Continue For
                End If

                For Each areaParam As OverObjClass In OrderAreaGraphysParam
                    If areaParam.id = 0 Then
                        Continue For
                    End If
                    Dim areau As Integer = 0
                    ' The capped and raised range decides areau, so any area above the cap is left
                    ' out of every bucket.
                    If IsCross(intUpHeight, intDownHeight, areaParam.upHeight, areaParam.downHeight, areau) Then
                        Dim componentPriority As Integer = areaParam.priority
                        If componentPriority = 3 Then
                            PoleArea = PoleArea + areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 5 Then
                            ' As in the other routines, a Q wall drops priority 5 both from the
                            ' total and from col3DCheckId.
                            If IsQWall Then
                                Continue For
                            End If
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 6 Then
                            total += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 4 Then
                            rfqPoleArea += areaParam.obj.CalcLen() * areau
                        ElseIf componentPriority = 2 Then
                            Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(areaParam.id)), m_doc, ComponentClass.YZ)
                            If className = ComponentClass.YZZ_Supplementpole Then
                                yzzArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZL_Losspole Then
                                yzlArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZQ_StartPole OrElse className = ComponentClass.Q_Start Then
                                yzqarea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZB_Cable Then
                                yzbArea += areaParam.obj.CalcLen() * areau
                            ElseIf className = ComponentClass.YZNEQ Then
                                yzneqArea += areaParam.obj.CalcLen() * areau
                            End If
                        End If
                        ' Records each crossing id once using its string key.
                        If Not (col3DCheckId.Contains(areaParam.id)) Then
                            col3DCheckId.Add(areaParam.id, areaParam.id.ToString())

                        End If
                    End If
                Next
            Next
        Next
        ' Returns only the priority 5 and 6 share; every other bucket has already been written to
        ' the ByRef arguments.
        Return total
    End Function

End Class
