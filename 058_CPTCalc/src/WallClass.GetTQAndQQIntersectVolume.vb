' Measures how much of a wall's solid is taken up by each category of intersecting element,
' subtracting overlaps one category after another. GetTQIntersectVolume and GetTQIntersectVolume1
' pass one diffSolid through a fixed sequence of per-category routines, store each result in a
' WallVolInfo, and report the failures they collect through AddErrorInfo. The two differ only in
' which wall-on-wall routine they call. GetIntersectVolumeTWall and GetIntersectVolumeTWall1 build
' a solid for each intersecting wall, measure the overlap in cubic millimetres, and shrink the
' shared solid so the same volume is not counted twice. GetQQIntersectVolume first runs the pole,
' wall, girder and board groups without error or check lists, then measures the sloped girders,
' sloped boards and the LJY, BJY and CT groups.
Imports Autodesk.Revit.DB
Imports RevitLib
Imports ElevationLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel

Imports Frmsolid = CPTCalc.RevitGeometry
Imports CptLib
Imports Visibility = Autodesk.Revit.DB.Visibility
Imports EWPlugInFrame
Imports System.Math
Imports CPTCalc.ProgressBar


Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '通用获取砖墙体积
    Private Function GetTQIntersectVolume(curSolid As Solid, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, wallInterElem As WallInterElem, ByRef col3DCheckId As Collection, calcItem As String) As Object
        ' Each field of the returned WallVolInfo holds the overlap volume for one category. The
        ' function is declared As Object, so callers receive it boxed.
        Dim resultVolInfo As New WallVolInfo
        ' One solid is shared by every call below. GetIntersectVolumeTWall takes it ByRef and
        ' replaces it with what is left after each subtraction, so the order of these calls
        ' decides which category an overlap shared by two elements is credited to.
        Dim diffSolid As Solid = curSolid
        Dim colErrorCpt As New Collection

        Dim isTeeWall As Boolean = IsTWall(curEle)

        ' colErrorCpt gathers failures from every category and is only reported once, at the end.
        ' col3DCheckId is filled with the ids of elements that actually overlapped.
        resultVolInfo.interYZZVol = GetIntersectVolumeYZZ(wallInterElem.colInterYZZ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZLVol = GetIntersectVolumeYZL(wallInterElem.colInterYZL, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZQVol = GetIntersectVolumeYZQ(wallInterElem.colInterYZQ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZBVol = GetIntersectVolumeYZB(wallInterElem.colInterYZB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZYTBVol = GetIntersectVolumeYZYTB(wallInterElem.colInterYZYTB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZKTBVol = GetIntersectVolumeYZKTB(wallInterElem.colInterYZKTB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZLTVol = GetIntersectVolumeYZLT(wallInterElem.colInterYZLT, diffSolid, colErrorCpt, col3DCheckId)

        resultVolInfo.interXGVol = GetIntersectVolume(wallInterElem.colInterXG, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interZDVol = GetIntersectVolume(wallInterElem.colInterZD, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interMTJVol = GetIntersectVolume(wallInterElem.colInterMTJ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interJCLVol = GetIntersectVolume(wallInterElem.colInterJCL, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interJSJVol = GetIntersectVolume(wallInterElem.colInterJSJ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interDLJCVol = GetIntersectVolume(wallInterElem.colInterDLJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interSBJCVol = GetIntersectVolume(wallInterElem.colInterSBJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interTXJCVol = GetIntersectVolume(wallInterElem.colInterTXJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interZMVol = GetIntersectVolume(wallInterElem.colInterZM, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interPoleVol = GetIntersectVolume(wallInterElem.colInterPole, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.InterRFQPoleVol = GetIntersectVolume(wallInterElem.listInterRFQPole, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interHJDVol = GetIntersectVolumeHJD(wallInterElem.colInterHJD, diffSolid, colErrorCpt, col3DCheckId)
        ' Walls are measured after the YZ groups and the generic groups above and before girders,
        ' so a girder sitting inside an already deducted wall overlap finds less volume left.
        resultVolInfo.interTWallVol = GetIntersectVolumeTWall(wallInterElem.colInterTWall, diffSolid, colErrorCpt, col3DCheckId)
        ' The three parallel/unparallel flags are passed only to the two girder routines; every
        ' other category ignores them.
        resultVolInfo.interGirderVol = GetIntersectGirderVolume(wallInterElem.colInterGirder, isDedParallel1, isDedParallel2, isDedUnparallel, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.InterRFQGirderVol = GetIntersectRFQGirderVolume2(wallInterElem.listInterRFQGirder, isDedParallel1, isDedParallel2, isDedUnparallel, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interBoardVol = GetIntersectVolume(wallInterElem.colInterBoard, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interQFGCVol = GetIntersectVolume(wallInterElem.colInterQFGC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interMCDVol = GetIntersectVolumeMCD(wallInterElem.colInterMCD, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interQWallVol = GetIntersectVolume(wallInterElem.colInterQWall, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interStairsLanding = GetIntersectVolume(wallInterElem.colInterStairsLanding, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interLJYVol = GetIntersectVolume(wallInterElem.colInterLJY, diffSolid, colErrorCpt, col3DCheckId)

        ' Errors are attached to curEle under calcItem only after all categories have run, so one
        ' failing category does not stop the rest.
        AddErrorInfo(curEle, colErrorCpt, calcItem)

        Return resultVolInfo
    End Function
    '通用获取砖墙体积
    Private Function GetTQIntersectVolume1(curSolid As Solid, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, wallInterElem As WallInterElem, ByRef col3DCheckId As Collection, calcItem As String) As Object
        ' Runs the same category sequence as GetTQIntersectVolume, in the same order, with the
        ' same shared solid and error list.
        Dim resultVolInfo As New WallVolInfo
        Dim diffSolid As Solid = curSolid
        Dim colErrorCpt As New Collection

        Dim isTeeWall As Boolean = IsTWall(curEle)

        resultVolInfo.interYZZVol = GetIntersectVolumeYZZ(wallInterElem.colInterYZZ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZLVol = GetIntersectVolumeYZL(wallInterElem.colInterYZL, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZQVol = GetIntersectVolumeYZQ(wallInterElem.colInterYZQ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZBVol = GetIntersectVolumeYZB(wallInterElem.colInterYZB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZYTBVol = GetIntersectVolumeYZYTB(wallInterElem.colInterYZYTB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZKTBVol = GetIntersectVolumeYZKTB(wallInterElem.colInterYZKTB, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interYZLTVol = GetIntersectVolumeYZLT(wallInterElem.colInterYZLT, diffSolid, colErrorCpt, col3DCheckId)

        resultVolInfo.interXGVol = GetIntersectVolume(wallInterElem.colInterXG, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interZDVol = GetIntersectVolume(wallInterElem.colInterZD, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interMTJVol = GetIntersectVolume(wallInterElem.colInterMTJ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interJCLVol = GetIntersectVolume(wallInterElem.colInterJCL, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interJSJVol = GetIntersectVolume(wallInterElem.colInterJSJ, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interDLJCVol = GetIntersectVolume(wallInterElem.colInterDLJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interSBJCVol = GetIntersectVolume(wallInterElem.colInterSBJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interTXJCVol = GetIntersectVolume(wallInterElem.colInterTXJC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interZMVol = GetIntersectVolume(wallInterElem.colInterZM, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interPoleVol = GetIntersectVolume(wallInterElem.colInterPole, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.InterRFQPoleVol = GetIntersectVolume(wallInterElem.listInterRFQPole, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interHJDVol = GetIntersectVolumeHJD(wallInterElem.colInterHJD, diffSolid, colErrorCpt, col3DCheckId)
        ' The only difference from GetTQIntersectVolume: walls go through
        ' GetIntersectVolumeTWall1, which handles only walls that have no midline.
        resultVolInfo.interTWallVol = GetIntersectVolumeTWall1(wallInterElem.colInterTWall, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interGirderVol = GetIntersectGirderVolume(wallInterElem.colInterGirder, isDedParallel1, isDedParallel2, isDedUnparallel, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.InterRFQGirderVol = GetIntersectRFQGirderVolume2(wallInterElem.listInterRFQGirder, isDedParallel1, isDedParallel2, isDedUnparallel, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interBoardVol = GetIntersectVolume(wallInterElem.colInterBoard, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interQFGCVol = GetIntersectVolume(wallInterElem.colInterQFGC, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interMCDVol = GetIntersectVolumeMCD(wallInterElem.colInterMCD, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interQWallVol = GetIntersectVolume(wallInterElem.colInterQWall, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interStairsLanding = GetIntersectVolume(wallInterElem.colInterStairsLanding, diffSolid, colErrorCpt, col3DCheckId)
        resultVolInfo.interLJYVol = GetIntersectVolume(wallInterElem.colInterLJY, diffSolid, colErrorCpt, col3DCheckId)

        AddErrorInfo(curEle, colErrorCpt, calcItem)

        Return resultVolInfo
    End Function

    '求砖墙体积_算图元是砖墙的交集体积
    Public Function GetIntersectVolumeTWall(colInterElem As Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' A null or empty collection, or an already consumed solid, yields 0 and leaves diffSolid
        ' untouched.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0.0
        End If

        Dim interSolid As Solid

        Dim totalVol As Double = 0.0
        Dim oneInferVol As Double = 0.0

        For Each curElem As Element In colInterElem
            Try
                Dim isStdReal As Boolean
                ' Walls whose structure-type property reads "多砖墙" get isStdReal = False. Any other
                ' wall is treated as standard unless it has no midline.
                If RevitDBOClass.GetProperValue(curElem, m_doc, "墙_构造_结构类型") = "多砖墙" Then
                    isStdReal = False
                Else
                    isStdReal = True

                    If GetWallMidlineObj(curElem) Is Nothing Then isStdReal = False
                End If

                ' The thickness comes from the wall type and is used with the midline to rebuild
                ' the wall's solid, rather than taking the element's own geometry.
                Dim dblWallIntersectPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curElem)
                Dim curWallLocLine = GetWallMidlineObj(curElem)

                ' When the class field isRectWall is set, the intersecting wall's midline is
                ' extended against curEle before the solid is built, so the rebuilt wall can reach
                ' into the current wall.
                If isRectWall Then
                    curWallLocLine = GetExtendWallLocation(curWallLocLine, curElem, curEle)
                End If

                Dim curInterSolid = GetWallSolid(curElem, curWallLocLine, dblWallIntersectPly, isStdReal)

                ' If there is no overlap, nothing is subtracted and the element is not recorded in
                ' col3DCheckId.
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, curInterSolid)
                If interSolid Is Nothing Then Continue For

                Dim leftSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, curInterSolid) ''差集
                ' Revit solids are in cubic feet; multiplying by 304.8 three times gives cubic
                ' millimetres. For example, 0.5 ft³ becomes 0.5 × 28,316,846.592 ≈ 14,158,423 mm³.
                oneInferVol = interSolid.Volume * 304.8 * 304.8 * 304.8

                totalVol += oneInferVol

                ' Shrinking the shared solid here means the next wall in the loop, and every later
                ' category in the caller, measures only what this wall did not already claim.
                diffSolid = leftSolid

                ' Ids are keyed by their string form. The Contains check keeps a wall that
                ' overlaps again from raising a duplicate-key error on Collection.Add.
                If col3DCheckId IsNot Nothing Then
                    If Not col3DCheckId.Contains(CStr(curElem.Id.IntegerValue)) Then
                        col3DCheckId.Add(curElem.Id.IntegerValue, curElem.Id.IntegerValue.ToString)
                    End If
                End If
            Catch ex As Exception
                ' On any failure, the whole collection is handed to GetIntersectVolume along
                ' with the shared error list. Its return value is added to totalVol.
                totalVol += GetIntersectVolume(colInterElem, diffSolid, colErrorCpt, col3DCheckId, isError)
            End Try
        Next

        Return totalVol
    End Function
    '求砖墙体积_算图元是砖墙的交集体积
    Public Function GetIntersectVolumeTWall1(colInterElem As Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' Same guard as GetIntersectVolumeTWall: no elements or no solid returns 0.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0.0
        End If

        Dim interSolid As Solid

        Dim totalVol As Double = 0.0
        Dim oneInferVol As Double = 0.0


        For Each curElem As Element In colInterElem
            ' Only walls without a midline are measured here; walls that have one are skipped
            ' entirely and add nothing to the total.
            If GetWallMidlineObj(curElem) Is Nothing Then
                Try
                    Dim isStdReal As Boolean
                    ' Unlike GetIntersectVolumeTWall, isStdReal is not cleared for a missing
                    ' midline, so a wall not of type "多砖墙" is treated as standard even though
                    ' every wall reaching this point has no midline.
                    If RevitDBOClass.GetProperValue(curElem, m_doc, "墙_构造_结构类型") = "多砖墙" Then
                        isStdReal = False
                    Else
                        isStdReal = True
                    End If

                    Dim dblWallIntersectPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curElem)
                    Dim curWallLocLine = GetWallMidlineObj(curElem)

                    If isRectWall Then
                        curWallLocLine = GetExtendWallLocation(curWallLocLine, curElem, curEle)
                    End If

                    Dim curInterSolid = GetWallSolid(curElem, curWallLocLine, dblWallIntersectPly, isStdReal)

                    interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, curInterSolid)
                    If interSolid Is Nothing Then Continue For

                    Dim leftSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, curInterSolid) ''差集
                    ' Same cubic-feet to cubic-millimetre conversion as in
                    ' GetIntersectVolumeTWall.
                    oneInferVol = interSolid.Volume * 304.8 * 304.8 * 304.8

                    totalVol += oneInferVol

                    ' The remaining solid is handed back ByRef, so walls later in the loop and the
                    ' caller's later categories see the reduced solid.
                    diffSolid = leftSolid

                    If col3DCheckId IsNot Nothing Then
                        If Not col3DCheckId.Contains(CStr(curElem.Id.IntegerValue)) Then
                            col3DCheckId.Add(curElem.Id.IntegerValue, curElem.Id.IntegerValue.ToString)
                        End If
                    End If
                Catch ex As Exception
                    ' A failure falls back to the generic routine for this wall alone; walls
                    ' with a midline are deducted by length in the caller and stay out.
                    totalVol += GetIntersectVolume(curElem, diffSolid, colErrorCpt, col3DCheckId, isError)
                End Try
            End If
        Next

        Return totalVol
    End Function


    '通用获取转角墙体积
    Public Sub GetQQIntersectVolume(curSolid As Solid, colInterPole As Collection, colInterTWall As Collection, colInterGirder As Collection, colInterBoard As Collection,
                                    colInterSlopeGirder As Collection, colInterSlopeBoard As Collection, colInterLJY As Collection, colInterBJY As Collection, colInterCT As Collection,
                                    ByRef outGirderVol As Double, ByRef outBoardVol As Double, ByRef outLJYVol As Double, ByRef outBJYVol As Double, ByRef outCTVol As Double,
                                    ByRef col3DCheckId As Collection, calcItem As String)
        ' The work runs only when at least one of the sloped girder, sloped board, LJY, BJY or CT
        ' collections has items. Otherwise no out parameter is assigned and the caller keeps
        ' whatever values it passed in.
        If (colInterSlopeGirder IsNot Nothing AndAlso colInterSlopeGirder.Count <> 0) OrElse
           (colInterSlopeBoard IsNot Nothing AndAlso colInterSlopeBoard.Count <> 0) OrElse
           (colInterLJY IsNot Nothing AndAlso colInterLJY.Count <> 0) OrElse
           (colInterBJY IsNot Nothing AndAlso colInterBJY.Count <> 0) OrElse
           (colInterCT IsNot Nothing AndAlso colInterCT.Count <> 0) Then
            Dim diffSolid As Solid = curSolid
            Dim colErrorCpt As New Collection

            ' The volumes from these four groups are discarded. They are passed no error list and
            ' no check-id list, so their failures and ids are not recorded. They run first so that
            ' their effect on the shared diffSolid comes before the measured groups below.
            GetIntersectVolume(colInterPole, diffSolid, Nothing, False)
            GetIntersectVolume(colInterTWall, diffSolid, Nothing, False)
            GetIntersectVolume(colInterGirder, diffSolid, Nothing, False)
            GetIntersectVolume(colInterBoard, diffSolid, Nothing, False)

            ' Sloped girders are measured before sloped boards, and both before LJY, BJY and CT,
            ' so any overlap shared between them is credited to the earlier group.
            outGirderVol = GetIntersectVolume(colInterSlopeGirder, diffSolid, colErrorCpt, col3DCheckId, False)
            outBoardVol = GetIntersectVolume(colInterSlopeBoard, diffSolid, colErrorCpt, col3DCheckId, False)

            outLJYVol = GetIntersectVolume(colInterLJY, diffSolid, colErrorCpt, col3DCheckId, False)
            outBJYVol = GetIntersectVolume(colInterBJY, diffSolid, colErrorCpt, col3DCheckId, False)
            outCTVol = GetIntersectVolume(colInterCT, diffSolid, colErrorCpt, col3DCheckId, False)

            ' Only failures from the five measured groups reach colErrorCpt, because the four
            ' earlier calls were given Nothing in its place.
            AddErrorInfo(curEle, colErrorCpt, calcItem)
        End If
    End Sub

End Class
