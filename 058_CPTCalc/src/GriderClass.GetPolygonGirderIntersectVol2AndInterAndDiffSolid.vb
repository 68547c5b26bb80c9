' Measures how much of a girder's solid overlaps each category of neighbouring element, and splits
' neighbouring elements' solids into the part inside and the part outside a given solid, using
' Revit geometry with the project's Intersect and CalcGeometry3D helpers. The two
' GetPolygonGirderIntersectVol2 overloads build the girder solid and run one volume routine per
' element category into a GirderVolInfo. Elements that fail go into one shared collection, which
' AddErrorInfo reports at the end. The T-wall routine takes the girder solid by reference and
' hands back what is left after subtracting each wall, so every category measured after it sees
' the reduced solid. The GetInterAndDiffSolid routines fill inside and outside solid lists tagged
' with element ids, and the first one filters walls by whether their midline is parallel to the
' girder midline.
Imports Autodesk.Revit.DB

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Fills one volume field per category and stops at the first category whose call leaves
    ''' isError True. On that path the caller's col3DCheckId is rebound to a new empty collection,
    ''' which drops every id gathered by earlier categories, and Nothing is returned, so callers
    ''' must test the result before reading any field.
    ''' </summary>
    Private Function GetPolygonGirderIntersectVol2(ByVal curEle As Element, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean,
                                              ByVal girderInterElem As GirderVolInterELem, ByRef col3DCheckId As Collection,
                                                 ByVal calcItem As String, ByRef isError As Boolean) As GirderVolInfo
        Dim girderVolInfo As New GirderVolInfo
        Dim curSolid As Solid = CalcGeometry3D.ExtraSolid(curEle)
        ' Shared by every category call and passed where the routines expect their error
        ' collection; GetIntersectTWallVolume1 logs failed walls into it. It is only reported,
        ' through AddErrorInfo, when no call raised isError.
        Dim colNoVol As New Collection
        '梁和YZZ相交计算体积
        girderVolInfo.interYZZVol += GetIntersectVolumeYZZ(girderInterElem.colInterYZZ, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZL相交计算体积
        girderVolInfo.interYZLVol += GetIntersectVolumeYZL(girderInterElem.colInterYZL, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZQ相交计算体积
        girderVolInfo.interYZQVol += GetIntersectVolumeYZQ(girderInterElem.colInterYZQ, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZB相交计算体积
        girderVolInfo.interYZBVol += GetIntersectVolumeYZB(girderInterElem.colInterYZB, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZYTB相交计算体积
        girderVolInfo.interYZYTBVol += GetIntersectVolumeYZYTB(girderInterElem.colInterYZYTB, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZKTB相交计算体积
        girderVolInfo.interYZKTBVol += GetIntersectVolumeYZKTB(girderInterElem.colInterYZKTB, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        '梁和YZLT相交计算体积
        girderVolInfo.interYZLTVol += GetIntersectVolumeYZLT(girderInterElem.colInterYZLT, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interXGVol += GetIntersectVolume(girderInterElem.colInterXG, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        girderVolInfo.interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        girderVolInfo.interZMVol += GetIntersectVolume(girderInterElem.colInterZM, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interHJDVol += GetIntersectVolumeHJD(girderInterElem.colInterHJD, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        ' curSolid goes to a ByRef parameter, and this call replaces it with the girder solid
        ' minus every wall it measured. The girder, board and TYTG volumes below are therefore
        ' taken from the remaining solid, so a region already counted against a wall is not
        ' counted again. Moving a category above this call changes its result.
        girderVolInfo.interTWallVol += GetIntersectTWallVolume1(girderInterElem.colInterTWall, isDedParallel1, isDedParallel2, isDedUnparallel, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interGirderVol += GetIntersectVolume(girderInterElem.colInterGirder, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If
        girderVolInfo.interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        girderVolInfo.interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, curSolid, colNoVol, col3DCheckId, isError)
        If isError Then
            col3DCheckId = New Collection
            Return Nothing
        End If

        ' Reached only when every category finished without isError; the elements collected in
        ' colNoVol are reported against curEle under calcItem.
        AddErrorInfo(curEle, colNoVol, calcItem)

        Return girderVolInfo
    End Function
    ''' <summary>
    ''' Runs the same category sequence as the overload above but propagates no error. Each routine
    ''' receives the literal False for its ByRef isError, and VB passes that as a temporary, so
    ''' failures are never seen here. Every category is still measured and col3DCheckId is kept
    ''' whatever happens.
    ''' </summary>
    Private Function GetPolygonGirderIntersectVol2(ByVal curEle As Element, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean,
                                              ByVal girderInterElem As GirderVolInterELem, ByRef col3DCheckId As Collection,
                                                   ByVal calcItem As String) As GirderVolInfo
        Dim girderVolInfo As New GirderVolInfo
        ' The solid comes from CreationClass.CreateGirderSolid rather than
        ' CalcGeometry3D.ExtraSolid, so the two overloads can measure against different girder
        ' shapes for the same element.
        Dim curSolid As Solid = CreationClass.CreateGirderSolid(curEle)
        Dim colNoVol As New Collection
        '梁和YZZ相交计算体积
        girderVolInfo.interYZZVol += GetIntersectVolumeYZZ(girderInterElem.colInterYZZ, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZL相交计算体积
        girderVolInfo.interYZLVol += GetIntersectVolumeYZL(girderInterElem.colInterYZL, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZQ相交计算体积
        girderVolInfo.interYZQVol += GetIntersectVolumeYZQ(girderInterElem.colInterYZQ, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZB相交计算体积
        girderVolInfo.interYZBVol += GetIntersectVolumeYZB(girderInterElem.colInterYZB, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZYTB相交计算体积
        girderVolInfo.interYZYTBVol += GetIntersectVolumeYZYTB(girderInterElem.colInterYZYTB, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZKTB相交计算体积
        girderVolInfo.interYZKTBVol += GetIntersectVolumeYZKTB(girderInterElem.colInterYZKTB, curSolid, colNoVol, col3DCheckId, False)

        '梁和YZLT相交计算体积
        girderVolInfo.interYZLTVol += GetIntersectVolumeYZLT(girderInterElem.colInterYZLT, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interXGVol += GetIntersectVolume(girderInterElem.colInterXG, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interMTJVol += GetIntersectVolume(girderInterElem.colInterMTJ, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interDLJCVol += GetIntersectVolume(girderInterElem.colInterDLJC, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interJSJVol += GetIntersectVolume(girderInterElem.colInterJSJ, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interJCLVol += GetIntersectVolume(girderInterElem.colInterJCL, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interTXJCVol += GetIntersectVolume(girderInterElem.colInterTXJC, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interSBJCVol += GetIntersectVolume(girderInterElem.colInterSBJC, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interZMVol += GetIntersectVolume(girderInterElem.colInterZM, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interPoleVol += GetIntersectVolume(girderInterElem.colInterPole, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interHJDVol += GetIntersectVolumeHJD(girderInterElem.colInterHJD, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interTWallVol += GetIntersectTWallVolume(girderInterElem.colInterTWall, isDedParallel1, isDedParallel2, isDedUnparallel, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interGirderVol += GetIntersectVolume(girderInterElem.colInterGirder, curSolid, colNoVol, col3DCheckId, False)

        girderVolInfo.interBoardVol += GetIntersectVolume(girderInterElem.colInterBoard, curSolid, colNoVol, col3DCheckId, False)


        girderVolInfo.interTYTGVol += GetIntersectVolume(girderInterElem.colInterTYTG, curSolid, colNoVol, col3DCheckId, False)


        AddErrorInfo(curEle, colNoVol, calcItem)

        Return girderVolInfo
    End Function
    ''' <summary>
    ''' Splits boards by the value from GetBoardXS. A value within 0.0001 of 1 goes to
    ''' colCrossBoard1 and anything else to colCrossBoard2; for example, 0.99995 lands in the first
    ''' and 0.9 in the second. Both collections must already exist, and nothing is cleared first, so
    ''' repeated calls append.
    ''' </summary>
    Private Sub GetIntersectBoard(ByVal colBoard As Collection, ByRef colCrossBoard1 As Collection, ByRef colCrossBoard2 As Collection)
        For Each board As Element In colBoard
            If Math.Abs(BoardClass.GetBoardXS(m_doc, m_app, board, False) - 1) < 0.0001 Then
                colCrossBoard1.Add(board)
            Else
                colCrossBoard2.Add(board)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each element with a wall midline, unions its fine-detail solids, then records the part
    ''' inside curSolid in dicInterSolid and the part outside in dicDiffSolid, each tagged with the
    ''' element's integer id. An element can therefore appear in both lists. isError is only ever
    ''' set to True here, so after the loop it tells whether any element failed.
    ''' </summary>
    Public Sub GetInterAndDiffSolid2(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean,
                                ByVal colInterElem As Collection, ByRef dicInterSolid As List(Of CptLib.SolidInfo), ByRef dicDiffSolid As List(Of CptLib.SolidInfo),
                                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' A Nothing or empty input returns at once and leaves both lists untouched.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each oEle As Element In colInterElem
            Dim midLine As CadLib.GraphicsBlock = GetWallMidlineObj(oEle)
            ' Elements without a wall midline contribute to neither list.
            If midLine Is Nothing Then Continue For
            '可能是UniteObject

            Dim oSolids() As Solid = CalcGeometry3D.GetSolids(oEle, False, ViewDetailLevel.Fine)
            ' Elements that yield no solids are skipped the same way.
            If oSolids Is Nothing OrElse oSolids.Length = 0 Then Continue For
            Dim unionSolid As Solid = Intersect.GetUnionSolid(oSolids)
            Dim interSolid As Solid = Nothing
            ' If the intersection throws, the element is logged but interSolid stays Nothing. The
            ' branch below then treats the element as not overlapping and puts its whole union
            ' into dicDiffSolid.
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, unionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(oEle, colErrorCpt)
                isError = True
            End Try

            ' With no overlap, the whole unioned element counts as outside, and the difference
            ' step below is skipped for it.
            If interSolid Is Nothing Then
                dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, unionSolid)) '按照构件整块加 导致无法拆分
                Continue For
            Else
                dicInterSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, interSolid))
            End If

            'dicDiffSolid
            Try '取任一不为空
                ' Subtracts the whole curSolid first. Only if that throws is the element's own
                ' intersection subtracted instead, which describes the same region because union
                ' minus (union ∩ cur) equals union minus cur. The element is logged only when both
                ' attempts fail.
                Dim newDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(unionSolid, curSolid)
                If newDiffSolid IsNot Nothing Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, newDiffSolid))
                End If
            Catch ex As Exception
                Try
                    Dim newDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(unionSolid, interSolid)
                    If newDiffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, newDiffSolid))
                    End If
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(oEle, colErrorCpt)
                    isError = True
                End Try

            End Try


        Next
    End Sub
    ''' <summary>
    ''' Does the same inside/outside split as GetInterAndDiffSolid2, but first uses GriderMidLine
    ''' and the flags to decide whether each element takes part. For a parallel wall, isDedParallel1
    ''' or isDedParallel3 admits it, while isDedParallel2 admits it only as far as IsAnGirder
    ''' accepts it. The flags are tested in that order, so the first True one wins. A non-parallel
    ''' wall needs isDedUnparallel. A wall the flags reject is skipped entirely and lands in neither
    ''' list.
    ''' </summary>
    Public Sub GetInterAndDiffSolid1(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean,
                                    ByVal colInterElem As Collection, ByRef dicInterSolid As List(Of CptLib.SolidInfo), ByRef dicDiffSolid As List(Of CptLib.SolidInfo),
                                    ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each oEle As Element In colInterElem
            Dim midLine As CadLib.GraphicsBlock = GetWallMidlineObj(oEle)
            If midLine Is Nothing Then Continue For
            Dim isParallel As Boolean = False
            Dim isIntersect As Boolean = False
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(GriderMidLine, midLine) Then
                If isDedParallel1 Then
                    isParallel = True
                    isIntersect = True
                ElseIf isDedParallel2 Then
                    isParallel = True
                    ' CInt rounds to the nearest integer with halves going to even, so a ply of
                    ' 200.5 becomes 200 before IsAnGirder compares it.
                    Dim ply As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, oEle))
                    ' IsAnGirder receives the wall midline and ply with the girder midline and
                    ' width (also passed through CInt); only its True result lets the overlap into
                    ' dicInterSolid.
                    If IsAnGirder(midLine, ply, GriderMidLine, CInt(width)) Then
                        isIntersect = True
                    End If
                ElseIf isDedParallel3 Then
                    isParallel = True
                    isIntersect = True
                Else
                    ' With no parallel flag set, a parallel wall is dropped before any geometry is
                    ' computed.
                    Continue For
                End If
            Else
                If isDedUnparallel Then
                    isParallel = True
                    isIntersect = True
                Else
                    ' Likewise, a non-parallel wall without isDedUnparallel is dropped before any
                    ' geometry work.
                    Continue For
                End If
            End If

            '可能是UniteObject
            Dim oSolids() As Solid = CalcGeometry3D.GetSolids(oEle, False, ViewDetailLevel.Fine)
            If oSolids Is Nothing OrElse oSolids.Length = 0 Then Continue For
            Dim unionSolid As Solid = Intersect.GetUnionSolid(oSolids)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, unionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(oEle, colErrorCpt)
                isError = True
            End Try

            If interSolid Is Nothing Then
                dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, unionSolid)) '按照构件整块加 导致无法拆分
                Continue For
            Else
                ' isParallel is True on every path that reaches here, so only isIntersect decides.
                ' isIntersect is False only when isDedParallel2 chose the wall and IsAnGirder
                ' rejected it. In that case the overlap stays out of dicInterSolid while the
                ' outside part below is still recorded, so the overlap ends up in neither list.
                If isParallel Then
                    If isIntersect Then
                        dicInterSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, interSolid))
                    End If
                End If
            End If


            'dicDiffSolid
            Try '取任一不为空
                ' Uses the same fallback as in GetInterAndDiffSolid2: subtract curSolid, else
                ' subtract the element's own intersection, else log the element.
                Dim newDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(unionSolid, curSolid)
                If newDiffSolid IsNot Nothing Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, newDiffSolid))
                End If
            Catch ex As Exception
                Try
                    Dim newDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(unionSolid, interSolid)
                    If newDiffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(oEle.Id.IntegerValue, newDiffSolid))
                    End If
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(oEle, colErrorCpt)
                    isError = True
                End Try

            End Try


        Next
    End Sub
    ''' <summary>
    ''' Sums, in cubic millimetres, the volume each wall cuts from diffSolid, and removes each wall
    ''' from diffSolid as it goes. A region shared by two walls is therefore counted once, against
    ''' the first wall in collection order. The caller's solid is left as the remainder.
    ''' </summary>
    Public Function GetIntersectTWallVolume1(ByVal colInterElem As Collection, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean,
                                            ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' Returns 0 and changes nothing when there are no walls or no solid.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim interTotalVol As Double = 0
        For Each oEle As Element In colInterElem
            Dim ply As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, oEle))
            Dim midLine As CadLib.GraphicsBlock = GetWallMidlineObj(oEle)
            If midLine Is Nothing Then Continue For
            '可能是UniteObject
            Dim oSolids() As Solid = CalcGeometry3D.GetSolids(oEle, False, ViewDetailLevel.Fine)
            Dim unionSolid As Solid = Intersect.GetUnionSolid(oSolids)
            Try
                ' Any exception in this block logs the wall into colErrorCpt, sets isError and
                ' moves on to the next wall. isError is never reset, so one failure stays visible
                ' to the caller.
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, unionSolid)
                If interSolid Is Nothing Then
                    Continue For
                Else
                    ' The difference is computed before the volume is added. If it throws, neither
                    ' the total nor diffSolid changes for this wall.
                    Dim newDiffSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, unionSolid)
                    ' 304.8 mm per foot, cubed, gives 28,316,846.592 mm³ per ft³. For example, an
                    ' overlap of 0.5 ft³ adds 14,158,423.296.
                    interTotalVol += interSolid.Volume * 304.8 * 304.8 * 304.8 '立方英尺转换为立方毫米
                    ' Every later wall is intersected against this reduced solid.
                    diffSolid = newDiffSolid
                    ' Collection.Add throws on a duplicate key, so an id already present under its
                    ' string form is skipped instead of added twice. Continue For inside Try still
                    ' runs the Finally block.
                    If col3DCheckId.Contains(CStr(oEle.Id.IntegerValue)) Then Continue For
                    col3DCheckId.Add(oEle.Id.IntegerValue, oEle.Id.IntegerValue.ToString)
                End If
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(oEle, colErrorCpt)
                isError = True
            Finally
                ' Runs on every path, including Continue For and exceptions, releasing the unioned
                ' wall solid built for this iteration.
                unionSolid?.Dispose()
            End Try
        Next
        Return interTotalVol
    End Function
End Class
