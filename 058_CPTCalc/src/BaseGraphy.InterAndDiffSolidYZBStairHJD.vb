' Splits Revit element geometry against a cutting solid, curSolid, into the part inside it and the
' part outside it, and appends the pieces as SolidInfo records keyed by element id to lists the
' caller supplies. Most methods follow the same path: build one solid per element with a
' type-specific helper or CalcGeometry3D.GetSolids, intersect it with curSolid, record the
' intersection, then subtract curSolid from the element solid for the remainder. If that
' subtraction throws, they retry by subtracting the intersection instead. Errors are not rethrown;
' they are logged into colErrorCpt and signalled through isError, which is only ever set to True,
' so callers must reset it. The PoleInfo and GirderInfo functions instead carve member solids out
' of one shared ByRef diffSolid in list order, and every method appends to its lists without
' clearing them.
Imports Autodesk.Revit.DB
Imports CptLib
Imports System.Collections.Generic
Imports Autodesk.Revit.DB.Structure
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 计算异形和圆形、工字形独立基础体积
    ''' </summary>
    Public Sub GetInterAndDiffSolidYZB(ByVal curSolid As Solid,
                             ByVal colInterElem As Collection,
                             ByRef dicInterSolid As List(Of SolidInfo),
                             ByRef dicDiffSolid As List(Of SolidInfo),
                             ByRef colErrorCpt As Collection,
                             Optional ByRef isError As Boolean = False)
        ' Returns before touching any list or isError when there is no cutting solid or no element
        ' to test.
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        Dim curElem As Element = Nothing
        Dim curYZBSolid As Solid = Nothing
        Dim interSolid As Solid = Nothing
        Dim diffSolid As Solid = Nothing
        For Each ele As Element In colInterElem
            curElem = ele
            ' The same element solid is used for the intersection and for both difference attempts
            ' below, so every piece recorded for this element comes from one geometry.
            curYZBSolid = GetYZBSolid(curElem)

            ' Reset on each pass so that a failed intersection cannot leave the previous element's
            ' result in interSolid and file it under this element's id.
            interSolid = Nothing
            ' If the intersection throws, the error is logged but interSolid stays Nothing, so the
            ' element drops into the branch below and its whole solid is recorded as outside.
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curYZBSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' Nothing covers both "no overlap" and "intersection failed"; in either case the
            ' entire element solid counts as remainder.
            If interSolid Is Nothing Then
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curYZBSolid))
            Else
                ' The intersection is recorded before the difference is tried, so an element whose
                ' two difference attempts both fail still has an entry in dicInterSolid but none
                ' in dicDiffSolid.
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                Try
                    ' The element solid is the first operand and curSolid the second, the reverse
                    ' of the intersect call. For an element of volume 2.0 with 0.5 inside
                    ' curSolid, the lists receive 0.5 and 1.5 under the same id. A Nothing result,
                    ' as when the element lies wholly inside curSolid, adds no remainder.
                    diffSolid = Intersect.GetDifferenceSolidNotTry(curYZBSolid, curSolid)
                    If diffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex As Exception
                    Try
                        ' Fallback subtracting the already computed intersection rather than
                        ' curSolid, which describes the same remainder with a different second
                        ' operand; only when this also throws is the element logged.
                        Dim diffSolid1 = Intersect.GetDifferenceSolidNotTry(curYZBSolid, interSolid)
                        If diffSolid1 IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid1))
                    Catch ex1 As Exception
                        CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                        isError = True
                    End Try
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' 计算异形柱、圆形柱、工字形柱、变截面、梯形柱独立基础体积
    ''' </summary>
    Public Sub GetInterAndDiffSolidYZYTB(ByVal curSolid As Solid,
                                         ByVal colInterElem As Collection,
                                         ByRef dicInterSolid As List(Of SolidInfo),
                                         ByRef dicDiffSolid As List(Of SolidInfo),
                                         ByRef colErrorCpt As Collection,
                                         Optional ByRef isError As Boolean = False)
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        Dim curElem As Element = Nothing
        Dim curYZBSolid As Solid = Nothing
        Dim interSolid As Solid = Nothing
        Dim diffSolid As Solid = Nothing
        For Each ele As Element In colInterElem
            curElem = ele
            ' Same flow as GetInterAndDiffSolidYZB; only the element solid comes from
            ' GetYZKTBSolid instead of GetYZBSolid.
            curYZBSolid = GetYZKTBSolid(curElem)

            ' Cleared each pass for the same reason as in GetInterAndDiffSolidYZB: a failed
            ' intersection must not reuse the last element's result.
            interSolid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curYZBSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' A missing intersection, whether from no overlap or a thrown error, sends the whole
            ' element solid to the remainder list.
            If interSolid Is Nothing Then
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curYZBSolid))
            Else
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                Try
                    ' Remainder is element minus curSolid, with the intersection-based subtraction
                    ' below as the retry.
                    diffSolid = Intersect.GetDifferenceSolidNotTry(curYZBSolid, curSolid)
                    If diffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex As Exception
                    Try
                        Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(curYZBSolid, interSolid)
                        If diffSolid1 IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid1))
                    Catch ex1 As Exception
                        CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                        isError = True
                    End Try
                End Try
            End If
        Next
    End Sub


    ''' <summary>
    ''' 异形柱开口独立基础
    ''' </summary>
    Public Sub GetInterAndDiffSolidYZKTB(ByVal curSolid As Solid,
                                ByVal colInterElem As Collection,
                                ByRef dicInterSolid As List(Of SolidInfo),
                                ByRef dicDiffSolid As List(Of SolidInfo),
                                ByRef colErrorCpt As Collection,
                                Optional ByRef isError As Boolean = False)
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        Dim curElem As Element = Nothing
        Dim curYZBSolid As Solid = Nothing
        Dim interSolid As Solid = Nothing
        Dim diffSolid As Solid = Nothing
        For Each ele As Element In colInterElem
            curElem = ele
            ' Uses the same GetYZKTBSolid helper as GetInterAndDiffSolidYZYTB, so for the same
            ' inputs the two methods append the same pieces.
            curYZBSolid = GetYZKTBSolid(curElem)

            interSolid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curYZBSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' Whole element solid becomes remainder when no intersection is available.
            If interSolid Is Nothing Then
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curYZBSolid))
            Else
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                Try
                    diffSolid = Intersect.GetDifferenceSolidNotTry(curYZBSolid, curSolid)
                    If diffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex As Exception
                    Try
                        ' Retry that subtracts the intersection; a failure here is the only one in
                        ' this branch that gets logged.
                        Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(curYZBSolid, interSolid)
                        If diffSolid1 IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid1))
                    Catch ex1 As Exception
                        CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                        isError = True
                    End Try
                End Try
            End If
        Next
    End Sub


    ''' <summary>
    ''' 管廊墙的独立基础
    ''' 计算条石挖
    ''' </summary>
    Public Sub GetInterAndDiffMCDSolid(ByVal curSolid As Solid,
                                       ByVal colInterElem As Collection,
                                       ByRef colInterSolid As List(Of SolidInfo),
                                       ByRef colDiffSolid As List(Of SolidInfo),
                                       ByRef colErrorCpt As Collection
                                       )
        ' This variant has no isError parameter, so its failures reach the caller only through
        ' colErrorCpt.
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        For Each ele As Element In colInterElem
            ' One Try covers the whole element. A failure after the intersection has been added
            ' leaves that entry in place, while the difference for that element is lost, and there
            ' is no retry with the intersection.
            Try
                Dim curElem As Element = ele
                Dim pt As XYZ = Nothing
                Dim curMSolid As Solid = GetMCDSolid(curElem, pt)
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(curSolid, curMSolid)
                ' Unlike the methods above, a missing intersection does not put the whole element
                ' solid in the remainder list; the difference at the next step is computed in
                ' every case instead.
                If interSolid IsNot Nothing Then colInterSolid.Add(New SolidInfo(ele.Id.IntegerValue, interSolid))
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curMSolid, curSolid)
                If diffSolid IsNot Nothing Then colDiffSolid.Add(New SolidInfo(ele.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(ele, colErrorCpt)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 计算楼梯体积
    ''' </summary>
    Public Sub GetInterAndDiffSolidStair(ByVal curSolid As Solid,
                                          ByVal colInterElem As Collection,
                                          ByRef dicInterSolid As List(Of SolidInfo),
                                          ByRef dicDiffSolid As List(Of SolidInfo),
                                          ByRef colErrorCpt As Collection,
                                          Optional ByRef isError As Boolean = False
                                          )
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        For Each ele As Element In colInterElem
            ' Elements can yield several solids, and each is handled on its own, so one element id
            ' can appear many times in both lists.
            Dim solids As Solid() = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            ' Elements without geometry are skipped silently, with no error logged.
            If solids Is Nothing OrElse solids.Length = 0 Then
                Continue For
            End If
            ' Solids are ordered with CompareSolidByVolume before processing, which fixes the
            ' order their pieces are appended to the lists.
            Array.Sort(solids, New CompareSolidByVolume)
            For Each solid As Solid In solids
                Dim interSolid As Solid = Nothing
                Try
                    ' Errors are logged against the owning element, so several failing solids of
                    ' one element can all report the same element.
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(ele, colErrorCpt)
                    isError = True
                End Try
                If interSolid Is Nothing Then
                    dicDiffSolid.Add(New SolidInfo(ele.Id.IntegerValue, solid))
                    ' Continues the inner loop, moving on to the element's next solid rather than
                    ' the next element.
                    Continue For
                Else
                    dicInterSolid.Add(New SolidInfo(ele.Id.IntegerValue, interSolid))
                    Try
                        ' Remainder of this one solid after removing curSolid; the retry below
                        ' subtracts the intersection instead.
                        Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, curSolid)
                        If diffSolid IsNot Nothing Then
                            dicDiffSolid.Add(New SolidInfo(ele.Id.IntegerValue, diffSolid))
                        End If
                    Catch ex As Exception
                        Try
                            Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(solid, interSolid)
                            If diffSolid1 IsNot Nothing Then
                                dicDiffSolid.Add(New SolidInfo(ele.Id.IntegerValue, diffSolid1))
                            End If
                        Catch ex1 As Exception
                            CalcLogClass.CptSubErrorlog(ele, colErrorCpt)
                            isError = True
                        End Try
                    End Try
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 计算桩承台体积
    ''' </summary>
    Public Sub GetInterAndDiffSolidHJD(ByVal curSolid As Solid,
                                          ByVal colInterElem As Collection,
                                          ByRef dicInterSolid As List(Of SolidInfo),
                                          ByRef dicDiffSolid As List(Of SolidInfo),
                                          ByRef colErrorCpt As Collection,
                                          Optional ByRef isError As Boolean = False
                                          )
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
            Return
        End If
        ' Solid.GetBoundingBox returns Min and Max relative to the box's Transform, so the
        ' origin's Z is added to get elevations in model space. With origin Z 10, Max.Z 2 and
        ' Min.Z -3, cutTopZ is 12 and cutBottom is 7.
        Dim cutOpeZ = curSolid.GetBoundingBox.Transform.Origin.Z
        Dim cutTopZ = curSolid.GetBoundingBox.Max.Z + cutOpeZ
        Dim cutBottom = curSolid.GetBoundingBox.Min.Z + cutOpeZ
        ' The vertical bounds are computed once before the loop and shared by every element's
        ' GetHJDSolid call.
        For Each ele As Element In colInterElem
            Dim curElem As Element = ele
            ' The element solid is built from the cutting solid's top and bottom elevations, so it
            ' depends on curSolid's vertical extent as well as on the element.
            Dim curHJDSolid As Solid = GetHJDSolid(curElem, cutTopZ, cutBottom)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curHJDSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' When no intersection is available the whole element solid is the remainder and the
            ' Continue For skips the difference step.
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curHJDSolid))
                Continue For
            End If
            Try
                ' Element minus curSolid; on failure, element minus the intersection is tried
                ' before logging.
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curHJDSolid, curSolid)
                If diffSolid IsNot Nothing Then
                    dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                End If
            Catch ex As Exception
                Try
                    Dim diffSolid1 As Solid = Intersect.GetDifferenceSolidNotTry(curHJDSolid, interSolid)
                    If diffSolid1 IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid1))
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 计算体积
    ''' </summary>
    Public Sub GetInterAndDiffSolid(ByVal curSolid As Solid,
                                          ByVal solid As Solid,
                                          ByRef dicInterSolid As List(Of SolidInfo),
                                          ByRef dicDiffSolid As List(Of SolidInfo),
                                          ByRef colErrorCpt As Collection,
                                        Optional ByRef isError As Boolean = False
                                        )

        ' Only the element solid is checked; curSolid is passed straight to the intersect call,
        ' and any failure there is absorbed by the Try below.
        If solid Is Nothing Then Return
        Dim interSolid As Solid = Nothing
        Try
            ' There is no element here, so failures set isError but add nothing to colErrorCpt.
            interSolid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
        Catch ex As Exception
            isError = True
        End Try
        If interSolid IsNot Nothing Then
            ' Records are keyed with id 0 because the input is a bare solid, not an element.
            dicInterSolid.Add(New SolidInfo(0, interSolid))
        Else
            ' No overlap: the whole solid is the remainder and the difference step is skipped.
            dicDiffSolid.Add(New SolidInfo(0, solid))
            Return
        End If
        Try
            ' Remainder is the solid minus curSolid, with the intersection-based subtraction as
            ' the retry.
            Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, curSolid)
            If diffSolid IsNot Nothing Then
                dicDiffSolid.Add(New SolidInfo(0, diffSolid))
            End If
        Catch ex As Exception
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, interSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(0, diffSolid))
            Catch ex1 As Exception
                isError = True
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' 得到不规则楼梯的实体体积
    ''' </summary>
    Public Sub GetInterSolid(ByVal curSolid As Solid,
                                          ByVal colInterElem As Collection,
                                          ByRef colInterSolid As List(Of SolidInfo),
                                          ByRef colSolid As List(Of SolidInfo),
                                          ByRef colErrorCpt As Collection,
                                          Optional ByRef isError As Boolean = False
                                          )
        ' Unlike the difference methods, this returns the whole element solid in colSolid, so the
        ' caller receives the overlap and the full solid rather than a remainder.
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return
        For Each ele As Element In colInterElem
            Dim solids As Solid() = CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            ' All solids of the element are merged into one before intersecting, giving one record
            ' per element in each list instead of one per piece.
            Dim sld = Intersect.GetUnionSolid(solids)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, sld)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(ele, colErrorCpt)
                isError = True
            End Try
            ' Elements with no overlap, or whose intersection threw, get no entry in colInterSolid
            ' but still get one in colSolid.
            If interSolid IsNot Nothing Then
                colInterSolid.Add(New SolidInfo(ele.Id.IntegerValue, interSolid))
            End If
            ' Added for every element that has geometry, whether or not the intersection
            ' succeeded.
            colSolid.Add(New SolidInfo(ele.Id.IntegerValue, sld))
        Next
    End Sub
    ''' <summary>
    ''' 得到桩承台的实体体积
    ''' </summary>
    Public Sub GetInterSolidHJD(ByVal curSolid As Solid,
                                          ByVal colInterElem As Collection,
                                         ByRef colInterSolid As List(Of SolidInfo),
                                         ByRef colSolid As List(Of SolidInfo),
                                         ByRef colErrorCpt As Collection,
                                         Optional ByRef isError As Boolean = False
                                         )
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return
        ' Same model-space top and bottom elevations as in GetInterAndDiffSolidHJD, built from the
        ' box's local Min and Max plus its transform origin Z.
        Dim cutOpeZ = curSolid.GetBoundingBox.Transform.Origin.Z
        Dim cutTopZ = curSolid.GetBoundingBox.Max.Z + cutOpeZ
        Dim cutBottom = curSolid.GetBoundingBox.Min.Z + cutOpeZ
        For Each ele As Element In colInterElem
            Dim curElem As Element = ele
            ' The element solid is built against the cut solid's elevations and then stored whole
            ' in colSolid below.
            Dim curHJDSolid As Solid = GetHJDSolid(curElem, cutTopZ, cutBottom)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curHJDSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            ' Only a successful, non-empty intersection produces an entry in colInterSolid;
            ' colSolid gets the full solid either way.
            If interSolid IsNot Nothing Then
                colInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            End If
            colSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curHJDSolid))
        Next
    End Sub



    ''' <summary>
    ''' 计算体积
    ''' </summary>
    Public Sub GetInterSolid(ByVal curSolid As Solid,
                                          ByVal colInterElem As List(Of PoleInfo),
                                         ByRef colInterSolid As List(Of SolidInfo),
                                         ByRef colSolid As List(Of SolidInfo),
                                         ByRef colErrorCpt As Collection,
                                         Optional ByRef isError As Boolean = False
                                         )
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Return
        For Each ele As PoleInfo In colInterElem
            ' The solids come ready-made in each PoleInfo, so no geometry is built here and ids
            ' come from PoleInfo.id rather than a Revit element.
            Dim curpole As Solid = ele.solid
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curpole)
            Catch ex As Exception

                ' An error is recorded in colErrorCpt only when neither PubModule flag is set;
                ' isError is set in every case.
                If PubModule.IsSingleComponentCalc = False Then
                    If PubModule.IsSomeComponentCalc = False Then
                        ' The Collection is keyed by the id string, and the Contains check keeps
                        ' Collection.Add from throwing on a duplicate key when the same id fails
                        ' twice.
                        If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(ele.id)) Then
                            colErrorCpt.Add(ele.id, CStr(ele.id))
                        End If
                    End If
                End If
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                colInterSolid.Add(New SolidInfo(ele.id, interSolid))
            End If
            ' The pole solid is stored whole, so the caller can combine it with the overlap
            ' recorded above.
            colSolid.Add(New SolidInfo(ele.id, curpole))
        Next
    End Sub

    ''' <summary>
    ''' 计算柱体积
    ''' </summary>
    Public Function GetInterSolid(ByVal colInterElem As List(Of PoleInfo),
                                            ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        ' Returns Nothing rather than an empty list when there is nothing to process, so callers
        ' must check for Nothing.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return Nothing
        Dim interSolid As Solid = Nothing
        Dim listSolidinfo As New List(Of SolidInfo)
        ' List order matters: each pole takes only what is still left of diffSolid. With diffSolid
        ' of volume 10 and pole A overlapping 2, A gets 2 and diffSolid drops to 8; a later pole B
        ' overlapping that same 2 plus 1 more gets only 1.
        For Each ele As PoleInfo In colInterElem
            Dim secolinterSolid As Solid = ele.solid
            interSolid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, secolinterSolid)
                ' Continue For skips the rest of the body, including the Dispose call below, for a
                ' pole with no overlap.
                If interSolid Is Nothing Then Continue For
                ' diffSolid is replaced only when the subtraction returns; if it throws, diffSolid
                ' keeps its previous value and this pole's intersection is not added.
                diffSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, secolinterSolid)
                listSolidinfo.Add(New SolidInfo(ele.id, interSolid))
            Catch ex As Exception
                If PubModule.IsSingleComponentCalc = False Then
                    If PubModule.IsSomeComponentCalc = False Then
                        If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(ele.id)) Then
                            colErrorCpt.Add(ele.id, CStr(ele.id))
                        End If
                    End If
                End If
                isError = True
            End Try
            ' Disposes the Solid held by the PoleInfo, so after this call the caller cannot reuse
            ' that PoleInfo's solid.
            secolinterSolid.Dispose()
        Next
        Return listSolidinfo
    End Function

    ''' <summary>
    ''' 计算梁体积
    ''' </summary>
    Public Function GetInterSolid(ByVal colInterElem As List(Of GirderInfo),
                                            ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As List(Of SolidInfo)
        ' Same contract as the PoleInfo overload: Nothing on empty input, and diffSolid is changed
        ' in place for the caller.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return Nothing
        Dim interSolid As Solid = Nothing
        Dim listSolidinfo As New List(Of SolidInfo)
        ' Beams are carved from diffSolid in list order, so an earlier beam claims any volume it
        ' shares with a later one.
        For Each ele As GirderInfo In colInterElem
            Dim secolinterSolid As Solid = ele.solid
            interSolid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, secolinterSolid)
                ' No overlap moves to the next beam, skipping the Dispose call below.
                If interSolid Is Nothing Then Continue For
                ' The shrinking diffSolid is written back through the ByRef parameter; after the
                ' loop it holds whatever no beam claimed.
                diffSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, secolinterSolid)
                listSolidinfo.Add(New SolidInfo(ele.id, interSolid))
            Catch ex As Exception
                If PubModule.IsSingleComponentCalc = False Then
                    If PubModule.IsSomeComponentCalc = False Then
                        ' As with poles, each id is logged at most once, and only when neither
                        ' PubModule flag is set.
                        If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(ele.id)) Then
                            colErrorCpt.Add(ele.id, CStr(ele.id))
                        End If
                    End If
                End If
                isError = True
            End Try
            ' The beam's solid is disposed after use, so the GirderInfo entries cannot be
            ' intersected again afterwards.
            secolinterSolid.Dispose()
        Next
        Return listSolidinfo
    End Function

End Class
