' Groups HandComputation_Single entries in SingleCPT and exposes summary values taken from them.
' Speciality, TypeName and CptName are computed on read and cached once they are non-empty. ID and
' FloorNumber are read from the first item on every call. AddSingleCPT skips entries whose HashID
' is already present, but adding straight to the public SingleCPT list bypasses that check.
Namespace Model
Public Class NodeHandCalculaModel
    Private _cptName As String = ""
    Private _speciality As String = ""
    Private _typeName As String = ""
    Public Property SingleCPT As New List(Of HandComputation_Single)
    Public ReadOnly Property Speciality As String
        Get
            ' Distinct keeps first-seen order, so this yields the first item's speciality. Once
            ' non-empty it is cached and later additions don't change it; while it is empty it is
            ' recomputed on each read.
            If String.IsNullOrEmpty(_speciality) AndAlso SingleCPT.Count > 0 Then
                _speciality = SingleCPT.Select(Function(x) x.Speciality).Distinct()(0)
            End If
            Return _speciality
        End Get
    End Property
    Public ReadOnly Property TypeName As String
        Get
            If String.IsNullOrEmpty(_typeName) AndAlso SingleCPT.Count > 0 Then
                _typeName = SingleCPT.Select(Function(x) x.TypeName).Distinct()(0)
            End If
            Return _typeName
        End Get
    End Property
    ' ID, CptName and FloorNumber are read by the callers (grouping of manual entries) and the first commit lacks
    ' them; written in the manner of Speciality and TypeName: the first item's value.
    Public ReadOnly Property ID As Integer
        Get
            ' An empty list gives 0 instead of throwing.
            If SingleCPT.Count = 0 Then Return 0
            Return SingleCPT(0).Id
        End Get
    End Property
    Public ReadOnly Property CptName As String
        Get
            ' Same caching as Speciality. An empty list gives "".
            If String.IsNullOrEmpty(_cptName) AndAlso SingleCPT.Count > 0 Then
                _cptName = SingleCPT(0).CptName
            End If
            Return _cptName
        End Get
    End Property
    Public ReadOnly Property FloorNumber As Integer
        Get
            If SingleCPT.Count = 0 Then Return 0
            Return SingleCPT(0).FloorNumber
        End Get
    End Property
    Friend Sub AddSingleCPT(m As HandComputation_Single)
        ' Duplicates are judged by HashID alone. Example: two entries that both keep the default
        ' HashID 0 are treated as the same, so the second is dropped.
        If Not SingleCPT.Any(Function(x) x.HashID = m.HashID) Then
            SingleCPT.Add(m)
        End If
    End Sub
End Class
End Namespace
