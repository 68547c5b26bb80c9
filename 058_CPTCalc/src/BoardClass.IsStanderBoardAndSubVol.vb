' Board geometry helpers for a partial class. IsStanderBoard splits an element's solid into
' bottom, side and hole-side faces, with areas in square metres and volume in cubic metres, and
' reports whether the element is a single planar-bottom floor, ceiling or roof. GetBoardSubVol and
' GetSlabSubVol run one intersection helper per category of neighbouring element held in a
' BoardInterElem against one working solid, store each result in a BoardVolInfo, and hand the
' gathered errors to AddErrorInfo under the calculation item. GetIntersectDGVolume sums overlaps
' in cubic millimetres and replaces the solid it gets by reference with what is left, so any
' helper called after it measures against the reduced solid.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports System.Math
Imports Autodesk.Revit.DB.Architecture
Imports CPTCalc.ModuleModel
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports CPTCalc.StructureClass
Imports CPTCalc.Form2020
Imports ProjectXmlAndImge
Imports CPTCalc.TeklaModel

Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Areas and volume are built with +=, so callers should pass zeros. The side and hole-side
    ''' lists, and the bottom list outside the host branch, must already exist because faces are
    ''' added to them. The result is True only for a floor, ceiling or roof with exactly one planar
    ''' bottom face, or one that yields no solids.
    ''' </summary>
    Private Function IsStanderBoard(elem As Element, ByRef bottonArea As Double, ByRef listBottomFace As List(Of Face),
                                    ByRef sideArea As Double, ByRef listSideFace As List(Of Face),
                                    ByRef holeSideArea As Double, ByRef listHoleSideFace As List(Of Face),
                                    ByRef volume As Double) As Boolean
        ' Host path: the bottom faces come from the host object itself, and the remaining faces
        ' are split against them.
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is RoofBase Then
            listBottomFace = GetHostObjectBottomListFace(elem)

            Dim solids = GetSolids(elem, False, ViewDetailLevel.Fine)
            ' With no solids, True comes back with only the bottom face list filled; the areas and
            ' volume stay as passed in.
            If solids Is Nothing OrElse solids.Length = 0 Then
                Return True
            End If
            Dim unionSolid = GetUnionSolid(solids)
            ' Revit works in feet, so the cube of 0.3048 turns cubic feet into cubic metres; 1 ft³
            ' becomes 0.028316846592 m³.
            volume = unionSolid.Volume * 0.3048 * 0.3048 * 0.3048
            ' Only the first edge loop of each bottom face is recorded, keyed by the edge hash
            ' code. Inner loops around openings are left out, so faces touching only those loops
            ' fall to the hole-side list below.
            Dim listAllEdges As New Dictionary(Of Integer, Edge)
            For Each curFace In listBottomFace
                bottonArea += curFace.Area * 0.3048 * 0.3048
                If curFace.EdgeLoops.Size > 0 Then
                    For Each curEdge As Edge In curFace.EdgeLoops(0)
                        If Not (listAllEdges.ContainsKey(curEdge.GetHashCode())) Then
                            listAllEdges.Add(curEdge.GetHashCode(), curEdge)
                        End If
                    Next
                End If
            Next
            ' Top faces are fetched so that they, like the bottom faces, can be skipped when the
            ' union solid's faces are classified.
            Dim listTopFace = GetHostObjectTopListFace(elem)
            ' Side and hole-side totals are reset here, unlike bottonArea, which keeps adding to
            ' whatever value the caller passed.
            sideArea = 0
            holeSideArea = 0
            For Each curFace As Face In unionSolid.Faces
                Dim bCheckBottom = False
                For Each curSideFace In listBottomFace
                    If curFace.Equals(curSideFace) Then
                        bCheckBottom = True
                        Exit For
                    End If
                Next
                If bCheckBottom = True Then
                    Continue For
                End If
                For Each curSideFace In listTopFace
                    If curFace.Equals(curSideFace) Then
                        bCheckBottom = True
                        Exit For
                    End If
                Next
                If bCheckBottom = True Then
                    Continue For
                End If
                ' A face counts as an outer side face when any of its edges has the hash of an
                ' outer-loop bottom edge; every other non-top, non-bottom face, such as the wall
                ' of an opening, counts as a hole side.
                Dim bIsSideFace = False
                For Each curloop As EdgeArray In curFace.EdgeLoops
                    For Each curEdge As Edge In curloop
                        If listAllEdges.ContainsKey(curEdge.GetHashCode()) Then
                            bIsSideFace = True
                            Exit For
                        End If
                    Next
                    If bIsSideFace Then Exit For
                Next
                If bIsSideFace Then
                    sideArea += curFace.Area * 0.3048 * 0.3048
                    listSideFace.Add(curFace)
                Else
                    holeSideArea += curFace.Area * 0.3048 * 0.3048
                    listHoleSideFace.Add(curFace)
                End If
            Next
            ' Several bottom faces, or a curved one, mark the board as non-standard even though
            ' all the areas above were still filled in.
            If listBottomFace.Count > 1 OrElse TypeOf (listBottomFace.Item(0)) IsNot PlanarFace Then
                Return False
            End If
            Return True
        Else
            ' Non-host path: faces are classified by their own normals, because no host top or
            ' bottom faces are available.
            Dim elemSolid = GetUnionSolid(GetSolids(elem, False, ViewDetailLevel.Fine))
            If elemSolid Is Nothing Then
                Return False
            End If
            volume = elemSolid.Volume * 0.3048 * 0.3048 * 0.3048
            For Each curFace As Face In elemSolid.Faces
                ' The normal is sampled only at UV (0.5, 0.5), so a curved face is classified by
                ' its direction at that one point.
                Dim zNormal = curFace.ComputeNormal(New UV(0.5, 0.5)).Z
                ' A Z component within PRECISION of -1 means a downward face, so it is a bottom;
                ' within PRECISION of +1 it is a top face and is ignored; anything else, including
                ' sloped faces, is added to the side total.
                If Math.Abs(zNormal + 1) < PRECISION Then
                    listBottomFace.Add(curFace)
                    bottonArea += curFace.Area * 0.3048 * 0.3048
                ElseIf Math.Abs(zNormal - 1) < PRECISION Then
                    Continue For
                Else
                    sideArea += curFace.Area * 0.3048 * 0.3048
                    listSideFace.Add(curFace)
                End If
            Next
            ' This branch always returns False, so non-host elements are never treated as standard
            ' boards, but their areas and volume are still filled in.
            Return False
        End If
    End Function
    ''' <summary>
    ''' A missing solid or a missing intersection set gives an empty BoardVolInfo. Every helper
    ''' shares one working solid and one error collection, so the order of the calls decides which
    ''' category an overlapping region is counted under.
    ''' </summary>
    Private Function GetBoardSubVol(boardSolid As Solid, interElem As BoardInterElem, ByRef col3DCheckId As Collection, CalcItem As String) As BoardVolInfo
        Dim volInfo As BoardVolInfo = New BoardVolInfo()
        If boardSolid Is Nothing Then
            Return volInfo
        End If
        Dim tmpSolid = boardSolid
        If interElem Is Nothing Then
            Return volInfo
        End If
        Dim colErrorCpt As New Collection()
        ' Hole solids are the only category measured without col3DCheckId, so their elements are
        ' never recorded for the 3D check.
        volInfo.interHoleVol = GetIntersectVolume(interElem.holeSolid, tmpSolid, colErrorCpt)
        volInfo.interZDVol = GetIntersectVolume(interElem.colInterZD, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interMTJVol = GetIntersectVolume(interElem.colInterMTJ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interSBJCVol = GetIntersectVolume(interElem.colInterSBJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interDLJCVol = GetIntersectVolume(interElem.colInterDLJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interJCLVol = GetIntersectVolume(interElem.colInterJCL, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interTXJCVol = GetIntersectVolume(interElem.colInterTXJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZZVol = GetIntersectVolumeYZZ(interElem.colInterYZZ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZLVol = GetIntersectVolumeYZL(interElem.colInterYZL, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZQVol = GetIntersectVolumeYZQ(interElem.colInterYZQ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZBVol = GetIntersectVolumeYZB(interElem.colInterYZB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZYTBVol = GetIntersectVolumeYZYTB(interElem.colInterYZYTB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZKTBVol = GetIntersectVolumeYZKTB(interElem.colInterYZKTB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZLTVol = GetIntersectVolumeYZLT(interElem.colInterYZLT, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interXGVol = GetIntersectVolume(interElem.colInterXG, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interZMVol = GetIntersectVolume(interElem.colInterZM, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interPoleVol = GetIntersectVolume(interElem.colInterPole, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interHJDVol = GetIntersectVolumeHJD(interElem.colInterHJD, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interTWallVol = GetIntersectVolume(interElem.colInterTWall, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interGirderVol = GetIntersectVolume(interElem.colInterGirder, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interJSJVol = GetIntersectVolume(interElem.colInterJsj, tmpSolid, colErrorCpt, col3DCheckId)
        ' GetIntersectDGVolume replaces tmpSolid with the board minus each DG overlap, so the BJY
        ' and board intersections after it are measured against the reduced solid.
        volInfo.interDGVol = GetIntersectDGVolume(interElem.colInterDG, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interBJYVol = GetIntersectVolume(interElem.colInterBJY, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interBoardVol = GetIntersectVolume(interElem.colInterBoard, tmpSolid, colErrorCpt, col3DCheckId)
        ' All intersection failures gathered above are reported once, tagged with CalcItem.
        AddErrorInfo(curEle, colErrorCpt, CalcItem)
        Return volInfo
    End Function
    ''' <summary>
    ''' Returns 0 when the list is empty or the solid is missing. For each element the overlap
    ''' volume is added up, and the overlap is carved out of diffSolid so that a later element
    ''' covering the same region is not counted twice.
    ''' </summary>
    Public Function GetIntersectDGVolume(colInterElem As Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection,
                                         ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0
        End If
        Dim interVolume As Double = 0
        For Each interElement As Element In colInterElem
            Try
                Dim dgSolid = GetDGSolid(interElement)
                ' An element whose solid does not meet the current remainder is skipped without
                ' changing diffSolid or recording its id.
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, dgSolid)
                If interSolid Is Nothing Then
                    Continue For
                End If
                Dim differenceSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, dgSolid)
                ' Here 304.8 mm per foot is cubed, so 1 ft³ of overlap adds 28,316,846.592 mm³.
                ' The units are millimetres, unlike the cubic metres used by IsStanderBoard.
                interVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                ' The caller's solid is replaced by reference, so the next element and the
                ' caller's later helpers see only what is left.
                diffSolid = differenceSolid
                ' Ids are stored with the id text as key, so each element is recorded once; when
                ' no collection is passed, recording is skipped.
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(interElement.Id.IntegerValue)) Then
                    Continue For
                End If
                col3DCheckId.Add(interElement.Id.IntegerValue, interElement.Id.IntegerValue.ToString())
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(interElement, colErrorCpt)
                isError = True
            End Try
        Next
        Return interVolume
    End Function
    ''' <summary>
    ''' Same pattern as GetBoardSubVol, but hole, BJY and board intersections are not computed, so
    ''' those BoardVolInfo fields keep their defaults.
    ''' </summary>
    Private Function GetSlabSubVol(slabSolid As Solid, interElem As BoardInterElem, ByRef col3DCheckId As Collection, CalcItem As String) As BoardVolInfo
        Dim volInfo As BoardVolInfo = New BoardVolInfo()
        If slabSolid Is Nothing Then
            Return volInfo
        End If
        Dim tmpSolid = slabSolid
        If interElem Is Nothing Then
            Return volInfo
        End If
        Dim colErrorCpt As New Collection()
        ' As in GetBoardSubVol, one working solid and one error collection are shared by every
        ' call, and the order of the calls is kept the same.
        volInfo.interZDVol = GetIntersectVolume(interElem.colInterZD, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interMTJVol = GetIntersectVolume(interElem.colInterMTJ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interSBJCVol = GetIntersectVolume(interElem.colInterSBJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interDLJCVol = GetIntersectVolume(interElem.colInterDLJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interJCLVol = GetIntersectVolume(interElem.colInterJCL, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interTXJCVol = GetIntersectVolume(interElem.colInterTXJC, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZZVol = GetIntersectVolumeYZZ(interElem.colInterYZZ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZLVol = GetIntersectVolumeYZL(interElem.colInterYZL, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZQVol = GetIntersectVolumeYZQ(interElem.colInterYZQ, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZBVol = GetIntersectVolumeYZB(interElem.colInterYZB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZYTBVol = GetIntersectVolumeYZYTB(interElem.colInterYZYTB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZKTBVol = GetIntersectVolumeYZKTB(interElem.colInterYZKTB, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interYZLTVol = GetIntersectVolumeYZLT(interElem.colInterYZLT, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interXGVol = GetIntersectVolume(interElem.colInterXG, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interZMVol = GetIntersectVolume(interElem.colInterZM, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interPoleVol = GetIntersectVolume(interElem.colInterPole, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interHJDVol = GetIntersectVolumeHJD(interElem.colInterHJD, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interTWallVol = GetIntersectVolume(interElem.colInterTWall, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interGirderVol = GetIntersectVolume(interElem.colInterGirder, tmpSolid, colErrorCpt, col3DCheckId)
        volInfo.interJSJVol = GetIntersectVolume(interElem.colInterJsj, tmpSolid, colErrorCpt, col3DCheckId)
        ' DG elements go through GetIntersectVolume here rather than GetIntersectDGVolume, so
        ' GetDGSolid is not used for slabs.
        volInfo.interDGVol = GetIntersectVolume(interElem.colInterDG, tmpSolid, colErrorCpt, col3DCheckId)
        AddErrorInfo(curEle, colErrorCpt, CalcItem)
        Return volInfo
    End Function

End Class
