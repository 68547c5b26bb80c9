' What 069 CADIntoLibIxreVik's expansion-joint preview (ExpansionJointPreviewFrm) calls on RebarChange.CADCommGraphyClass and the
' tree lacks; written from that caller.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>
        ''' The tree without the straight lines that lie on another line of it (DeleteOverLine: the longer stays); the other
        ''' objects keep their ids.
        ''' </summary>
        Public Shared Function DeleteLineByOver(ByVal quad As Global.GraphicsMathLib.QuadTreeClass) As Global.GraphicsMathLib.QuadTreeClass
            Dim all As Dictionary(Of Integer, GraphicsBlock) = quad.GetAllGraphy()
            Dim kept As List(Of GraphicsBlock) = all.Values.ToList()
            DeleteOverLine(kept)
            For Each kv As KeyValuePair(Of Integer, GraphicsBlock) In all
                If Not kept.Contains(kv.Value) Then quad.DeleteObj(kv.Key)
            Next
            Return quad
        End Function
    End Class
End Namespace
