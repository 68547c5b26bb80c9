''' <summary>
''' What the 3D view (Cad3DLib.Core3D) needs to know of the 2D drawing: the folder of its 3D cache and the objects
''' changed in 2D, whose cached 3D shapes are stale. Keys are the 2D fid as text, the way Core3D.IsCache looks
''' them up (a 3D fid is the 2D fid * 1000 + floor). Written for CadCore.proc3D, which the tree names but lacks.
''' </summary>
Public Class Info3D
    Public projPath As String = ""
    Public editFids As New Collection
    '上次保存以来修改的图形
    Private pendingFids As New List(Of String)

    Public Sub AddEditFid(ByVal fid As Integer)
        Dim key As String = CStr(fid)
        If editFids.Contains(key) Then Exit Sub
        editFids.Add(key, key)
        pendingFids.Add(key)
    End Sub

    ''' <summary>
    ''' The 2D changes are kept: their objects stay marked as changed.
    ''' </summary>
    Public Sub Save()
        pendingFids.Clear()
    End Sub

    ''' <summary>
    ''' The 2D changes since the last save are dropped, so the objects changed since then match their cached 3D
    ''' shapes again.
    ''' </summary>
    Public Sub Cancel()
        For Each key As String In pendingFids
            editFids.Remove(key)
        Next
        pendingFids.Clear()
    End Sub
End Class
