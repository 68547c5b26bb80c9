''' <summary>
''' Wraps the PubModule.BoolUtility operations. An exception from one operation is logged through
''' Log and that operand is skipped, so the calculation continues. Log must be set before any
''' operation can fail.
''' </summary>
Public Class BoolUtilityWithLog
    Public Log As CalcLogClass

    ''' <summary>
    ''' Returns Nothing when hostSolid is Nothing or the list is Nothing or empty. Otherwise it
    ''' returns a list, which is empty if every operand was skipped or failed.
    ''' </summary>
    Public Function GetSolidIntersectSolid(Of T As ISolidCptInfo)(ByVal hostSolid As CptSolid, ByVal colIntersect As List(Of T)) As List(Of CptSolid)
        If hostSolid Is Nothing Then Return Nothing

        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then
            Dim ResultSolids As New List(Of CptSolid)
            Dim i As Integer

            For i = 0 To colIntersect.Count - 1
                Dim pCurSolid As CptSolid = colIntersect(i).Solid

                If pCurSolid Is Nothing Then Continue For

                Try
                    ' The same-solid check sits inside the Try here, so its exceptions are logged
                    ' too.
                    If PubModule.BoolUtility.IsSameSolid(hostSolid, pCurSolid) _
                        Then Continue For

                    Dim pIntersectSolid As CptSolid = PubModule.BoolUtility.GetIntersectSolidNotTry(hostSolid, pCurSolid)

                    If pIntersectSolid IsNot Nothing Then
                        ResultSolids.Add(pIntersectSolid)
                    End If
                Catch ex As Exception
                    Log.SolidBoolErrorLog()
                End Try
            Next

            Return ResultSolids
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' 获取两个实体的交集部分
    ''' </summary>
    Public Function GetIntersectSolid(ByVal hostSolid As CptSolid, ByVal crossSolid As CptSolid) As CptSolid
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing

        ' A solid intersected with itself is itself, so no boolean operation runs.
        If PubModule.BoolUtility.IsSameSolid(hostSolid, crossSolid) Then
            Return hostSolid
        End If

        Try
            Dim ResultSolid As CptSolid = PubModule.BoolUtility.GetIntersectSolidNotTry(hostSolid, crossSolid)

            If ResultSolid IsNot Nothing Then
                Return ResultSolid
            End If
        Catch ex As Exception
            Log.SolidBoolErrorLog()
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetSolidIntersectSolid, hostSolid is not checked for Nothing and IsSameSolid runs
    ''' outside the Try, so its exceptions reach the caller.
    ''' </summary>
    Public Function GetIntersectSolid(Of T As ISolidCptInfo)(ByVal elem As ISolidCptInfo, ByVal colIntersect As List(Of T)) As List(Of CptSolid)
        Dim hostSolid As CptSolid = elem.Solid

        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then
            Dim ResultSolids As New List(Of CptSolid)
            Dim i As Integer

            For i = 0 To colIntersect.Count - 1
                Dim pCurSolid As CptSolid = colIntersect(i).Solid

                If pCurSolid Is Nothing Then Continue For
                If PubModule.BoolUtility.IsSameSolid(hostSolid, pCurSolid) _
                    Then Continue For

                Try
                    Dim pIntersectSolid As CptSolid = PubModule.BoolUtility.GetIntersectSolidNotTry(hostSolid, pCurSolid)

                    If pIntersectSolid IsNot Nothing Then
                        ResultSolids.Add(pIntersectSolid)
                    End If
                Catch ex As Exception
                    Log.SolidBoolErrorLog()
                End Try
            Next

            Return ResultSolids
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Folds the list into one solid, starting from the first item. A union that fails, returns
    ''' Nothing or has a volume of 0.01 or less is dropped and the running solid stays as it was, so
    ''' the result can cover only part of the input. A single-item list returns that item unchanged.
    ''' </summary>
    Public Function GetUnionSolid(ByVal listSolid As List(Of CptSolid)) As CptSolid
        If listSolid Is Nothing OrElse listSolid.Count = 0 Then Return Nothing

        Dim ResultSolid As CptSolid = listSolid(0)
        If listSolid.Count > 1 Then
            Dim isFirst As Boolean = True
            For Each curSolid As CptSolid In listSolid
                If isFirst Then
                    isFirst = False
                    Continue For
                Else

                    Try
                        Dim UnionSolid As CptSolid = PubModule.BoolUtility.GetUnionSolidNotTry(ResultSolid, curSolid)

                        ' Example: with a running solid of volume 5.0, a union result of volume
                        ' 0.005 is discarded and the 5.0 solid is kept.
                        If UnionSolid IsNot Nothing AndAlso UnionSolid.Volume > 0.01 Then
                            ResultSolid = UnionSolid
                        End If

                    Catch ex As Exception
                        Log.SolidBoolErrorLog()
                    End Try
                End If
            Next
        End If

        Return ResultSolid
    End Function
    ''' <summary>
    ''' Same fold as the list overload, applied to each item's Solid property.
    ''' </summary>
    Public Function GetUnionSolid(Of T As ISolidCptInfo)(ByVal listSolid As List(Of T)) As CptSolid
        If listSolid Is Nothing OrElse listSolid.Count = 0 Then Return Nothing

        Dim FirstItem = listSolid(0)
        Dim ResultSolid As CptSolid = FirstItem.Solid
        If listSolid.Count > 1 Then
            Dim isFirst As Boolean = True
            For Each curSolidInfo As T In listSolid
                Dim curSolid As CptSolid = curSolidInfo.Solid
                If isFirst Then
                    isFirst = False
                    Continue For
                Else

                    Try
                        Dim UnionSolid As CptSolid = PubModule.BoolUtility.GetUnionSolidNotTry(ResultSolid, curSolid)

                        If UnionSolid IsNot Nothing AndAlso UnionSolid.Volume > 0.01 Then
                            ResultSolid = UnionSolid
                        End If

                    Catch ex As Exception
                        Log.SolidBoolErrorLog()
                    End Try
                End If
            Next
        End If

        Return ResultSolid
    End Function

    Public Function GetUnionSolid(ByVal solids() As CptSolid) As CptSolid
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing

        Dim ResultSolid As CptSolid = solids(0)
        If Not solids Is Nothing AndAlso solids.Length > 0 Then
            ' Index 0 seeds the result, so the fold starts at 1; Nothing entries are skipped.
            For i = 1 To solids.Length - 1
                Dim pCurSolid As CptSolid = solids(i)
                If pCurSolid Is Nothing Then Continue For

                Try
                    Dim pUnionSolid As CptSolid = PubModule.BoolUtility.GetUnionSolidNotTry(ResultSolid, pCurSolid)

                    If pUnionSolid IsNot Nothing AndAlso pUnionSolid.Volume > 0.01 Then
                        ResultSolid = pUnionSolid
                    End If
                Catch ex As Exception
                    Log.SolidBoolErrorLog()
                End Try
            Next
        End If

        Return ResultSolid
    End Function
    Public Function GetUnionSolid(ByVal solids As List(Of CXSolidInfo)) As CptSolid
        ' A Nothing or empty list returns Nothing.
        If solids Is Nothing Then Return Nothing

        Dim ResultSolid As CptSolid = Nothing
        If Not solids Is Nothing AndAlso solids.Count > 0 Then

            For Each curSolidObj As CXSolidInfo In solids
                If ResultSolid Is Nothing Then
                    ResultSolid = curSolidObj.solid
                    Exit For
                Else
                    Dim pCurSolid As CptSolid = curSolidObj.solid
                    If pCurSolid Is Nothing Then Continue For

                    Try
                        Dim pUnionSolid As CptSolid = PubModule.BoolUtility.GetUnionSolidNotTry(ResultSolid, pCurSolid)

                        If pUnionSolid IsNot Nothing AndAlso pUnionSolid.Volume > 0.01 Then
                            ResultSolid = pUnionSolid
                        End If
                    Catch ex As Exception
                        Log.SolidBoolErrorLog()
                    End Try
                End If
            Next
        End If

        Return ResultSolid
    End Function
    ''' <summary>
    ''' CurSolid is returned unchanged when otherSolid is Nothing, equals CurSolid, or the union
    ''' fails or has a volume of 0.01 or less.
    ''' </summary>
    Public Function GetUnionSolid(ByVal CurSolid As CptSolid, _
                                  ByVal otherSolid As CptSolid) As CptSolid
        Dim ResultSolid As CptSolid = CurSolid

        If otherSolid Is Nothing Then Return ResultSolid

        If PubModule.BoolUtility.IsSameSolid(CurSolid, otherSolid) Then
            Return ResultSolid
        End If

        Try
            Dim pUnionSolid As CptSolid = PubModule.BoolUtility.GetUnionSolidNotTry(ResultSolid, otherSolid)

            If pUnionSolid IsNot Nothing AndAlso pUnionSolid.Volume > 0.01 Then
                ResultSolid = pUnionSolid
            End If
        Catch ex As Exception
            Log.SolidBoolErrorLog()
        End Try

        Return ResultSolid

    End Function
    ''' <summary>
    ''' Subtracts each solid in list order from the running result. The same-solid test compares
    ''' with the original CurSolid, not the running result. Unlike the unions there is no volume
    ''' threshold: any non-Nothing difference is kept, and a failed step leaves the previous result.
    ''' </summary>
    Public Function GetDifferenceSolid(ByVal CurSolid As CptSolid, _
                                       ByVal colIntersect As List(Of CptSolid)) As CptSolid
        Dim ResultSolid As CptSolid = CurSolid

        If Not colIntersect Is Nothing AndAlso colIntersect.Count > 0 Then
            Dim i As Integer
            For i = 0 To colIntersect.Count - 1
                Dim pCurSolid As CptSolid = colIntersect(i)
                If pCurSolid Is Nothing Then Continue For

                If PubModule.BoolUtility.IsSameSolid(CurSolid, pCurSolid) Then
                    Continue For
                End If

                Try
                    Dim pDifferenceSolid As CptSolid = PubModule.BoolUtility.GetDifferenceSolidNotTry(ResultSolid, pCurSolid)

                    If pDifferenceSolid IsNot Nothing Then
                        ResultSolid = pDifferenceSolid
                    End If
                Catch ex As Exception
                    Log.SolidBoolErrorLog()
                End Try
            Next
        End If

        Return ResultSolid
    End Function

    ''' <param name="CurSolid">被减的实体</param>
    ''' <param name="InterSolid">减去的实体</param>
    Public Function GetDifferenceSolid(ByVal CurSolid As CptSolid, ByVal InterSolid As CptSolid) As CptSolid
        Dim ResultSolid As CptSolid = CurSolid

        If InterSolid Is Nothing Then Return ResultSolid
        If PubModule.BoolUtility.IsSameSolid(CurSolid, InterSolid) Then
            Return ResultSolid
        End If

        Try
            Dim pDifferenceSolid As CptSolid = PubModule.BoolUtility.GetDifferenceSolidNotTry(ResultSolid, InterSolid)

            If pDifferenceSolid IsNot Nothing Then
                ResultSolid = pDifferenceSolid
            End If
        Catch ex As Exception
            Log.SolidBoolErrorLog()
        End Try

        Return ResultSolid
    End Function
End Class
