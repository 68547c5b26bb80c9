' Combines solids with boolean intersection, union and difference, and folds lists of solids into
' one result. The abstract base class holds the list-folding, exception-tolerant wrappers. The
' derived class supplies the pairwise NotTry operations and the sameness test, both running on the
' CxSolid inside each CptSolid. Each fold keeps an accumulator, skips null inputs and inputs
' judged the same as the starting solid, and swallows exceptions one element at a time, so a
' failing pair leaves the previous accumulator in place. Union results replace the accumulator
' only when their volume exceeds 0.01.
Imports CxGeometry
Imports CXSolidClass
Imports BIMBaseCS.Geometry
Imports BIMBaseCS
Imports BIMBaseCS.BH.Model
Imports BIMBaseCS.DB.Struct

''' <summary>
''' Subclasses must supply IsSameSolid and the pairwise operations; every public wrapper below
''' routes its geometry work through these abstract members.
''' </summary>
Public MustInherit Class BoolTool
    Public MustOverride Function GetIntersectSolid(hostSolid As CptSolid,
                                         crossSolid As CptSolid) As CptSolid

    ''' <summary>
    ''' The wrappers call this before each pairwise operation, and a True result skips that
    ''' operation for the pair.
    ''' </summary>
    Public MustOverride Function IsSameSolid(s1 As CptSolid, s2 As CptSolid) As Boolean
    ''' <summary>
    '''  获取物体相交体 返回相交的相交体集合
    ''' </summary>
    ''' <typeparam name="T"> 集合类型</typeparam>
    ''' <param name="hostSolid">参数化体</param>
    ''' <param name="colIntersect">相交物体集合</param>
    Public Function GetSolidIntersectSolid(Of T As ISolidCptInfo)(hostSolid As CptSolid, colIntersect As List(Of T)) As List(Of CptSolid)
        ' A null host gives Nothing; a null or empty list also gives Nothing, but a list whose
        ' candidates were all skipped or failed gives an empty List, so callers must handle both.
        If hostSolid Is Nothing Then Return Nothing
        If colIntersect IsNot Nothing AndAlso colIntersect.Count > 0 Then
            Dim colResult As New List(Of CptSolid)
            For ci = 0 To colIntersect.Count - 1
                Dim cSolid = colIntersect(ci).Solid
                If (cSolid Is Nothing) Then Continue For
                Try
                    ' Here the sameness test sits inside the Try, so an exception from the
                    ' comparison only drops this candidate.
                    If IsSameSolid(hostSolid, cSolid) Then Continue For
                    ' Each entry is the host intersected with one candidate alone and results are
                    ' not combined; e.g. three candidates, one the same as the host and one
                    ' throwing, yield at most one entry.
                    Dim c1 = GetIntersectSolidNotTry(hostSolid, cSolid)
                    If c1 IsNot Nothing Then colResult.Add(c1)
                Catch ex As Exception
                End Try
            Next
            Return colResult
        End If
        Return Nothing

    End Function

    Public Function GetIntersectSolid(Of T As ISolidCptInfo)(elem As ISolidCptInfo,
                                                   colIntersect As List(Of T)) As List(Of CptSolid)
        Dim hostSolid = elem.Solid
        If colIntersect IsNot Nothing AndAlso colIntersect.Count > 0 Then
            Dim colResult As New List(Of CptSolid)
            For ci = 0 To colIntersect.Count - 1
                Dim cSolid = colIntersect(ci).Solid
                If (cSolid Is Nothing) Then Continue For
                ' Unlike GetSolidIntersectSolid, the sameness test runs outside the Try here, so
                ' an exception from it propagates to the caller.
                If IsSameSolid(hostSolid, cSolid) Then Continue For
                Try
                    Dim c1 = GetIntersectSolidNotTry(hostSolid, cSolid)
                    If c1 IsNot Nothing Then colResult.Add(c1)
                Catch ex As Exception
                End Try
            Next
            Return colResult
        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Left fold: the first element's solid seeds the accumulator, and each later solid is unioned
    ''' into it in list order.
    ''' </summary>
    Public Function GetUnionSolid(Of T As ISolidCptInfo)(listSolid As List(Of T)) As CptSolid
        If (listSolid Is Nothing OrElse listSolid.Count = 0) Then Return Nothing
        Dim solid As CptSolid = listSolid(0).Solid
        If listSolid.Count > 1 Then
            ' The flag skips element 0 on the first pass, because element 0 is already the seed.
            Dim isFirst As Boolean = True
            For Each elemIF As T In listSolid
                ' This may be Nothing; the derived GetUnionSolidNotTry then returns the
                ' accumulator unchanged.
                Dim tmpSolidI As CptSolid = elemIF.Solid
                If (isFirst = True) Then
                    isFirst = False
                    Continue For
                End If
                Try
                    Dim crSolid = GetUnionSolidNotTry(solid, tmpSolidI)
                    ' A result of volume 0.01 or less is discarded, e.g. a union reporting 0.005
                    ' leaves the accumulator as it was; an exception does the same.
                    If (Not crSolid Is Nothing AndAlso crSolid.Volume > 0.01) Then solid = crSolid
                Catch ex As Exception
                End Try
            Next
        End If
        Return solid
    End Function


    ''' <summary>
    ''' No sameness check against the seed is made here; the derived GetUnionSolidNotTry still
    ''' returns the accumulator unchanged when the pair is the same.
    ''' </summary>
    Public Function GetUnionSolid(listSolid As List(Of CptSolid)) As CptSolid
        If (listSolid Is Nothing OrElse listSolid.Count = 0) Then Return Nothing
        Dim solid As CptSolid = listSolid(0)
        If (listSolid.Count > 1) Then
            Dim isFirst As Boolean = True
            For Each elemIF As CptSolid In listSolid

                If (isFirst = True) Then
                    isFirst = False
                    Continue For
                End If
                Try
                    Dim crSolid = GetUnionSolidNotTry(solid, elemIF)
                    If (Not crSolid Is Nothing AndAlso crSolid.Volume > 0.01) Then solid = crSolid
                Catch ex As Exception
                End Try
            Next
        End If
        Return solid
    End Function

    ''' <summary>
    ''' 获取多个物体的并集
    ''' </summary>
    Public Function GetUnionSolid(CurSolid As CptSolid, solids() As CptSolid) As CptSolid
        ' CurSolid seeds the fold and is returned as-is when the array is null or empty, or when
        ' every union fails.
        Dim solid As CptSolid = CurSolid

        If Not solids Is Nothing AndAlso solids.Length > 0 Then
            For i = 0 To solids.Length - 1
                Dim InterComp As CptSolid = Nothing
                ' TypeOf ... Is is False for Nothing, so this test also filters out null array
                ' entries.
                If TypeOf solids(i) Is CptSolid Then
                    InterComp = solids(i)
                End If
                If (InterComp Is Nothing) Then Continue For
                ' The comparison is against the original CurSolid, not the growing accumulator.
                If (IsSameSolid(CurSolid, InterComp)) Then
                    Continue For
                End If
                Try
                    Dim cSolid = GetUnionSolidNotTry(solid, InterComp)
                    If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid = cSolid
                Catch ex As Exception
                End Try
            Next

        End If

        Return solid
    End Function
    ''' <summary>
    ''' 获取多个物体的并集
    ''' </summary>
    Public Function GetUnionSolid(solids() As CptSolid) As CptSolid
        If (solids Is Nothing OrElse solids.Length = 0) Then Return Nothing
        Dim solid As CptSolid = solids(0)
        If Not solids Is Nothing AndAlso solids.Length > 0 Then
            ' The loop starts at 1 because element 0 is the seed; after the guard above, the
            ' condition on the enclosing If always holds.
            For i = 1 To solids.Length - 1
                Dim InterComp As CptSolid = Nothing
                If TypeOf solids(i) Is CptSolid Then
                    InterComp = solids(i)
                End If
                If (InterComp Is Nothing) Then Continue For
                Try
                    Dim cSolid = GetUnionSolidNotTry(solid, InterComp)
                    If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid = cSolid
                Catch ex As Exception
                End Try
            Next
        End If
        Return solid
    End Function

    Public Function GetUnionSolid(solids As List(Of CXSolidInfo)) As CptSolid
        If (solids Is Nothing) Then Return Nothing
        Dim solid As CptSolid = Nothing
        If Not solids Is Nothing AndAlso solids.Count > 0 Then
            For Each cComp As CXSolidInfo In solids
                ' The first non-null solid becomes the seed, because a null seed is replaced on
                ' the next pass; e.g. [null, A, B] seeds A and unions B. An all-null or empty list
                ' gives Nothing.
                If (solid Is Nothing) Then
                    solid = cComp.solid
                    Continue For
                End If
                Dim InterComp As CptSolid = cComp.solid
                If (InterComp Is Nothing) Then Continue For
                Try
                    Dim cSolid = GetUnionSolidNotTry(solid, InterComp)
                    If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid = cSolid
                Catch ex As Exception
                End Try
            Next
        End If
        Return solid
    End Function

    Public Function GetUnionSolid(CurSolid As CptSolid, colSolid As List(Of CptSolid)) As CptSolid
        ' The result is CurSolid itself when the list is null or empty, or when every entry is
        ' skipped or fails.
        Dim solid As CptSolid = CurSolid

        If Not colSolid Is Nothing AndAlso colSolid.Count > 0 Then
            For Each cComp As CptSolid In colSolid
                If (cComp Is Nothing) Then Continue For
                If (IsSameSolid(CurSolid, cComp)) Then
                    Continue For
                End If
                Try
                    Dim cSolid = GetUnionSolidNotTry(solid, cComp)
                    If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid = cSolid
                Catch ex As Exception
                End Try
            Next

        End If
        Return solid
    End Function

    ''' <summary>
    ''' The result falls back to CurSolid when the other solid is null or the same, the union
    ''' throws, or the union's volume is 0.01 or less.
    ''' </summary>
    Public Function GetUnionSolid(CurSolid As CptSolid,
                                  otherSolid As CptSolid) As CptSolid
        Dim solid1 As CptSolid = CurSolid
        If (otherSolid IsNot Nothing) Then
            If (IsSameSolid(CurSolid, otherSolid)) Then
                Return solid1
            End If
            Try

                Dim cSolid As CptSolid = GetUnionSolidNotTry(solid1, otherSolid)
                If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid1 = cSolid
            Catch ex As Exception
            End Try
        End If
        Return solid1
    End Function

    ''' <summary>
    ''' 获取差集
    ''' </summary>
    Public Function GetDifferenceSolid(CurSolid As CptSolid, colIntersect As List(Of CptSolid)) As CptSolid
        ' Each subtraction is applied to the accumulator in turn; unlike union there is no volume
        ' threshold, and only a Nothing result keeps the previous solid.
        Dim solid As CptSolid = CurSolid
        '循环求差集
        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then
            For i = 0 To colIntersect.Count - 1
                Dim InterComp = colIntersect(i)
                If (InterComp Is Nothing) Then Continue For
                If IsSameSolid(CurSolid, InterComp) Then Continue For
                Try
                    Dim cSolid = GetDifferenceSolidNotTry(solid, InterComp)
                    If Not cSolid Is Nothing Then solid = cSolid
                Catch ex As Exception
                End Try
            Next
        End If

        Return solid
    End Function
#Region "差集"
    ''' <summary>
    ''' Single-solid form of the difference; a null, identical or failing subtrahend returns
    ''' CurSolid unchanged.
    ''' </summary>
    Public Function GetDifferenceSolid(CurSolid As CptSolid, InterSolid As CptSolid) As CptSolid
        Dim solid As CptSolid = CurSolid
        If (InterSolid Is Nothing) Then Return solid
        If IsSameSolid(CurSolid, InterSolid) Then Return solid
        Try
            Dim cSolid = GetDifferenceSolidNotTry(solid, InterSolid)
            If Not cSolid Is Nothing Then solid = cSolid

        Catch ex As Exception

        End Try
        Return solid
    End Function

    ''' <summary>
    ''' These NotTry operations may throw, and the public wrappers above catch those exceptions one
    ''' element at a time.
    ''' </summary>
    Public MustOverride Function GetIntersectSolidNotTry(hostSolid As CptSolid,
                         crossSolid As CptSolid) As CptSolid
    Public MustOverride Function GetIntersectSolid1(hostSolid As CptSolid,
                                           crossSolid As CptSolid) As CptSolid

    Public MustOverride Function GetUnionSolidNotTry(CurSolid As CptSolid,
                           otherSolid As CptSolid) As CptSolid

    Public MustOverride Function GetDifferenceSolidNotTry(CurSolid As CptSolid,
                           InterSolid As CptSolid) As CptSolid
#End Region
End Class

''' <summary>
''' Implements the pairwise operations on the CxSolid geometry, and retries an intersection or union
''' with swapped operands when the first order throws.
''' </summary>
Public Class CxBoolTool
    Inherits BoolTool

    Public Overrides Function GetIntersectSolid(hostSolid As CptSolid,
                                       crossSolid As CptSolid) As CptSolid
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing
        ' When both solids are the same, the host instance itself is returned rather than a new
        ' solid.
        If (IsSameSolid(hostSolid, crossSolid)) Then
            Return hostSolid
        End If
        ' Only one operand order is tried here, and exceptions from the engine reach the caller.
        Dim csolid = CptSolid.Create(hostSolid.Solid.Intersect(crossSolid.Solid))

        If Not csolid Is Nothing Then Return csolid

        Return Nothing
    End Function

    Public Overrides Function IsSameSolid(s1 As CptSolid, s2 As CptSolid) As Boolean
        ' Both arguments are dereferenced through .Solid before the geometry comparison.
        Return CalcGeometry3D.IsSameSolid(s1.Solid, s2.Solid)
    End Function
    Public Overloads Function GetIntersectSolid1(hostSolid As CxSolid,
                         crossSolid As CxSolid) As CxSolid
        ' If host.Intersect throws, the swapped order is tried, and a second failure rethrows that
        ' exception; a Nothing result without an exception is returned as Nothing with no retry.
        Try
            Dim solid = hostSolid.Intersect(crossSolid)
            If (Not solid Is Nothing) Then Return solid
        Catch ex As Exception
            Try
                Dim solid = crossSolid.Intersect(hostSolid)
                If (Not solid Is Nothing) Then Return solid
            Catch ex1 As Exception
                Throw ex1
            End Try

        End Try
        Return Nothing
    End Function

    Public Overrides Function GetIntersectSolidNotTry(hostSolid As CptSolid,
                         crossSolid As CptSolid) As CptSolid
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing
        ' Zero-volume operands return Nothing before the geometry engine is called.
        If hostSolid.Volume = 0 OrElse crossSolid.Volume = 0 Then Return Nothing
        If (IsSameSolid(hostSolid, crossSolid)) Then
            Return hostSolid
        End If
        Dim csolid = CptSolid.Create(
            GetIntersectSolid1(hostSolid.Solid, crossSolid.Solid))

        If Not csolid Is Nothing Then Return csolid

        Return Nothing
    End Function

    Public Overrides Function GetIntersectSolid1(hostSolid As CptSolid,
                         crossSolid As CptSolid) As CptSolid
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing
        ' No zero-volume or sameness checks are made here, unlike GetIntersectSolidNotTry.
        Return CptSolid.Create(GetIntersectSolid1(hostSolid.Solid, crossSolid.Solid))
    End Function


    Public Overloads Function GetUnionSolid(listSolid As List(Of CxSolid), Optional type As String = "") As CxSolid
        If (listSolid Is Nothing OrElse listSolid.Count = 0) Then Return Nothing
        Dim solid As CxSolid = listSolid(0)
        If (listSolid.Count > 1) Then
            Dim isFirst As Boolean = True
            For Each elemIF As CxSolid In listSolid

                If (isFirst = True) Then
                    isFirst = False
                    Continue For
                End If
                Try
                    ' When type contains 叠合, a piece is skipped if Volume/1e9 < 0.01; e.g.
                    ' 5,000,000 gives 0.005 and is skipped, while 20,000,000 gives 0.02 and is
                    ' kept. The seed, element 0, is never filtered.
                    If (type.Contains("叠合")) Then
                        If (elemIF.Volume / 1000000000 < 0.01) Then
                            Continue For

                        End If
                    End If
                    ' This resolves to the CxSolid overload of GetUnionSolidNotTry.
                    Dim crSolid = GetUnionSolidNotTry(solid, elemIF)
                    If (Not crSolid Is Nothing AndAlso crSolid.Volume > 0.01) Then solid = crSolid

                Catch ex As Exception
                End Try
            Next
        End If
        Return solid
    End Function

    Private Function GetUnionSolid1(CurSolid As CxSolid,
                                   otherSolid As CxSolid) As CxSolid
        Dim solid1 As CxSolid = CurSolid
        If (otherSolid IsNot Nothing) Then
            If (CalcGeometry3D.IsSameSolid(CurSolid, otherSolid)) Then
                Return solid1
            End If
            Dim cSolid As CxSolid
            Try
                ' The 0.01 volume threshold applies in both operand orders; if both orders throw,
                ' the second exception escapes to the caller.
                cSolid = solid1.Union(otherSolid)
                If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid1 = cSolid
            Catch ex As Exception
                Try
                    cSolid = otherSolid.Union(solid1)
                    If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid1 = cSolid
                Catch ex1 As Exception
                    Throw ex1
                End Try

            End Try
        End If
        Return solid1
    End Function
    Public Overrides Function GetUnionSolidNotTry(CurSolid As CptSolid,
                                   otherSolid As CptSolid) As CptSolid
        Dim solid1 As CptSolid = CurSolid
        If (otherSolid IsNot Nothing) Then
            If (IsSameSolid(CurSolid, otherSolid)) Then
                Return solid1
            End If
            ' Exceptions from GetUnionSolid1 propagate here and are caught by the base-class
            ' wrappers.
            Dim cSolid As CptSolid = CptSolid.Create(GetUnionSolid1(solid1.Solid, otherSolid.Solid))
            If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid1 = cSolid

        End If

        Return solid1
    End Function


    Public Overloads Function GetUnionSolidNotTry(CurSolid As CxSolid,
                                  otherSolid As CxSolid) As CxSolid
        Dim solid1 As CxSolid = CurSolid
        If (otherSolid IsNot Nothing) Then
            If (CalcGeometry3D.IsSameSolid(CurSolid, otherSolid)) Then
                Return solid1
            End If
            ' The volume threshold is checked again here, although GetUnionSolid1 has already
            ' applied it.
            Dim cSolid As CxSolid = GetUnionSolid1(solid1, otherSolid)
            If (Not cSolid Is Nothing AndAlso cSolid.Volume > 0.01) Then solid1 = cSolid

        End If

        Return solid1
    End Function

#Region "差集"
    Public Overrides Function GetDifferenceSolidNotTry(CurSolid As CptSolid, InterSolid As CptSolid) As CptSolid
        Dim solid As CptSolid = CurSolid
        ' Null, zero-volume or identical operands return CurSolid unchanged.
        If (InterSolid Is Nothing OrElse CurSolid Is Nothing) Then Return solid
        If InterSolid.Volume = 0 OrElse CurSolid.Volume = 0 Then Return solid
        If IsSameSolid(CurSolid, InterSolid) Then Return solid
        ' The result is returned even when it is Nothing; the base-class wrappers then keep the
        ' previous solid.
        Dim SARes = CptSolid.Create((solid.Solid.IntersectDif(InterSolid.Solid)))
        Return SARes
    End Function

#End Region

End Class
