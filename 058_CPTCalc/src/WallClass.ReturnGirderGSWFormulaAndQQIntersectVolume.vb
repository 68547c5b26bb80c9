' Builds the deduction formula text and total length for a wall's girder-board records, and
' measures how much of a wall solid is occupied by each category of intersecting element.
' ReturnGirderGSWFormula groups records whose lengths match, writes one formula term per group and
' adds the net lengths into a caller-owned total. The two GetQQIntersectVolume overloads fill a
' WallVolInfo by running one intersection helper per category against the wall solid, sharing one
' error collection and the caller's 3D-check id collection. GetIntersectQWallVolume builds each
' element's solid, falling back to GetQWallSolid, and subtracts it from the working solid so later
' elements see only what remains.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.Architecture
Imports ComponentReport.TJWinTools
Imports CPTCalc.SZLHgjclCalc

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Produces a ";"-separated formula string and adds the net lengths into result, which is not
    ''' reset here, so the caller must initialise it. listCurve must already exist; the curve of
    ''' every record kept for grouping is appended to it.
    ''' </summary>
    Private Function ReturnGirderGSWFormula(colGirderInfo As Collection, ByRef result As Double, ByRef listCurve As List(Of Curve)) As String
        ' Empty input returns "0", while input whose records are all skipped returns an empty
        ' string.
        If colGirderInfo Is Nothing OrElse colGirderInfo.Count = 0 Then
            Return "0"
        End If

        Dim strResult As String = ""
        ' Holds the 1-based indexes already counted as duplicates of an earlier record, so the
        ' outer loop does not emit them again.
        Dim colHasOverId As New Collection
        Dim i As Integer
        ' Each surviving index i becomes a group head, and later matching indexes are folded into
        ' its count.
        For i = 1 To colGirderInfo.Count
            If colHasOverId.Contains(i) = True Then
                Continue For
            End If
            Dim iCount As Integer = 1
            Dim dblTmpLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).len
            Dim dblTmpPoleLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).poleLen
            Dim dblTmpWallLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).wallLen
            Dim dblTmpGirderLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).girderLen
            Dim dblTmpBoardLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).boardLen
            Dim dblTmpMCDLen As Double = CType(colGirderInfo.Item(i), GirderBoardGswInfo).MCDLen
            Dim webCurve As Curve = CType(colGirderInfo.Item(i), GirderBoardGswInfo).curve
            ' Records with realLen below 0.1 are neither grouped nor added to listCurve.
            If CType(colGirderInfo.Item(i), GirderBoardGswInfo).realLen() < 0.1 Then
                Continue For
            End If
            ' The head's curve is added before its matches' curves, so listCurve follows grouping
            ' order rather than input order.
            listCurve.Add(webCurve)
            Dim j As Integer
            ' Only indexes after i are scanned; earlier ones were either heads themselves or
            ' already claimed.
            For j = i + 1 To colGirderInfo.Count
                If colHasOverId.Contains(j) = True Then
                    Continue For
                End If
                Dim webLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).len
                Dim poleLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).poleLen
                Dim wallLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).wallLen
                Dim girderLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).girderLen
                Dim boardLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).boardLen
                Dim MCDLen As Double = CType(colGirderInfo.Item(j), GirderBoardGswInfo).MCDLen
                Dim web2DCurve As Curve = CType(colGirderInfo.Item(j), GirderBoardGswInfo).curve
                If CType(colGirderInfo.Item(j), GirderBoardGswInfo).realLen() < 0.1 Then
                    Continue For
                End If
                ' All six lengths must agree within PRECISION for two records to be the same term.
                ' The pole length allows equality at the tolerance, while the others require
                ' strictly less.
                If Math.Abs(webLen - dblTmpLen) < PRECISION AndAlso Math.Abs(poleLen - dblTmpPoleLen) <= PRECISION AndAlso Math.Abs(girderLen - dblTmpGirderLen) < PRECISION AndAlso Math.Abs(MCDLen - dblTmpMCDLen) < PRECISION AndAlso Math.Abs(girderLen - dblTmpGirderLen) < PRECISION AndAlso Math.Abs(wallLen - dblTmpWallLen) < PRECISION AndAlso Math.Abs(boardLen - dblTmpBoardLen) < PRECISION Then
                    iCount = iCount + 1
                    ' The index is stored as both item and key so Contains can find it by index
                    ' later.
                    colHasOverId.Add(j, j)
                    listCurve.Add(web2DCurve)
                End If

            Next

            ' Example: records A(len 3000), B(len 2000, pole 300) and C equal to A. At i=1, C
            ' matches, so iCount=2 and the output is the short label with 3×2, adding 6000. At
            ' i=2, the output is the deduction label 2-0.3-0-0-0-0, adding 1700. At i=3, the
            ' record is skipped. The total is 7700.
            If iCount = 1 Then
                ' A zero-length head produces no term, but its curve and any matched curves are
                ' already in listCurve.
                If dblTmpLen = 0 Then
                    Continue For
                End If
                ' Only pole, girder, MCD and wall lengths decide the short label. A record with
                ' only a board length therefore gets the short label and no board deduction.
                If dblTmpPoleLen + dblTmpGirderLen + dblTmpMCDLen + dblTmpWallLen = 0 Then
                    ' Lengths are divided by 1000 and formatted by CTDbl for display, while result
                    ' keeps the undivided values.
                    strResult = strResult & "圈梁(含木吊顶)" & CTDbl(dblTmpLen / 1000) & ";"
                    result = result + dblTmpLen
                Else
                    strResult = strResult & "圈梁(减柱宽" & CTDbl(dblTmpLen / 1000) & "-" & CTDbl(dblTmpPoleLen / 1000) & "-" & CTDbl(dblTmpWallLen / 1000) & "-" & CTDbl(dblTmpGirderLen / 1000) & "-" & CTDbl(dblTmpBoardLen / 1000) & "-" & CTDbl(dblTmpMCDLen / 1000) & ";"
                    ' Net length is the head length minus all five deductions, including the board
                    ' length.
                    result = result + (dblTmpLen - dblTmpPoleLen - dblTmpWallLen - dblTmpGirderLen - dblTmpMCDLen - dblTmpBoardLen)
                End If

            Else
                If dblTmpLen = 0 Then
                    Continue For
                End If
                If dblTmpPoleLen + dblTmpGirderLen + dblTmpMCDLen + dblTmpWallLen = 0 Then
                    strResult = strResult & "圈梁(含木吊顶)" & CTDbl(dblTmpLen / 1000) & "×" & iCount.ToString & ";"
                    ' For a group, the formula term shows the multiplier and result adds the
                    ' length times the group size.
                    result = result + dblTmpLen * iCount
                Else
                    strResult = strResult & "圈梁(减柱宽" & CTDbl(dblTmpLen / 1000) & "-" & CTDbl(dblTmpPoleLen / 1000) & "-" & CTDbl(dblTmpWallLen / 1000) & "-" & CTDbl(dblTmpGirderLen / 1000) & "-" & CTDbl(dblTmpBoardLen / 1000) & "-" & CTDbl(dblTmpMCDLen / 1000) & "×" & iCount.ToString & ";"
                    ' Same deduction as the single case, multiplied by the number of matching
                    ' records.
                    result = result + (dblTmpLen - dblTmpPoleLen - dblTmpWallLen - dblTmpGirderLen - dblTmpMCDLen - dblTmpBoardLen) * iCount
                End If

            End If
        Next
        ' Removes the separator left after the last term so the formula ends with a value.
        If Not String.IsNullOrEmpty(strResult) AndAlso strResult.Length > 0 AndAlso strResult.Substring(strResult.Length - 1) = ";" Then
            strResult = strResult.Substring(0, strResult.Length - 1)
        End If
        Return strResult

    End Function

    ''' <summary>
    ''' Fills a WallVolInfo for the wall solid, one field per intersecting category, using the
    ''' generic helper for the QWall and TWall categories.
    ''' </summary>
    Private Function GetQQIntersectVolume(curSolid As Solid, ByVal wallInterElem As WallInterElem,
                                          ByRef col3DCheckId As Collection, calcItem As String)
        Dim wallVihJd As New WallVolInfo
        ' The helpers receive this local rather than curSolid, so any helper that replaces its
        ' solid argument cannot change the caller's variable.
        Dim CurSolid1 As Solid = curSolid
        ' One error collection gathers failures from every category and is reported once at the
        ' end.
        Dim colErr As New Collection

        ' Categories run in a fixed order and all write element ids into the same col3DCheckId, so
        ' an id recorded by an earlier category is already present for later ones.
        wallVihJd.interYZZVol = GetIntersectVolumeYZZ(wallInterElem.colInterYZZ, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZLVol = GetIntersectVolumeYZL(wallInterElem.colInterYZL, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZQVol = GetIntersectVolumeYZQ(wallInterElem.colInterYZQ, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZBVol = GetIntersectVolumeYZB(wallInterElem.colInterYZB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZYTBVol = GetIntersectVolumeYZYTB(wallInterElem.colInterYZYTB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZKTBVol = GetIntersectVolumeYZKTB(wallInterElem.colInterYZKTB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZLTVol = GetIntersectVolumeYZLT(wallInterElem.colInterYZLT, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interZDVol = GetIntersectVolume(wallInterElem.colInterZD, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interZMVol = GetIntersectVolume(wallInterElem.colInterZM, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interPoleVol = GetIntersectVolume(wallInterElem.colInterPole, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.InterRFQPoleVol = GetIntersectVolume(wallInterElem.listInterRFQPole, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interHJDVol = GetIntersectVolumeHJD(wallInterElem.colInterHJD, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.interTWallVol = GetIntersectVolume(wallInterElem.colInterTWall, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.interGirderVol = GetIntersectVolume(wallInterElem.colInterGirder, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.InterRFQGirderVol = GetIntersectVolume(wallInterElem.listInterRFQGirder, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.interBoardVol = GetIntersectVolume(wallInterElem.colInterBoard, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.interQFGCVol = GetIntersectVolume(wallInterElem.colInterQFGC, CurSolid1,
                                                                  colErr, col3DCheckId, False)
        ' The MCD helper is called without the trailing flag used by the other calls.
        wallVihJd.interMCDVol = GetIntersectVolumeMCD(wallInterElem.colInterMCD, CurSolid1,
                                                                  colErr, col3DCheckId)
        wallVihJd.interQWallVol = GetIntersectVolume(wallInterElem.colInterQWall, CurSolid1,
                                                                  colErr, col3DCheckId, False)
        wallVihJd.interStairsLanding = GetIntersectVolume(wallInterElem.colInterStairsLanding, CurSolid1,
                                                                  colErr, col3DCheckId, False)
        wallVihJd.interLJYVol = GetIntersectVolume(wallInterElem.colInterLJY, CurSolid1,
                                                                  colErr, col3DCheckId, False)
        ' Errors from all categories are attached to curEle under calcItem in one call.
        AddErrorInfo(curEle, colErr, calcItem)
        Return wallVihJd
    End Function

    ''' <summary>
    ''' Extends the other overload with the XG, MTJ, JSJ, JCL, DLJC, TXJC, SBJC, YX and BJY
    ''' categories. It also uses GetIntersectVolumeTWall for TWall and GetIntersectQWallVolume,
    ''' driven by isQdOrDe, for QWall.
    ''' </summary>
    Private Function GetQQIntersectVolume(curSolid As Solid, ByVal wallInterElem As WallInterElem,
                                          ByRef col3DCheckId As Collection, isQdOrDe As Boolean, calcItem As String)
        Dim wallVihJd As New WallVolInfo
        Dim CurSolid1 As Solid = curSolid
        Dim colErr As New Collection

        wallVihJd.interYZZVol = GetIntersectVolumeYZZ(wallInterElem.colInterYZZ, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZLVol = GetIntersectVolumeYZL(wallInterElem.colInterYZL, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZQVol = GetIntersectVolumeYZQ(wallInterElem.colInterYZQ, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZBVol = GetIntersectVolumeYZB(wallInterElem.colInterYZB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZYTBVol = GetIntersectVolumeYZYTB(wallInterElem.colInterYZYTB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZKTBVol = GetIntersectVolumeYZKTB(wallInterElem.colInterYZKTB, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYZLTVol = GetIntersectVolumeYZLT(wallInterElem.colInterYZLT, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interXGVol = GetIntersectVolume(wallInterElem.colInterXG, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interZDVol = GetIntersectVolume(wallInterElem.colInterZD, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interMTJVol = GetIntersectVolume(wallInterElem.colInterMTJ, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interJSJVol = GetIntersectVolume(wallInterElem.colInterJSJ, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interJCLVol = GetIntersectVolume(wallInterElem.colInterJCL, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interDLJCVol = GetIntersectVolume(wallInterElem.colInterDLJC, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interTXJCVol = GetIntersectVolume(wallInterElem.colInterTXJC, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interSBJCVol = GetIntersectVolume(wallInterElem.colInterSBJC, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interZMVol = GetIntersectVolume(wallInterElem.colInterZM, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interPoleVol = GetIntersectVolume(wallInterElem.colInterPole, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.InterRFQPoleVol = GetIntersectVolume(wallInterElem.listInterRFQPole, CurSolid1,
                                                             colErr, col3DCheckId, False)
        wallVihJd.interHJDVol = GetIntersectVolumeHJD(wallInterElem.colInterHJD, CurSolid1,
                                                                 colErr, col3DCheckId, False)
        wallVihJd.interTWallVol = GetIntersectVolumeTWall(wallInterElem.colInterTWall, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interGirderVol = GetIntersectVolume(wallInterElem.colInterGirder, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.InterRFQGirderVol = GetIntersectVolume(wallInterElem.listInterRFQGirder, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interBoardVol = GetIntersectVolume(wallInterElem.colInterBoard, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interMCDVol = GetIntersectVolumeMCD(wallInterElem.colInterMCD, CurSolid1,
                                                                      colErr, col3DCheckId)
        wallVihJd.interQFGCVol = GetIntersectVolume(wallInterElem.colInterQFGC, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        ' CurSolid1 is passed to a ByRef parameter that this file's GetIntersectQWallVolume
        ' replaces with the remaining solid. Stairs landing, YX, LJY and BJY are therefore
        ' measured against the wall minus the QWall overlaps.
        wallVihJd.interQWallVol = GetIntersectQWallVolume(wallInterElem.colInterQWall, isQdOrDe, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interStairsLanding = GetIntersectVolume(wallInterElem.colInterStairsLanding, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interYXVol = GetIntersectVolume(wallInterElem.colInterYX, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interLJYVol = GetIntersectVolume(wallInterElem.colInterLJY, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        wallVihJd.interBJYVol = GetIntersectVolume(wallInterElem.colInterBJY, CurSolid1,
                                                                      colErr, col3DCheckId, False)
        AddErrorInfo(curEle, colErr, calcItem)
        Return wallVihJd
    End Function

    ''' <summary>
    ''' Sums the overlap volume, in cubic millimetres, between diffSolid and each wall element.
    ''' diffSolid is returned reduced by every wall that intersected it. isError is only forwarded
    ''' to the fallback helper.
    ''' </summary>
    Public Function GetIntersectQWallVolume(colInterElem As Collection, isQdOrDe As Boolean, ByRef diffSolid As Solid,
                                  ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection,
                                      Optional ByRef isError As Boolean = False) As Double
        ' A missing solid or empty collection yields 0 and leaves diffSolid and col3DCheckId
        ' untouched.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0
        End If
        Dim interVol As Double = 0

        For Each interEle As Element In colInterElem
            Try
                Dim isCurve As Boolean
                ' The flag passed to GetWallSolid is True only when this property is not "是" and
                ' the element has a wall midline.
                If RevitLib.RevitDBOClass.GetProperValue(interEle, PubModule.m_doc, "是否曲线造型") = "是" Then
                    isCurve = False
                Else
                    isCurve = True
                    Dim wallMidline = BaseGraphy.GetWallMidlineObj(interEle)
                    If wallMidline Is Nothing Then
                        isCurve = False
                    End If
                End If
                Dim wallPly As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, interEle)
                Dim midLine As GraphicsBlock = BaseGraphy.GetWallMidlineObj(interEle)
                ' For rectangular walls, the midline is adjusted by GetExtendWallLocation using
                ' both this element and curEle before the solid is built.
                If isRectWall Then
                    midLine = GetExtendWallLocation(midLine, interEle, curEle)
                End If
                Dim wallSolid As Solid = GetWallSolid(interEle, midLine, wallPly, isCurve)
                ' When the midline-based solid cannot be built, GetQWallSolid derives the
                ' thickness from isQdOrDe instead of from the wall type.
                If wallSolid Is Nothing Then
                    wallSolid = GetQWallSolid(interEle, isQdOrDe)
                End If
                ' A Nothing result means no overlap, and the element then adds no volume and no
                ' id.
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, wallSolid)
                If interSolid IsNot Nothing Then
                    ' The difference is taken before diffSolid is reassigned, so this wall's
                    ' overlap is removed once and cannot be counted again by later elements.
                    Dim diffSolid2 As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, wallSolid)
                    ' Revit volumes are in cubic feet, and 304.8 mm per foot cubed converts them
                    ' to cubic millimetres. Example: 0.5 ft³ × 28,316,846.592 ≈ 14,158,423 mm³.
                    interVol = interVol + interSolid.Volume * 304.8 * 304.8 * 304.8
                    diffSolid = diffSolid2
                    ' Each id is stored once, keyed by its string form, so several overlaps do not
                    ' add duplicates.
                    If col3DCheckId.Contains(interEle.Id.IntegerValue) = False Then
                        col3DCheckId.Add(interEle.Id.IntegerValue, interEle.Id.IntegerValue.ToString)
                    End If
                End If
            Catch ex As Exception
                ' Any failure for this element adds the generic helper's result for the whole
                ' collection, computed against diffSolid as it stands at that point. The loop then
                ' continues with the next element.
                interVol = interVol + GetIntersectVolume(colInterElem, diffSolid, colErrorCpt, col3DCheckId, isError)
            End Try
        Next
        Return interVol
    End Function

    ''' <summary>
    ''' Builds a wall solid whose thickness comes from GetWallPly for the isQdOrDe case rather than
    ''' from the midline path.
    ''' </summary>
    Public Function GetQWallSolid(elem As Element, isQdOrDe As Boolean) As Solid
        Dim wallPly As Double = GetWallPly(elem, isQdOrDe)
        Dim isCurve As Boolean
        ' The IsRectangularWall result is what GetWallSolid receives as its curve flag.
        isCurve = IsRectangularWall(PubModule.m_doc, elem, 0.0, 0.0)
        Return GetWallSolid(elem, wallPly, isCurve)
    End Function
End Class
