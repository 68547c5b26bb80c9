' Computes, for one pole, how much floor board and girder concrete lies within the pole's height
' range over its footprint, and returns that volume averaged over the footprint area. The pole's
' absolute top and bottom come from ElevationLib and can be clipped by the ultra condition.
' GetLevelAreaGraphy then intersects the footprint with the crossing floors, girders, poles and
' other members, and OrderAreaGraphysByElevation groups the results by level. Each group is
' filtered against the pole by GetOverObjWithoutRepeat, and its overlaps are sorted into the ByRef
' volume totals by component class. A second pass over the extra overlap list subtracts board
' volume, and every counted element id is recorded in col3DCheckId.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Visual
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel

Imports CPTCalc.RoomClass
Imports CPTCalc.CellPlan
Imports ElevationLib.ZYDataClass
Imports ElevationLib.TJCellValueClass
Imports ElevationLib
Imports CadLib
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns boardVol plus girderVol divided by the footprint area less any light-girder area,
    ''' which gives a length in the model's mm units. Only boardVol and girderVol are zeroed here.
    ''' The other ByRef totals are added onto whatever values the caller passes in, and col3DCheckId
    ''' must already exist.
    ''' </summary>
    Private Function GetPoleBoardAver(pole As Element, poleAreaGraphy As GraphicsBlock, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossQTPole As Collection, colCrossMCD As Collection, colCrossQl As Collection, colCrossGl As Collection, colCrossYD As Collection,
                                    twallParam As List(Of OverObjClass), isUltra As Boolean, ultraCondition As Double, ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef qtPoleVol As Double, ByRef mcdVol As Double, ByRef qlVol As Double, ByRef glVol As Double, ByRef ydVol As Double, ByRef isHaveGirder As Boolean, ByRef col3DCheckId As Collection) As Double
        ' With no crossing member of any kind there is nothing to measure. This return happens
        ' before boardVol and girderVol are zeroed, so they keep the caller's values.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) AndAlso (colCrossQTPole Is Nothing OrElse colCrossQTPole.Count = 0) AndAlso (colCrossQl Is Nothing OrElse colCrossQl.Count = 0) AndAlso (colCrossGl Is Nothing OrElse colCrossGl.Count = 0) AndAlso (colCrossYD Is Nothing OrElse colCrossYD.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Return 0
        End If

        Dim result As Double
        Dim AverBoard As Double
        result = 0
        boardVol = 0
        girderVol = 0
        Dim colGirder As New Collection
        Dim j As New Judgement
        Dim intupHeight As Double
        Dim intdownHeight As Double
        intupHeight = 0
        intdownHeight = 0

        ' intupHeight and intdownHeight receive the pole's absolute top and bottom, and every
        ' later overlap test uses this span.
        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, intupHeight, intdownHeight)
        ' With isUltra set, only the part above downHeight + ultraCondition counts. If that limit
        ' is 3000, a pole spanning 0 to 4000 is clipped to 3000 to 4000, while a pole whose top is
        ' 2500 returns 0.
        If isUltra Then
            If intupHeight <= downHeight + ultraCondition Then
                Return 0
            ElseIf intdownHeight <= downHeight + ultraCondition Then
                intdownHeight = downHeight + ultraCondition
            End If
        End If

        ' Light girder types, passed together with colBeiVoid to the GetOverObjWithoutRepeat
        ' overload used in the subtraction pass.
        Dim colLightGirder As New Collection
        colLightGirder.Add(BeamType.LDL, BeamType.LDL, Nothing, Nothing)
        colLightGirder.Add(BeamType.LDML, BeamType.LDML, Nothing, Nothing)

        colLightGirder.Add(BeamType.LKL1, BeamType.LKL1, Nothing, Nothing)
        colLightGirder.Add(BeamType.LKL2, BeamType.LKL2, Nothing, Nothing)

        colLightGirder.Add(BeamType.WKL1, BeamType.WKL1, Nothing, Nothing)
        colLightGirder.Add(BeamType.WKL2, BeamType.WKL2, Nothing, Nothing)

        Dim colBeiVoid As New Collection
        colBeiVoid.Add(BeamType.BZ, BeamType.BZ, Nothing, Nothing)
        colBeiVoid.Add(BeamType.SKL, BeamType.SKL, Nothing, Nothing)
        colBeiVoid.Add(BeamType.WKL, BeamType.WKL, Nothing, Nothing)
        colBeiVoid.Add(BeamType.Load, BeamType.Load, Nothing, Nothing)
        colBeiVoid.Add(BeamType.LKL, BeamType.LKL, Nothing, Nothing)

        Dim colCPT3DCheck As New Collection
        colCPT3DCheck.Add(CPTCommonConvert.CoverName, Nothing, Nothing, Nothing)
        Dim poleDetail As Double = 0
        Dim poleOverList As List(Of OverObjClass) = Nothing
        ' Returns the overlaps counted as added concrete. Through the ByRef poleOverList it also
        ' returns a second list, which is used below only to take board volume away.
        Dim poleListConcrete As List(Of OverObjClass) = GetLevelAreaGraphy(pole, 1, poleAreaGraphy, intupHeight, intdownHeight, twallParam,
                                           colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossQTPole, colCrossMCD, colCrossQl, colCrossGl, colCrossYD, poleOverList)

        Dim colConcrete As List(Of System.Collections.Generic.List(Of OverObjClass)) = Me.OrderAreaGraphysByElevation(poleListConcrete)
        If Not colConcrete Is Nothing AndAlso colConcrete.Count > 0 Then
            ' preConcrete stands for the pole itself, with its footprint and clipped heights, so
            ' that each level's overlaps can be filtered against it.
            Dim preConcrete As New OverObjClass
            preConcrete.obj = poleAreaGraphy
            preConcrete.upHeight = intupHeight
            preConcrete.downHeight = intdownHeight
            preConcrete.id = pole.Id.IntegerValue
            For Each outConcrete As List(Of OverObjClass) In colConcrete
                If outConcrete.Count = 0 Then Continue For
                Dim ilist As List(Of OverObjClass) = Nothing
                GetOverObjWithoutRepeat(preConcrete, outConcrete, ilist)

                If Not ilist Is Nothing AndAlso ilist.Count > 0 Then
                    For Each overObj As OverObjClass In ilist
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 Then
                            Dim ply As Integer = 0
                            ' IsCross reports through ply the thickness used as the area
                            ' multiplier. Members outside the pole's range are skipped and their
                            ' ids are not recorded.
                            If BaseGraphy.IsCross(intupHeight, intdownHeight, overObj.upHeight, overObj.downHeight, ply) Then
                                Dim eleClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc)
                                If eleClass = CoverName Then
                                    ' A board whose own height span exceeds 1000 takes its
                                    ' thickness from its board type instead of the overlap
                                    ' thickness.
                                    If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                        ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))

                                    End If
                                    boardVol += overObj.obj.CalcArea() * ply

                                ElseIf eleClass = BeamType.BZ OrElse eleClass = BeamType.SKL OrElse eleClass = BeamType.WKL OrElse eleClass = BeamType.Load OrElse eleClass = BeamType.LKL Then
                                    isHaveGirder = True
                                    girderVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = BeamType.XMQL OrElse eleClass = BeamType.QL OrElse eleClass = BeamType.XMDKB1 OrElse eleClass = BeamType.DKBD1 OrElse eleClass = BeamType.QTPoleName OrElse eleClass = FZName Then
                                    mcdVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = CPTCommonConvert.MCQL Then
                                    qlVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = OtherName Then
                                    glVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = ConstructName Then
                                    ydVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = PileCapName Then
                                    qtPoleVol += overObj.obj.CalcArea() * ply
                                ElseIf eleClass = BeamType.LKL1 OrElse eleClass = BeamType.LKL2 OrElse eleClass = BeamType.WKL1 OrElse eleClass = BeamType.WKL2 Then
                                    ' The light girder footprint is stored, not accumulated, and
                                    ' is later removed from the divisor. If several such members
                                    ' cross the pole, the last one seen wins.
                                    poleDetail = overObj.obj.CalcArea()

                                ElseIf overObj.priority = 3 Then
                                    'RFQL
                                    rfqGirderVol += overObj.obj.CalcArea() * ply
                                End If

                                ' Ids are keyed by their string form, so each element is added
                                ' once even when it appears at several levels.
                                If Not col3DCheckId.Contains(overObj.id.ToString) Then col3DCheckId.Add(overObj.id, overObj.id.ToString)

                            End If
                        End If
                    Next

                End If

            Next

        End If
        ' In the second pass, board overlaps in poleOverList are subtracted from boardVol using
        ' the same thickness rule. GetOverObjWithoutRepeat first filters them with the
        ' light-girder and colBeiVoid types.
        Dim colConcrete1 = OrderAreaGraphysByElevation(poleOverList)
        If Not colConcrete1 Is Nothing AndAlso colConcrete1.Count > 0 Then
            Dim preConcrete As New OverObjClass
            preConcrete.obj = poleAreaGraphy
            preConcrete.upHeight = intupHeight
            preConcrete.downHeight = intdownHeight
            preConcrete.id = pole.Id.IntegerValue
            For Each outConcrete As List(Of OverObjClass) In colConcrete1
                If outConcrete.Count = 0 Then Continue For
                Dim ilist As List(Of OverObjClass) = Nothing
                GetOverObjWithoutRepeat(preConcrete, colLightGirder, colBeiVoid, outConcrete, ilist)
                If Not ilist Is Nothing AndAlso ilist.Count > 0 Then
                    For Each overObj As OverObjClass In ilist
                        If Not IsDBNull(overObj.id) AndAlso overObj.id <> 0 AndAlso ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc) = CoverName Then
                            Dim ply As Integer = 0
                            If BaseGraphy.IsCross(intupHeight, intdownHeight, overObj.upHeight, overObj.downHeight, ply) Then
                                If Abs(overObj.upHeight - overObj.downHeight) > 1000 Then
                                    ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overObj.id)))
                                End If
                                boardVol -= overObj.obj.CalcArea() * ply
                            End If
                        End If
                    Next

                End If

            Next

        End If
        If Not poleAreaGraphy Is Nothing Then
            Dim har As Double
            har = poleAreaGraphy.CalcArea()
            '单位mm2
            If har - poleDetail > 0 Then
                ' For a 600 x 600 footprint (360000 mm²) covered by a 120 thick board and no
                ' girders, boardVol is 43200000 and the result is 120. If the footprint minus the
                ' light-girder area is not positive, or there is no footprint, the result stays 0.
                AverBoard = (boardVol + girderVol) / (har - poleDetail)
            End If
        End If
        Return AverBoard
    End Function
End Class
