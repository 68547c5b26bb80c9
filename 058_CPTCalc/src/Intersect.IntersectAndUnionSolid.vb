' Wraps Revit's BooleanOperationsUtils to build intersection, union and difference solids from an
' element's geometry and from other solids or elements. The two NotTry helpers hold the retry
' logic. When a Boolean operation throws, they re-create the second operand through
' CreationClass.MoveBasicsSolid with a signed step that runs 0, 1, -1, 2, -2 and so on. They stop
' at the first attempt that does not throw, or rethrow once the step exceeds LoopNum. The public
' overloads turn each collection item into a Solid and skip items that CalcGeometry3D.IsSameSolid
' reports as identical. They then combine results one item at a time and log failures through
' CalcLogClass.SolidBoolErrorLog with the shared s_curCalcElem instead of throwing.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CptLib


Partial Public Class Intersect
    ''' <summary>
    ''' ''提取两个实体的相交实体
    ''' </summary>
    ''' <param name="hostSolid">最长的实体</param>
    ''' <param name="crossSolid">相对较短的实体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectSolid1(ByVal hostSolid As Solid, ByVal crossSolid As Solid) As Solid
        Try
            ' Tries hostSolid ∩ crossSolid first. Only an exception, not a Nothing result, leads
            ' to the swapped-operand attempt below.
            Dim resultSolid As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(hostSolid, crossSolid, BooleanOperationsType.Intersect)
            If Not resultSolid Is Nothing Then
                Return resultSolid
            End If
        Catch ex As Exception
            ' Intersection is symmetric, so swapping the operands asks the kernel for the same
            ' solid a second way after the first order threw.
            Try
                Dim resultSolid As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(crossSolid, hostSolid, BooleanOperationsType.Intersect)
                If Not resultSolid Is Nothing Then
                    Return resultSolid
                End If
            Catch exb As Exception
                ' A failure in both orders goes back to the caller, so GetIntersectSolidNotTry can
                ' shift the operand and retry.
                Throw exb
            End Try
        End Try
        ' Reached when an attempt returns Nothing without throwing; in that case the other operand
        ' order is not tried.
        Return Nothing
    End Function
    ''' <summary>
    ''' ''提取两个实体的相交实体
    ''' </summary>
    ''' <param name="hostSolid"></param>
    ''' <param name="crossSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectSolidNotTry(ByVal hostSolid As Solid, ByVal crossSolid As Solid) As Solid
        '进行两实体之间的布尔运算
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing
        ' Null or exactly zero-volume operands give Nothing. Any positive volume, however small,
        ' still goes to the Boolean operation. Identical solids then return the hostSolid instance
        ' itself rather than a computed solid.
        If hostSolid.Volume = 0.0 OrElse crossSolid.Volume = 0.0 Then Return Nothing
        '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
        If CalcGeometry3D.IsSameSolid(hostSolid, crossSolid) Then Return hostSolid
        ' num is the signed step passed to MoveBasicsSolid, and the first pass uses 0.
        Dim num As Integer = 0
        ' On each failed pass loopCount grows by 0.5 and loop_constcount flips sign, so num =
        ' -loop_constcount * Floor(loopCount). After the first failure: loopCount 1.0,
        ' loop_constcount -1, num 1. After the second: 1.5, 1, num -1. After the third: 2.0, -1,
        ' num 2.
        Dim loopCount As Double = 0.5 '2018-05-02 修复0工程添加的面接触，导致无法解析问题
        Dim loop_constcount As Integer = 1
        ' The loop repeats only when both attempts of a pass throw. An attempt that does not throw
        ' returns at once, even with Nothing.
        Do
            Dim resultSolid As Solid
            ' Each pass first gives crossSolid to MoveBasicsSolid with step num and the vector (1,
            ' -1, 2). hostSolid is passed to the Boolean call unchanged.
            Dim tmpSolid As Solid = CreationClass.MoveBasicsSolid(crossSolid, Nothing, num, New XYZ(1, -1, 2))
            Try
                resultSolid = GetIntersectSolid1(hostSolid, tmpSolid)
                If Not resultSolid Is Nothing Then
                    Return resultSolid
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Try
                    ' Second attempt of the same pass uses the same step but passes Nothing in
                    ' place of the vector.
                    tmpSolid = CreationClass.MoveBasicsSolid(crossSolid, Nothing, num, Nothing)
                    resultSolid = GetIntersectSolid1(hostSolid, tmpSolid)
                    If Not resultSolid Is Nothing Then
                        Return resultSolid
                    Else
                        Return Nothing
                    End If
                Catch exb As Exception
                    loopCount += 0.5
                    loop_constcount *= -1

                    ' The Double product is assigned to an Integer. Floor has already made it
                    ' whole, so the conversion does not round it.
                    num = (0 - loop_constcount) * Math.Floor(loopCount)
                    ' Once |num| passes LoopNum the last exception escapes. The callers in this
                    ' class catch it and log it.
                    If Math.Abs(num) > LoopNum Then
                        Throw exb
                    End If
                End Try
            End Try
        Loop
    End Function

    ''' <summary>
    ''' ''提取实体与实体集合相交实体
    ''' </summary>
    ''' <param name="s">实体</param>
    ''' <param name="colIntersect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectSolid(ByVal s As Solid, _
                                             ByVal colIntersect As Collection) As Collection
        ' curSolid stays equal to s, so every item is intersected with the same base. Each
        ' non-Nothing intersection is added as a separate entry, not combined.
        Dim curSolid As Solid = s
        ' A null or empty input collection gives Nothing. A non-empty one gives a Collection,
        ' which is empty when no item produced an intersection.
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then

            Dim tmpResult As Collection = New Collection
            ' VB Collection indexes start at 1, hence 1 To Count.
            For index As Integer = 1 To colIntersect.Count
                Dim itmElem As Solid = Nothing
                ' Items may be a Solid or an Element. Any other type leaves itmElem Nothing and
                ' the item is skipped.
                If TypeOf (colIntersect(index)) Is Solid Then
                    itmElem = CType(colIntersect(index), Solid)
                ElseIf TypeOf (colIntersect(index)) Is Element Then
                    itmElem = CalcGeometry3D.ExtraSolid(CType(colIntersect(index), Element))
                End If

                ' An item identical to s is dropped here, although GetIntersectSolidNotTry would
                ' have returned the whole host for it.
                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(s, itmElem) Then Continue For
                    Try
                        Dim interSolid As Solid = GetIntersectSolidNotTry(curSolid, itmElem)
                        If Not interSolid Is Nothing Then
                            tmpResult.Add(interSolid)
                        End If
                    Catch ex As Exception
                        ' A failure that survives all retries is only logged; that item is left
                        ' out and the loop continues.
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If
            Next

            Return tmpResult
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' ''提取构件实体与实体集合相交实体
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="colIntersect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectSolid(ByVal elem As Element, _
                                             ByVal colIntersect As Collection) As Collection
        ' Same flow as the Solid overload above, with the base solid taken from ExtraSolid of
        ' elem.
        Dim curSolid As Solid = CalcGeometry3D.ExtraSolid(elem)
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then

            Dim tmpResult As Collection = New Collection
            For index As Integer = 1 To colIntersect.Count
                Dim itmElem As Solid = Nothing
                If TypeOf (colIntersect(index)) Is Solid Then
                    itmElem = CType(colIntersect(index), Solid)
                ElseIf TypeOf (colIntersect(index)) Is Element Then
                    itmElem = CalcGeometry3D.ExtraSolid(CType(colIntersect(index), Element))
                End If

                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(curSolid, itmElem) Then Continue For
                    Try
                        Dim interSolid As Solid = GetIntersectSolidNotTry(curSolid, itmElem)
                        If Not interSolid Is Nothing Then
                            tmpResult.Add(interSolid)
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try

                End If
            Next

            Return tmpResult
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' ''提取两构件实体的相交实体
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="intersectElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectSolid(ByVal elem As Element, _
                                                ByVal intersectElem As Element) As Solid
        Dim curSolid As Solid = CalcGeometry3D.ExtraSolid(elem)
        Dim intersectSolid As Solid = CalcGeometry3D.ExtraSolid(intersectElem)
        ' Returns Nothing at once when the second element gives no solid.
        If intersectSolid Is Nothing Then Return Nothing
        ' Identical solids return elem's whole solid as the intersection without any Boolean call.
        Try
            '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
            If CalcGeometry3D.IsSameSolid(curSolid, intersectSolid) Then Return curSolid
            Dim result As Solid = GetIntersectSolidNotTry(curSolid, intersectSolid)
            If Not result Is Nothing Then
                Return result
            End If
        Catch ex As Exception
            ' Errors are logged and the method falls through to Nothing.
            CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' ''提取构件实体与构件实体集合合并实体
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="colIntersect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal elem As Element, _
                                         ByVal colIntersect As Collection) As Solid
        ' With Fine detail an element may give several solids. They are first merged with the
        ' Solid() overload, and ExtraSolid is used when none are found or the merge gives Nothing.
        Dim exitSolids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim curSolid As Solid = Nothing
        Dim curUnionSolid As Solid = Nothing
        If Not exitSolids Is Nothing AndAlso exitSolids.Length > 0 Then
            If exitSolids.Length = 1 Then
                curUnionSolid = exitSolids(0)
            Else
                curUnionSolid = GetUnionSolid(exitSolids)
            End If
        End If
        If Not curUnionSolid Is Nothing Then
            curSolid = curUnionSolid
        Else
            curSolid = CalcGeometry3D.ExtraSolid(elem)
        End If
        Dim tmpUnionSolid As Solid = Nothing
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then

            For index As Integer = 1 To colIntersect.Count

                Dim itmElem As Solid = Nothing
                If TypeOf (colIntersect(index)) Is Solid Then
                    itmElem = CType(colIntersect(index), Solid)
                    ' A Solid item is skipped when it matches any of elem's own solids, so the
                    ' element is not unioned with its own geometry.
                    If exitSolids IsNot Nothing Then
                        Dim isSameSolid As Boolean = False
                        For Each solid1 In exitSolids
                            If CalcGeometry3D.IsSameSolid(solid1, itmElem) Then
                                isSameSolid = True
                                Exit For
                            End If
                        Next
                        If isSameSolid Then
                            Continue For
                        End If
                    End If
                    ' The two-solid overload catches and logs its own failures, returning curSolid
                    ' unchanged in that case.
                    tmpUnionSolid = GetUnionSolid(curSolid, itmElem)
                ElseIf TypeOf (colIntersect(index)) Is Element Then
                    ' An Element item is split into its own Fine-detail solids. It is skipped when
                    ' it has none or when any of its solids matches any of elem's solids.
                    Dim itmExitSolids As Solid() = CalcGeometry3D.GetSolids(CType(colIntersect(index), Element), False, ViewDetailLevel.Fine)
                    If itmExitSolids Is Nothing Then Continue For
                    If exitSolids IsNot Nothing Then
                        Dim isSameSolid As Boolean = False
                        For Each solid1 In exitSolids
                            For Each solid2 In itmExitSolids
                                If CalcGeometry3D.IsSameSolid(solid1, solid2) Then
                                    isSameSolid = True
                                    Exit For
                                End If
                            Next
                            If isSameSolid Then
                                Exit For
                            End If
                        Next
                        If isSameSolid Then
                            Continue For
                        End If
                    End If
                    ' All of the item's solids are merged into curSolid through the Solid()
                    ' overload.
                    tmpUnionSolid = GetUnionSolid(curSolid, itmExitSolids)

                End If

                If Not tmpUnionSolid Is Nothing Then
                    ' The called overloads already drop results of volume 0.01 or less (Revit
                    ' internal cubic feet). The same floor is applied again before replacing
                    ' curSolid.
                    If tmpUnionSolid.Volume > 0.01 Then
                        curSolid = tmpUnionSolid
                    End If
                End If


            Next

        End If

        Return curSolid
    End Function
    ''' <summary>
    ''' 实体集合合并的实体
    ''' </summary>
    ''' <param name="listSolid"></param>
    ''' <returns></returns>
    Public Shared Function GetUnionSolid(ByVal listSolid As List(Of Solid)) As Solid
        If listSolid Is Nothing OrElse listSolid.Count = 0 Then Return Nothing
        ' The first entry seeds the result and is returned as-is for a one-item list.
        Dim CurSolid As Solid = listSolid(0)
        If listSolid.Count > 1 Then
            Dim isFirst As Boolean = True
            For Each solid1 As Solid In listSolid
                If isFirst Then
                    isFirst = False
                    Continue For
                End If
                Try
                    ' Each union goes through the retrying GetUnionSolidNotTry. A Nothing entry
                    ' returns CurSolid unchanged from it.
                    Dim RetSolid As Solid = GetUnionSolidNotTry(CurSolid, solid1)
                    If Not RetSolid Is Nothing Then
                        ' A result of volume 0.01 or less is discarded. For example, a union of
                        ' volume 0.005 leaves CurSolid as it was.
                        If RetSolid.Volume > 0.01 Then
                            CurSolid = RetSolid
                        End If
                    End If
                Catch ex As Exception
                    ' A failed entry is logged and left out; later entries are still merged.
                    CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                End Try
            Next
        End If
        Return CurSolid
    End Function

    ''' <summary>
    ''' ''提取构件实体与实体集合的合并实体
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="solids">实体集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal elem As Element, _
                                         ByVal solids() As Solid) As Solid
        ' Same seed as the Collection overload: elem's Fine solids merged together, or ExtraSolid
        ' when that gives nothing.
        Dim exitSolids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim curSolid As Solid = Nothing
        Dim curUnionSolid As Solid = Nothing
        If Not exitSolids Is Nothing AndAlso exitSolids.Length > 0 Then
            If exitSolids.Length = 1 Then
                curUnionSolid = exitSolids(0)
            Else
                curUnionSolid = GetUnionSolid(exitSolids)
            End If
        End If
        If Not curUnionSolid Is Nothing Then
            curSolid = curUnionSolid
        Else
            curSolid = CalcGeometry3D.ExtraSolid(elem)
        End If
        Dim tmpUnionSolid As Solid = Nothing
        If Not solids Is Nothing AndAlso solids.Count > 0 Then

            For index As Integer = 0 To solids.Count - 1

                Dim itmElem As Solid = Nothing
                ' For a Solid() array this type test only filters out Nothing entries.
                If TypeOf (solids(index)) Is Solid Then
                    itmElem = solids(index)
                End If

                If Not itmElem Is Nothing Then
                    ' An input solid equal to any of elem's own solids is skipped.
                    If exitSolids IsNot Nothing Then
                        Dim isSameSolid As Boolean = False
                        For Each solid1 In exitSolids
                            If CalcGeometry3D.IsSameSolid(solid1, itmElem) Then
                                isSameSolid = True
                                Exit For
                            End If
                        Next
                        If isSameSolid Then
                            Continue For
                        End If
                    End If

                    Try
                        ' Calls the retrying union directly and catches here, so one failed solid
                        ' does not stop the rest.
                        tmpUnionSolid = GetUnionSolidNotTry(curSolid, itmElem)
                        If Not tmpUnionSolid Is Nothing Then
                            If tmpUnionSolid.Volume > 0.01 Then
                                curSolid = tmpUnionSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try

                End If


            Next

        End If

        Return curSolid
    End Function
    ''' <summary>
    ''' 实体与实体集合合并的实体
    ''' </summary>
    ''' <param name="CurSolid"></param>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal CurSolid As Solid, _
                                         ByVal solids() As Solid) As Solid
        ' curUnionSolid grows as items are merged, while CurSolid keeps the original for the
        ' identity test.
        Dim curUnionSolid As Solid = CurSolid
        If Not solids Is Nothing AndAlso solids.Length > 0 Then

            For index As Integer = 0 To solids.Length - 1

                Dim itmElem As Solid = Nothing
                If TypeOf (solids(index)) Is Solid Then
                    itmElem = solids(index)
                End If

                ' Identity is tested against the original CurSolid, not the growing union. An item
                ' equal to an intermediate result is still unioned.
                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(CurSolid, itmElem) Then Continue For
                    Try
                        Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, itmElem)
                        If Not RetSolid Is Nothing Then
                            If RetSolid.Volume > 0.01 Then
                                curUnionSolid = RetSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If


            Next

        End If

        Return curUnionSolid
    End Function
    ''' <summary>
    ''' ''获取实体集合的合并实体
    ''' </summary>
    ''' <param name="solids">实体集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal solids() As Solid) As Solid
        ' A null or empty array gives Nothing. Otherwise solids(0) seeds the result and the loop
        ' starts at index 1.
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing
        Dim curUnionSolid As Solid = solids(0)
        If Not solids Is Nothing AndAlso solids.Length > 0 Then

            For index As Integer = 1 To solids.Length - 1

                Dim itmElem As Solid = Nothing
                If TypeOf (solids(index)) Is Solid Then
                    itmElem = solids(index)
                End If

                If Not itmElem Is Nothing Then

                    Try
                        ' Failures and results of volume 0.01 or less leave the running union
                        ' unchanged.
                        Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, itmElem)
                        If Not RetSolid Is Nothing Then
                            If RetSolid.Volume > 0.01 Then
                                curUnionSolid = RetSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If


            Next

        End If

        Return curUnionSolid
    End Function
    ''' <summary>
    ''' 获取实体的键值合并实体
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(Of T)(ByVal solids As Dictionary(Of T, Solid)) As Solid
        ' A null or empty dictionary gives Nothing.
        If solids Is Nothing Then Return Nothing
        Dim curUnionSolid As Solid = Nothing
        If Not solids Is Nothing AndAlso solids.Count > 0 Then
            For Each keyValuePair As KeyValuePair(Of T, Solid) In solids

                ' The first non-Nothing value becomes the seed, and a Nothing value before it
                ' leaves the seed empty. Merge order is the Dictionary's enumeration order.
                If curUnionSolid Is Nothing Then
                    curUnionSolid = keyValuePair.Value
                    Continue For
                End If
                Dim itmElem As Solid = keyValuePair.Value
                If Not itmElem Is Nothing Then
                    Try
                        Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, itmElem)
                        If Not RetSolid Is Nothing Then
                            If RetSolid.Volume > 0.01 Then
                                curUnionSolid = RetSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If
            Next
        End If
        Return curUnionSolid
    End Function
    ''' <summary>
    ''' Same merge as the Dictionary overload, reading each SolidInfo's solid. The first non-Nothing
    ''' solid seeds the result, and later ones are unioned with the 0.01 volume floor. Failures are
    ''' logged and skipped, and null or empty input gives Nothing.
    ''' </summary>
    Public Shared Function GetUnionSolid(ByVal solids As List(Of SolidInfo)) As Solid
        If solids Is Nothing Then Return Nothing
        Dim curUnionSolid As Solid = Nothing
        If Not solids Is Nothing AndAlso solids.Count > 0 Then
            For Each keyValuePair As SolidInfo In solids

                If curUnionSolid Is Nothing Then
                    curUnionSolid = keyValuePair.solid
                    Continue For
                End If
                Dim itmElem As Solid = keyValuePair.solid
                If Not itmElem Is Nothing Then
                    Try
                        Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, itmElem)
                        If Not RetSolid Is Nothing Then
                            If RetSolid.Volume > 0.01 Then
                                curUnionSolid = RetSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If
            Next
        End If
        Return curUnionSolid
    End Function
    ''' <summary>
    ''' ''获取实体与实体集合的合并实体
    ''' </summary>
    ''' <param name="CurSolid">实体</param>
    ''' <param name="colSolidOrElem">实体集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal CurSolid As Solid, _
                                         ByVal colSolidOrElem As Collection) As Solid
        Dim curUnionSolid As Solid = CurSolid
        If Not colSolidOrElem Is Nothing AndAlso colSolidOrElem.Count > 0 Then

            For index As Integer = 1 To colSolidOrElem.Count

                Dim itmElem As Solid = Nothing
                ' Only Solid items are used. Element items in this collection are ignored, unlike
                ' in the intersection and difference overloads.
                If TypeOf (colSolidOrElem(index)) Is Solid Then
                    itmElem = CType(colSolidOrElem(index), Solid)
                End If

                ' The identity test compares against the original CurSolid, not the running union.
                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(CurSolid, itmElem) Then Continue For
                    Try
                        '此处itmElem必须是实体而不是元素
                        Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, itmElem)
                        If Not RetSolid Is Nothing Then
                            If RetSolid.Volume > 0.01 Then
                                curUnionSolid = RetSolid
                            End If
                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                End If


            Next

        End If

        Return curUnionSolid
    End Function

    ''' <summary>
    ''' ''获取实体与实体的合并实体
    ''' </summary>
    ''' <param name="CurSolid">实体1</param>
    ''' <param name="otherSolid">实体2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnionSolid(ByVal CurSolid As Solid, _
                                         ByVal otherSolid As Solid) As Solid
        ' Returns CurSolid unchanged when otherSolid is Nothing or identical, when the union is
        ' too small or Nothing, or when a logged failure occurs.
        Dim curUnionSolid As Solid = CurSolid
        If Not otherSolid Is Nothing Then

            '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
            If CalcGeometry3D.IsSameSolid(CurSolid, otherSolid) Then Return curUnionSolid
            Try
                Dim RetSolid As Solid = GetUnionSolidNotTry(curUnionSolid, otherSolid)
                If Not RetSolid Is Nothing Then
                    If RetSolid.Volume > 0.01 Then
                        curUnionSolid = RetSolid
                    End If
                End If
            Catch ex As Exception
                CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
            End Try

        End If

        Return curUnionSolid
    End Function
    ''' <summary>
    ''' Single union step used by GetUnionSolidNotTry. It tries Union in the given order, then
    ''' swapped if that throws, and rethrows if both throw. A Nothing result, or one of volume 0.01
    ''' or less, returns CurSolid unchanged without raising.
    ''' </summary>
    Private Shared Function GetUnionSolid1(ByVal CurSolid As Solid, _
                                           ByVal otherSolid As Solid) As Solid
        Dim curUnionSolid As Solid = CurSolid
        If Not otherSolid Is Nothing Then

            '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
            If CalcGeometry3D.IsSameSolid(CurSolid, otherSolid) Then Return curUnionSolid
            Dim RetSolid As Solid
            Try
                RetSolid = BooleanOperationsUtils.ExecuteBooleanOperation(curUnionSolid, otherSolid, BooleanOperationsType.Union)
                If Not RetSolid Is Nothing Then
                    If RetSolid.Volume > 0.01 Then
                        curUnionSolid = RetSolid
                    End If
                End If
            Catch ex As Exception
                Try
                    ' Union is symmetric, so the swapped order asks the kernel for the same result
                    ' a second way.
                    RetSolid = BooleanOperationsUtils.ExecuteBooleanOperation(otherSolid, curUnionSolid, BooleanOperationsType.Union)
                    If Not RetSolid Is Nothing Then
                        If RetSolid.Volume > 0.01 Then
                            curUnionSolid = RetSolid
                        End If
                    End If
                Catch exb As Exception
                    Throw exb
                End Try
            End Try

        End If

        Return curUnionSolid
    End Function
    ''' <summary>
    ''' Retrying union with the same step sequence as GetIntersectSolidNotTry: 0, 1, -1, 2, -2 and
    ''' so on. Each pass shifts otherSolid through MoveBasicsSolid, first with vector (1, -1, 2) and
    ''' then with Nothing. CurSolid is passed unchanged.
    ''' </summary>
    Public Shared Function GetUnionSolidNotTry(ByVal CurSolid As Solid, _
                                               ByVal otherSolid As Solid) As Solid
        Dim curUnionSolid As Solid = CurSolid
        If Not otherSolid Is Nothing Then
            '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
            If CalcGeometry3D.IsSameSolid(CurSolid, otherSolid) Then Return curUnionSolid
            Dim num As Integer = 0
            Dim loopCount As Double = 0.5
            Dim loop_constcount As Integer = 1
            Do
                Dim RetSolid As Solid
                ' Even the step-0 pass goes through MoveBasicsSolid, so GetUnionSolid1 receives
                ' its output rather than otherSolid itself.
                Dim tmpSolid As Solid = CreationClass.MoveBasicsSolid(otherSolid, Nothing, num, New XYZ(1, -1, 2))
                Try
                    RetSolid = GetUnionSolid1(curUnionSolid, tmpSolid)
                    ' GetUnionSolid1 may return curUnionSolid unchanged, and that still ends the
                    ' loop.
                    Return RetSolid

                Catch ex As Exception
                    Try
                        tmpSolid = CreationClass.MoveBasicsSolid(otherSolid, Nothing, num, Nothing)
                        RetSolid = GetUnionSolid1(curUnionSolid, tmpSolid)
                        Return RetSolid
                    Catch exb As Exception
                        loopCount += 0.5
                        loop_constcount *= -1

                        num = (0 - loop_constcount) * Math.Floor(loopCount)
                        ' Past LoopNum the last exception escapes, and every caller in this class
                        ' catches and logs it.
                        If Math.Abs(num) > LoopNum Then
                            Throw exb
                        End If
                    End Try
                End Try
            Loop


        End If

        ' The Do loop ends only by Return or Throw, so this line is reached only when otherSolid
        ' is Nothing.
        Return curUnionSolid
    End Function
    ''' <summary>
    ''' ''获取构件实体与构件实体集合的差集实体
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="colIntersect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDifferenceSolid(ByVal elem As Element, _
                                              ByVal colIntersect As Collection) As Solid
        ' Subtractions build on each other: each item is removed from the result of the previous
        ' subtraction through GetDifferenceSolidNotTry.
        Dim curSolid As Solid = CalcGeometry3D.ExtraSolid(elem)
        Dim tmpDiffSolid As Solid = Nothing
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then

            For index As Integer = 1 To colIntersect.Count

                Dim itmElem As Solid = Nothing
                If TypeOf (colIntersect(index)) Is Solid Then
                    itmElem = CType(colIntersect(index), Solid)
                ElseIf TypeOf (colIntersect(index)) Is Element Then
                    itmElem = CalcGeometry3D.ExtraSolid(CType(colIntersect(index), Element))
                End If

                ' Here the identity test uses the current, already reduced curSolid, not elem's
                ' original solid.
                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(curSolid, itmElem) Then Continue For
                    Try
                        tmpDiffSolid = GetDifferenceSolidNotTry(curSolid, itmElem)
                        If Not tmpDiffSolid Is Nothing Then
                            ' A Nothing difference leaves curSolid as it was, so that item has no
                            ' effect.
                            curSolid = tmpDiffSolid
                        End If
                    Catch ex As Exception
                        ' A failed subtraction is logged and the remaining items are still
                        ' subtracted.
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try

                End If

            Next

        End If

        Return curSolid
    End Function


    ''' <summary>
    ''' ''获取实体与实体集合的差集实体
    ''' </summary>
    ''' <param name="CurSolid">实体</param>
    ''' <param name="colIntersect">实体集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDifferenceSolid(ByVal CurSolid As Solid, _
                                              ByVal colIntersect As Collection) As Solid
        ' curDiffSolid holds the running difference, while CurSolid keeps the original for the
        ' identity test.
        Dim curDiffSolid As Solid = CurSolid
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then

            Dim tmpDiffSolid As Solid = Nothing
            For index As Integer = 1 To colIntersect.Count

                Dim itmElem As Solid = Nothing
                If TypeOf (colIntersect(index)) Is Solid Then
                    itmElem = CType(colIntersect(index), Solid)
                ElseIf TypeOf (colIntersect(index)) Is Element Then
                    itmElem = CalcGeometry3D.ExtraSolid(CType(colIntersect(index), Element))
                End If

                ' Unlike the element overload, identity here is checked against the original
                ' CurSolid.
                If Not itmElem Is Nothing Then

                    '2018-05-02 修复0工程添加的两个实体相同，导致无法解析问题
                    If CalcGeometry3D.IsSameSolid(CurSolid, itmElem) Then Continue For
                    ' Each subtraction starts from the previous result, and a Nothing result keeps
                    ' the previous one.
                    Try
                        '此处itmElem必须是实体而不是元素
                        tmpDiffSolid = GetDifferenceSolidNotTry(curDiffSolid, itmElem)
                        If Not tmpDiffSolid Is Nothing Then
                            curDiffSolid = tmpDiffSolid

                        End If
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try

                End If

            Next

        End If

        ' With a null or empty collection the input CurSolid is returned as-is.
        Return curDiffSolid
    End Function


End Class
