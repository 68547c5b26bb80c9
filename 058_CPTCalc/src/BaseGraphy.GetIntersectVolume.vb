' Measures how much of a host solid is taken up by other components, and deducts each overlap from
' that host as it goes. Every overload walks its inputs in order and intersects each cutting solid
' with the ByRef diffSolid. It adds the intersection volume, converted from Revit's internal cubic
' feet to cubic millimetres, to a running sum, then replaces diffSolid with the difference so that
' later inputs cannot count the same region again. The overloads differ in where the cutting solid
' comes from: precomputed info lists, element geometry, raw solids, or type-specific builders such
' as GetDGSolid. They also differ in how failures are reported: through colErrorCpt,
' CalcLogClass.CptSubErrorlog, or the isError flag. The caller's diffSolid ends up as the leftover
' host geometry, and col3DCheckId, where it is given, collects the ids of the elements that
' actually cut it.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CptLib

Partial Public Class BaseGraphy

#Region "相交体积计算"

    ''' <summary>
    ''' 构件与被扣减构件相交体积计算
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <param name="isError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectVolume(ByVal colInterElem As List(Of GirderInfo), ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection,
                                       Optional ByRef isError As Boolean = False) As Double
        ' Empty input or a missing host solid returns 0 and leaves diffSolid and both collections
        ' untouched.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim SumVolume = 0.0
        ' Input order decides who claims shared regions. For example, if beams A and B both reach
        ' the same 0.1 ft³ corner of the host, A claims that corner first, and B then intersects
        ' the already reduced diffSolid and adds nothing for it.
        For Each girderInfo In colInterElem
            Try
                Dim solid = girderInfo.solid
                '获取两个几何的布尔运算交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                ' Without an overlap there is nothing to deduct, so diffSolid stays the same and
                ' this id is not recorded in col3DCheckId.
                If interSolid Is Nothing Then Continue For
                ' The difference is taken from the pre-update diffSolid. The volume below is
                ' scaled by 304.8³ to turn cubic feet into cubic millimetres, so 0.5 ft³ becomes
                ' 14,158,423.296 mm³.
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                SumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                ' Writing back through ByRef hands the reduced host to the next iteration and, at
                ' the end, to the caller.
                diffSolid = newSolid
                '处理三维图元ID集合
                If Not col3DCheckId.Contains(girderInfo.id) Then
                    ' Ids are keyed by their string form, so an element that cuts the host in
                    ' several calls is recorded only once.
                    col3DCheckId.Add(girderInfo.id, girderInfo.id.ToString)
                End If
            Catch ex As Exception
                ' In single-component or selected-component calculation modes the failing id is
                ' not collected, but isError is still raised below.
                If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                    If colErrorCpt IsNot Nothing Then
                        If Not colErrorCpt.Contains(girderInfo.id) Then
                            colErrorCpt.Add(girderInfo.id, girderInfo.id)
                        End If
                    End If
                End If
                ' Volume gathered before the failure is kept. If the exception came from a Boolean
                ' call, the write-back was not reached and diffSolid keeps its previous shape.
                isError = True
            End Try
        Next

        ' The result is in cubic millimetres and covers only the overlaps deducted during this
        ' call.
        Return SumVolume
    End Function

    ''' <summary>
    ''' Element overload: each element's fine-detail geometry is united into one cutting solid, and
    ''' no ids are recorded in a 3D check collection.
    ''' </summary>
    Public Function GetIntersectVolume(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0

        For Each item As Element In colInterElem
            ' This runs outside the Try, so a failure while extracting or uniting the geometry is
            ' not logged here and reaches the caller.
            Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(item, False, ViewDetailLevel.Fine))
            Try
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then
                    ' Continue For would skip the Dispose at the end of the loop, so the union
                    ' solid is released here before moving on.
                    If solid IsNot Nothing Then solid.Dispose()
                    Continue For
                End If
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
            Catch ex As Exception
                ' Error recording for the element is handed to the log helper, together with the
                ' shared colErrorCpt.
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
                isError = True
            End Try
            ' This runs after both a success and a caught failure, releasing the per-element union
            ' solid before the next element.
            solid.Dispose()
        Next
        Return sumVolume
    End Function

    ''' <summary>
    ''' Raw-solid overload: colErrorCpt is accepted but never written, so failures show only through
    ''' isError.
    ''' </summary>
    Public Function GetIntersectVolume(ByVal solids() As Solid, ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As Double
        If solids Is Nothing OrElse solids.Length = 0 OrElse diffSolid Is Nothing Then Return 0

        Dim sumVolume = 0.0
        For Each solid In solids
            Try
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
            Catch ex As Exception
                ' The failing solid is skipped, and the loop continues with the current diffSolid.
                isError = True
            End Try
        Next

        Return sumVolume
    End Function

    ''' <summary>
    ''' Single-solid form of the same step; the result is either 0 or that one overlap volume.
    ''' </summary>
    Public Function GetIntersectVolume(ByVal solid As Solid, ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False) As Double
        If solid Is Nothing OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        Try
            '获取交集
            Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
            ' Returns without touching diffSolid when the two solids do not overlap.
            If interSolid Is Nothing Then Return 0
            '获取差集
            Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
            '交集体积与前一个求的交集体积求和
            sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
            diffSolid = newSolid
        Catch ex As Exception
            ' The result stays 0 on failure, because sumVolume only grows after both Boolean calls
            ' have returned.
            isError = True
        End Try

        Return sumVolume
    End Function

    ''' <summary>
    ''' 获取两实体体积
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <returns></returns>
    ''' <remarks>合并反梁实体后扣减
    '''         栏杆扶手过滤轮廓
    '''</remarks>
    Public Function GetIntersectVolumeDG(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                         ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection) As Double
        ' The cutting solids come from GetDGSolid for each element. Failures go only to
        ' CptSubErrorlog, and this variant has no isError output.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetDGSolid(item)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)

                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid

                ' col3DCheckId may be Nothing here. Ids are keyed by the IntegerValue text and are
                ' recorded only after a successful deduction.
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                ' The element is dropped, and later elements are tested against the last
                ' successfully reduced diffSolid.
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
            End Try
        Next
        Return sumVolume
    End Function

    ''' <summary>
    ''' 集水井计算
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectVolumeJSJ(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                          ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection) As Double
        ' Same pattern as the DG variant, but the cutting solid for each element comes from
        ' GetJSJSolid.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetJSJSolid(item)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
            End Try
        Next
        Return sumVolume
    End Function

    ''' <summary>
    ''' 集水井中 集水井计算时 每张两个图元 各挖降一块
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectVolumeJSJHole(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                          ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection) As Double
        ' Same pattern, with the cutting solid built by GetJSJHoleSolid and Nothing passed as its
        ' second argument.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetJSJHoleSolid(item, Nothing)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
            End Try
        Next
        Return sumVolume
    End Function

    ''' <summary>
    ''' Same pattern, with the cutting solid built by GetMCDSolid and Nothing passed as its second
    ''' argument.
    ''' </summary>
    Public Function GetIntersectVolumeMCD(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                          ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetMCDSolid(item, Nothing)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
            End Try
        Next
        Return sumVolume
    End Function

    ''' <summary>
    ''' 先合并实体再求相交体积 小构件 XG
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectVolumeXG(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                         ByRef colErrorCpt As Collection, ByRef xgVol As Double, Optional ByRef isError As Boolean = False) As Double
        ' Two outputs: overlaps from non-concrete parts are returned, and overlaps from concrete
        ' parts go into xgVol. On empty input this returns before the reset below, so xgVol keeps
        ' the caller's value in that case.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        xgVol = 0.0

        For Each item As Element In colInterElem
            ' Each element's solids are sorted into two groups by the name of their graphics style
            ' before any deduction is made.
            Dim 实体() As Solid = CalcGeometry3D.GetSolids(item, False, ViewDetailLevel.Fine)
            Dim 实体_混凝土构件 As New Collection
            Dim 实体_非混凝土构件 As New Collection
            For Each 单个实体 As Solid In 实体
                Dim 材质 As GraphicsStyle = PubModule.m_doc.GetElement(单个实体.GraphicsStyleId)
                If 材质 Is Nothing Then
                    实体_非混凝土构件.Add(单个实体, Nothing, Nothing)
                Else
                    ' The style name must match exactly. Any other name, or a solid whose style
                    ' cannot be resolved, goes into the non-concrete group.
                    If 材质.Name = "C30混凝土" Then
                        实体_混凝土构件.Add(单个实体, Nothing, Nothing)
                    Else
                        实体_非混凝土构件.Add(单个实体, Nothing, Nothing)
                    End If
                End If
            Next
            ' Non-concrete parts are deducted first, so the concrete part below only sees host
            ' volume they have not already claimed.
            If 实体_非混凝土构件.Count > 0 Then
                Try
                    ' Collection is 1-based, so index 1 is the first solid in the group; it is
                    ' passed as the seed of the union together with the whole group.
                    Dim solid As Solid = Intersect.GetUnionSolid(实体_非混凝土构件(1), 实体_非混凝土构件)
                    '获取交集
                    Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                    ' With no overlap here, nothing is deducted, and this element's concrete
                    ' solids are still tested below.
                    If interSolid IsNot Nothing Then
                        '获取差集
                        Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                        '交集体积与前一个求的交集体积求和
                        sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                        ' A missing difference ends the loop over all remaining elements, not just
                        ' this one, and leaves diffSolid at the last non-null remainder. The
                        ' volume already added for this overlap is kept.
                        If newSolid IsNot Nothing Then
                            diffSolid = newSolid
                        Else
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                    If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                        If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(item.Id.IntegerValue) Then
                            colErrorCpt.Add(item.Id.IntegerValue, item.Id.IntegerValue)
                            ' isError is raised only when the id is newly added. A repeated
                            ' failure, either calculation-mode flag, or a Nothing colErrorCpt
                            ' leaves it unchanged.
                            isError = True
                        End If
                    End If
                End Try
            End If

            ' Concrete overlaps accumulate into xgVol instead of the return value. For example, a
            ' 0.2 ft³ non-concrete overlap and a 0.1 ft³ concrete overlap give a return of
            ' 5,663,369.3184 mm³ and an xgVol of 2,831,684.6592 mm³.
            If 实体_混凝土构件.Count > 0 Then
                Try
                    Dim solid As Solid = Intersect.GetUnionSolid(实体_混凝土构件(1), 实体_混凝土构件)
                    '获取交集
                    Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                    ' Continue For moves straight to the next element, because this block is the
                    ' last step for the current one.
                    If interSolid Is Nothing Then Continue For
                    '获取差集
                    Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                    '交集体积与前一个求的交集体积求和
                    xgVol += interSolid.Volume * 304.8 * 304.8 * 304.8
                    If newSolid IsNot Nothing Then
                        diffSolid = newSolid
                    Else
                        ' As with the non-concrete block, a missing remainder stops processing for
                        ' every element that follows.
                        Exit For
                    End If
                Catch ex As Exception
                    If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                        If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(item.Id.IntegerValue) Then
                            colErrorCpt.Add(item.Id.IntegerValue, item.Id.IntegerValue)
                            isError = True
                        End If
                    End If
                End Try
            End If
        Next

        ' Only the non-concrete total is returned; the concrete total reaches the caller through
        ' xgVol.
        Return sumVolume
    End Function

    ''' <summary>
    ''' 构件与被扣减构件相交体积计算
    ''' </summary>
    ''' <param name="colInterElem"></param>
    ''' <param name="diffSolid"></param>
    ''' <param name="colErrorCpt"></param>
    ''' <param name="isError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIntersectVolume(ByVal colInterElem As List(Of SolidInfo), ByRef diffSolid As Solid,
                                       ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection,
                                       Optional ByRef isError As Boolean = False) As Double
        ' Mirrors the GirderInfo overload but takes SolidInfo items. col3DCheckId is used without
        ' a Nothing check, so callers must pass a collection.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim SumVolume = 0.0
        For Each girderInfo In colInterElem
            Try
                Dim solid = girderInfo.solid
                '获取两个几何的布尔运算交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                SumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
                '处理三维图元ID集合
                If Not col3DCheckId.Contains(girderInfo.id) Then
                    col3DCheckId.Add(girderInfo.id, girderInfo.id.ToString)
                End If
            Catch ex As Exception
                If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                    ' Folding the Nothing check and the duplicate check into one condition means a
                    ' repeated failing id is recorded once, and a missing collection is simply
                    ' skipped.
                    If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(girderInfo.id) Then
                        colErrorCpt.Add(girderInfo.id, girderInfo.id)
                    End If
                End If
                ' Raised in every calculation mode, even when the id itself was not collected.
                isError = True
            End Try
        Next

        Return SumVolume
    End Function
    ''' <summary>
    ''' Cutting solids come from GetYZZSolid. Unlike the DG variant, failures are both logged and
    ''' reported through isError.
    ''' </summary>
    Public Function GetIntersectVolumeYZZ(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                         ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetYZZSolid(item)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)

                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid

                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                ' Ids are recorded only for elements that actually reduced the host, keyed by
                ' IntegerValue text to avoid duplicates.
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
                isError = True
            End Try
        Next
        Return sumVolume
    End Function
    ''' <summary>
    ''' Same flow as the YZZ variant, with cutting solids built by GetYZLSolid.
    ''' </summary>
    Public Function GetIntersectVolumeYZL(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                         ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetYZLSolid(item)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                ' The reduced host is passed on, so a later element never recounts volume already
                ' claimed by an earlier one in this collection.
                diffSolid = newSolid
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
                isError = True
            End Try
        Next
        Return sumVolume
    End Function
    ''' <summary>
    ''' Same flow as the YZZ variant, with cutting solids built by GetYZQSolid.
    ''' </summary>
    Public Function GetIntersectVolumeYZQ(ByVal colInterElem As Collection, ByRef diffSolid As Solid,
                                         ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim sumVolume = 0.0
        For Each item As Element In colInterElem
            Try
                Dim solid As Solid = GetYZQSolid(item)
                '获取交集
                Dim interSolid = Intersect.GetIntersectSolidNotTry(diffSolid, solid)
                If interSolid Is Nothing Then Continue For
                '获取差集
                Dim newSolid = Intersect.GetDifferenceSolidNotTry(diffSolid, solid)
                '交集体积与前一个求的交集体积求和
                sumVolume += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = newSolid
                If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(item.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(item.Id.IntegerValue, item.Id.IntegerValue.ToString)
            Catch ex As Exception
                ' The failing element is logged and skipped, and the loop goes on with the current
                ' diffSolid, so the returned sum may be short; isError signals this.
                CalcLogClass.CptSubErrorlog(item, colErrorCpt)
                isError = True
            End Try
        Next
        Return sumVolume
    End Function
#End Region

End Class
