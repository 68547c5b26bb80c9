''' <summary>
''' Orders rows ascending by component class, then trimmed name, then id. Returns 0 only when all
''' three match.
''' </summary>
Public Class FBDetailResultOrder
    Implements IComparer
    ''' <summary>
    ''' Suits sorts that take a non-generic IComparer, such as ArrayList.Sort; the casts below fail
    ''' if either argument is not a DataResluts.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim o1 As DataResluts = CType(x, DataResluts)
        Dim o2 As DataResluts = CType(y, DataResluts)
        If o1.cptclass <> o2.cptclass Then
            If o1.cptclass < o2.cptclass Then
                Return -1
            Else
                Return 1
            End If
        Else
            ' Trim drops outer spaces first, so "Beam " and "Beam" tie here and fall through to
            ' the id test; the < comparison follows the Option Compare setting.
            If Trim(o1.Gj_name) <> Trim(o2.Gj_name) Then
                If Trim(o1.Gj_name) < Trim(o2.Gj_name) Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                If o1.fid <> o2.fid Then
                    If o1.fid < o2.fid Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
            End If
        End If
        Return 0

    End Function
End Class
