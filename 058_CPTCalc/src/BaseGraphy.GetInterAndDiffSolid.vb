' For a host solid, splits each of a set of other members into the part inside the host and the
' part outside it. Every routine walks its input in order and fetches or builds one solid per
' member: from element geometry, from a type-specific Get…Solid helper, or from a precomputed
' PoleInfo/GirderInfo solid. It then appends the overlap to an "inter" list and the remainder to a
' "diff" list, tagged with the member's integer id in the SolidInfo variants. Failures are caught
' per member and recorded in colErrorCpt, and the ByRef isError flag is raised, so one bad member
' never stops the loop.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Function_Module1
Imports Task_Class
Imports DB = Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports VBA = Microsoft.VisualBasic

''' <summary>
''' 图形类保存数据
''' </summary>
''' <remarks></remarks>
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolid(curSolid As Solid, colInterElem As VBA.Collection, ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False) '结合之前工作集，合并该方法
        ' Nothing is created here: the caller owns both result lists and must pass them non-null,
        ' since every branch only appends. isError is only ever set to True, never reset, so it
        ' must start False and then reports whether any member failed.
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' Members with no solid geometry at fine detail are skipped and leave no entry in
            ' either list.
            Dim solids() As Solid = CalcGeometry3D.GetSolids(curElem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            ' Multiple solids of one element are merged first, so each element yields at most one
            ' inter entry and one diff entry.
            Dim curUnionSolid As Solid = Intersect.GetUnionSolid(solids)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                ' A failed intersection leaves interSolid Nothing, so the code below treats the
                ' member as not overlapping and stores its whole solid as difference, even though
                ' it is also logged as an error.
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt) '20190802bug解决
                isError = True
            End Try
            ' Example: an element body of volume 10 overlapping the host by 4 adds a 4-unit piece
            ' to the inter list and, below, a 6-unit piece to the diff list; with no overlap the
            ' whole 10-unit body goes to diff.
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curUnionSolid))
                Continue For
            End If
            Try
                ' First attempt: element minus host, e.g. 10 − 4 = 6 in the example above.
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                Try
                    ' Fallback uses element minus its own overlap, which is the same region
                    ' geometrically (A − (A∩B) = A − B) but sometimes succeeds where the
                    ' subtraction against the full host throws.
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                Catch ex1 As Exception
                    ' Reached only when both subtractions failed, so this member has an inter
                    ' entry but no diff entry.
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolid(curSolid As Solid, colInterElem As List(Of PoleInfo), ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False) '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each pole As PoleInfo In colInterElem
            ' The solid comes precomputed on the PoleInfo and is used as is, with no geometry
            ' lookup and no null check here.
            Dim curUnionSolid As Solid = pole.solid
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                ' Errors are recorded in colErrorCpt only when neither single-component nor
                ' some-component calculation mode is active; isError is raised in every mode.
                If PubModule.IsSingleComponentCalc = False AndAlso PubModule.IsSomeComponentCalc = False Then
                    ' The id is used as both item and key; the Contains check is needed because
                    ' adding a duplicate key to a VB Collection throws, which here would escape
                    ' the Catch block.
                    If colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(pole.id) = False Then colErrorCpt.Add(pole.id, pole.id)
                End If
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(pole.id, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(pole.id, curUnionSolid))
                Continue For
            End If
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(pole.id, diffSolid))
            Catch ex As Exception
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(pole.id, diffSolid))
                Catch ex1 As Exception
                    If PubModule.IsSingleComponentCalc = False AndAlso PubModule.IsSomeComponentCalc = False Then
                        If colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(pole.id) = False Then colErrorCpt.Add(pole.id, pole.id)
                    End If
                    isError = True
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Same inter/diff splitting and error rules as the PoleInfo overload, driven by precomputed
    ''' GirderInfo solids and ids.
    ''' </summary>
    Public Sub GetInterAndDiffSolid(curSolid As Solid, colInterElem As List(Of GirderInfo), ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each girder As GirderInfo In colInterElem
            Dim curUnionSolid As Solid = girder.solid
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                If PubModule.IsSingleComponentCalc = False AndAlso PubModule.IsSomeComponentCalc = False Then
                    If colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(girder.id) = False Then colErrorCpt.Add(girder.id, girder.id)
                End If
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(girder.id, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(girder.id, curUnionSolid))
                Continue For
            End If
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(girder.id, diffSolid))
            Catch ex As Exception
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(girder.id, diffSolid))
                Catch ex1 As Exception
                    If PubModule.IsSingleComponentCalc = False AndAlso PubModule.IsSomeComponentCalc = False Then
                        If colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(girder.id) = False Then colErrorCpt.Add(girder.id, girder.id)
                    End If
                    isError = True
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="colInterSolid"></param>
    ''' <param name="colDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetDGInterAndDiffSolid(curSolid As Solid, colInterElem As VBA.Collection, ByRef colInterSolid As List(Of SolidInfo), ByRef colDiffSolid As List(Of SolidInfo), Optional ByRef colErrorCpt As VBA.Collection = Nothing) '结合之前工作集，合并该方法
        ' Unlike the other routines, one Try covers the whole member, there is no isError flag,
        ' and colErrorCpt is optional, so passing Nothing simply skips error recording.
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            Try
                Dim solid As Solid = GetDGSolid(curElem)
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
                ' A Nothing intersection does not short-circuit here: the difference below is
                ' still computed against the host rather than the whole solid being stored.
                If interSolid IsNot Nothing Then colInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                ' If this throws after the intersection succeeded, the inter entry already added
                ' stays, so the member can appear in colInterSolid without a diff entry.
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, curSolid)
                If diffSolid IsNot Nothing Then colDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                ' Failures are recorded only outside single/some-component modes, and the id is
                ' guarded by Contains for the same duplicate-key reason as in the overloads above.
                If PubModule.IsSingleComponentCalc = False AndAlso PubModule.IsSomeComponentCalc = False Then
                    If colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(curElem.Id.IntegerValue) = False Then colErrorCpt.Add(curElem.Id.IntegerValue, curElem.Id.IntegerValue)
                End If
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="colInterSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetSolid(curSolid As Solid, colInterElem As VBA.Collection, ByRef colInterSolid As List(Of SolidInfo)) '结合之前工作集，合并该方法
        ' curSolid is neither checked nor used; this routine only collects merged element solids
        ' into colInterSolid without any intersection.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' Members whose id is lower than curEle's id are skipped, so only members with an id
            ' equal to or above curEle's are collected.
            If curElem.Id.IntegerValue < curEle.Id.IntegerValue Then Continue For
            Dim solids() As Solid = CalcGeometry3D.GetSolids(curElem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            Dim curUnionSolid As Solid = Intersect.GetUnionSolid(solids)
            ' Several solids of one element are unioned into one entry tagged with that element's
            ' id.
            If curUnionSolid IsNot Nothing Then colInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curUnionSolid))
        Next
    End Sub
    ''' <summary>
    ''' JSJ获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="colInterSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidJSJ(curSolid As Solid, colInterElem As VBA.Collection, ByRef colInterSolid As List(Of SolidInfo), ByRef colDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' A Nothing solid from GetJSJSolid skips the member entirely: nothing is added to
            ' either list and no error is recorded.
            Dim solid As Solid = GetJSJSolid(curElem)
            If solid IsNot Nothing Then
                Dim interSolid As Solid = Nothing
                Try
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
                If interSolid IsNot Nothing Then
                    colInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                Else
                    colDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, solid))
                    Continue For
                End If
                Try
                    ' Only one subtraction is tried, element minus its overlap, with no attempt
                    ' against the full host first.
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, interSolid)
                    If diffSolid IsNot Nothing Then
                        colDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="colInterSolid"></param>
    ''' <param name="colDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidMCD(curSolid As Solid, colInterElem As VBA.Collection, ByRef colInterSolid As VBA.Collection, ByRef colDiffSolid As VBA.Collection, ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            Dim solid, offSolid As Solid
            Dim vec As XYZ = Nothing
            '构件坐标点
            solid = GetMCDSolid(curElem, vec)
            If solid IsNot Nothing Then
                Dim interSolid As Solid = Nothing
                Try
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
                If interSolid IsNot Nothing Then
                    ' This overload stores bare solids with no id, so entries can be matched to
                    ' members only by insertion order across both collections.
                    colInterSolid.Add(interSolid)
                Else
                    colDiffSolid.Add(solid)
                    ' Skipping to the next member here also skips the Dispose below, so the stored
                    ' whole solid stays usable by the caller.
                    Continue For
                End If
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, interSolid)
                    If diffSolid IsNot Nothing Then colDiffSolid.Add(diffSolid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
                ' Disposed only on the overlapping path, where the member's own solid is not
                ' stored; the stored interSolid and diffSolid are derived results.
                solid.Dispose()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same splitting as the Collection overload, but entries carry the member id and no solid is
    ''' disposed.
    ''' </summary>
    Public Sub GetInterAndDiffSolidMCD(curSolid As Solid, colInterElem As VBA.Collection, ByRef colInterSolid As List(Of SolidInfo), ByRef colDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            Dim solid, offSolid As Solid
            Dim vec As XYZ = Nothing
            '构件坐标点
            solid = GetMCDSolid(curElem, vec)
            If solid IsNot Nothing Then
                Dim interSolid As Solid = Nothing
                Try
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, solid)
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
                If interSolid IsNot Nothing Then
                    colInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
                Else
                    colDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, solid))
                    Continue For
                End If
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(solid, interSolid)
                    If diffSolid IsNot Nothing Then colDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                Catch ex As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidYZZ(curSolid As Solid, colInterElem As VBA.Collection, ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' Solid comes from GetYZZSolid with no null check before intersecting; the rest
            ' follows the two-step difference of the first overload.
            Dim curUnionSolid As Solid = GetYZZSolid(curElem)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curUnionSolid))
                Continue For
            End If
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidYZL(curSolid As Solid, colInterElem As VBA.Collection, ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' Solid comes from GetYZLSolid; the overlap, the remainder and the error handling
            ' match the YZZ routine.
            Dim curUnionSolid As Solid = GetYZLSolid(curElem)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curUnionSolid))
                Continue For
            End If
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' 获取柱内部支撑件求交差的实体
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="colInterElem"></param>
    ''' <param name="dicInterSolid"></param>
    ''' <param name="dicDiffSolid"></param>
    ''' <remarks></remarks>
    Public Sub GetInterAndDiffSolidYZQ(curSolid As Solid, colInterElem As VBA.Collection, ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo), ByRef colErrorCpt As VBA.Collection, Optional ByRef isError As Boolean = False)
        '结合之前工作集，合并该方法
        If curSolid Is Nothing OrElse colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            Dim curHeightBei As Solid = Nothing
            Dim extraSolid As Solid = Nothing
            ' GetYZQSolid returns the main body and fills curHeightBei and extraSolid through
            ' ByRef arguments.
            Dim curUnionSolid As Solid = GetYZQSolid(curElem, curHeightBei, extraSolid)
            ' The main body and curHeightBei are merged so both are split against the host as one
            ' member; extraSolid takes no part in the split.
            curUnionSolid = Intersect.GetUnionSolid(curUnionSolid, curHeightBei)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curUnionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try
            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, curUnionSolid))
                Continue For
            End If
            Try
                Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, curSolid)
                If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
            Catch ex As Exception
                Try
                    Dim diffSolid As Solid = Intersect.GetDifferenceSolidNotTry(curUnionSolid, interSolid)
                    If diffSolid IsNot Nothing Then dicDiffSolid.Add(New SolidInfo(curElem.Id.IntegerValue, diffSolid))
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub

End Class
