' The grouping of drawing pieces that 069's PublicMethod.UnionGraphicsGroup (openings of walls) calls and the tree
' lacks, written from that call.
Imports CadLib

Public Class UnionGropClass
    ''' <summary>
    ''' Sorts the pieces into groups of pieces that touch one another, directly or through others of the group (their
    ''' boxes meet, within 1): the pieces of one opening's symbol. The groups are numbered from 0 in the order of their
    ''' first piece and keep the pieces in the order given.
    ''' </summary>
    Public Shared Sub FilterGropy(ByVal objs As List(Of GraphicsBlock), ByRef dic As Dictionary(Of Integer, List(Of GraphicsBlock)))
        dic = New Dictionary(Of Integer, List(Of GraphicsBlock))
        If objs Is Nothing Then Exit Sub
        Dim parent(objs.Count - 1) As Integer
        For i As Integer = 0 To objs.Count - 1
            parent(i) = i
        Next
        For i As Integer = 0 To objs.Count - 1
            For j As Integer = i + 1 To objs.Count - 1
                If BoxesMeet(objs(i).DblMbr, objs(j).DblMbr) Then
                    Dim a As Integer = Root(parent, i), b As Integer = Root(parent, j)
                    If a <> b Then parent(Math.Max(a, b)) = Math.Min(a, b)
                End If
            Next
        Next
        Dim keyOf As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To objs.Count - 1
            Dim r As Integer = Root(parent, i)
            If Not keyOf.ContainsKey(r) Then
                keyOf(r) = keyOf.Count
                dic(keyOf(r)) = New List(Of GraphicsBlock)
            End If
            dic(keyOf(r)).Add(objs(i))
        Next
    End Sub

    Private Shared Function Root(ByVal parent() As Integer, ByVal i As Integer) As Integer
        Do While parent(i) <> i
            i = parent(i)
        Loop
        Return i
    End Function

    Private Shared Function BoxesMeet(ByVal a As MBRDoubleVar, ByVal b As MBRDoubleVar) As Boolean
        Const tol As Double = 1
        Return a.XMin <= b.XMax + tol AndAlso b.XMin <= a.XMax + tol AndAlso a.YMin <= b.YMax + tol AndAlso b.YMin <= a.YMax + tol
    End Function
End Class
