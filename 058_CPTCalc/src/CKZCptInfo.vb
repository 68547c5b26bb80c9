' Extends the column record with two solid lists and their summed volumes. The base constructor
' runs first, then both lists are created empty, and the volumes are summed only when both lists
' hold at least one solid.
Imports BIMBaseCS.Data

Public Class CKZCptInfo
    Inherits ZJCptInfo

    Public HBSolid As List(Of CptSolid)
    Public HBVol As Double
    Public ZSSolid As List(Of CptSolid)
    Public ZSVol As Double
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ZSSolid = New List(Of CptSolid)
        HBSolid = New List(Of CptSolid)
        If ZSSolid.Count <> 0 AndAlso HBSolid.Count <> 0 Then
            For Each solid1 As CptSolid In ZSSolid
                ZSVol += solid1.Volume
            Next
            For Each solid1 As CptSolid In HBSolid
                HBVol += solid1.Volume
            Next
        Else

        End If
    End Sub
End Class
