Imports CadLib
' Written from its caller: the part of StairClass (stairs in the 3D view) that CPTView calls and the first commit's
' file of the class does not hold.
Partial Public Class StairClass

    ''' <summary>
    ''' A stair fills its outline through the storey it stands in: from the floor's bottom up one floor height.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        If TypeOf obj Is UnionBlock Then
            If CType(obj, UnionBlock).data.Count = 0 Then Exit Sub
            AddCustomOnY(CType(obj, UnionBlock), floorHeight + curfloorHeight, floorHeight)
        ElseIf TypeOf obj Is PolyLineBlock Then
            AddPolyLine3D(CType(obj, PolyLineBlock), floorHeight + curfloorHeight, floorHeight)
        End If
    End Sub
End Class
