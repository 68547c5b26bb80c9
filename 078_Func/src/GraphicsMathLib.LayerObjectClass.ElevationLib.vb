' Members that 044 ElevationLib (and 027, 058, 061, 069, which call the same) call on GraphicsMathLib.LayerObjectClass
' and Func.LayerObjectClass lacks, written from those callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        ''' <summary>合并对象: UionObjToUnion without a drawing (Func's form takes one and draws nothing on it).</summary>
        Public Overloads Shared Sub UionObjToUnion(ByVal Obj As GraphicsBlock, ByRef reObj As GraphicsBlock)
            Global.Func.LayerObjectClass.UionObjToUnion(Nothing, Obj, reObj)
        End Sub

        ''' <summary>
        ''' The union's members in chain order: from the first member on through the end point it shares with the
        ''' second, each next member the one that touches the chain's free end. The walk stops when every member is
        ''' in or none touches. An empty union leaves OrderUnion as it is.
        ''' </summary>
        Public Shared Sub UnionTransOrderUnion(ByVal Union As UnionBlock, ByRef OrderUnion As UnionBlock)
            If Union Is Nothing OrElse Union.data.Count = 0 Then Return
            Dim beginPt, endPt As PointDouble
            Dim jointPt As PointDouble
            CType(Union.data(1), GraphicsBlock).GetBegEndPoint(beginPt, endPt)
            jointPt = endPt
            If Union.data.Count > 1 Then
                Dim secondBegin, secondEnd As PointDouble
                CType(Union.data(2), GraphicsBlock).GetBegEndPoint(secondBegin, secondEnd)
                If ComponentMath.IsSamePoint(beginPt, secondBegin) OrElse ComponentMath.IsSamePoint(beginPt, secondEnd) Then jointPt = beginPt
            End If
            Dim ordered As New UnionBlock
            ordered.data.Add(Union.data(1))
            Dim used As New HashSet(Of Integer) From {1}
            Do While ordered.data.Count < Union.data.Count
                Dim found As Boolean = False
                For j As Integer = 1 To Union.data.Count
                    If used.Contains(j) Then Continue For
                    Dim piece As GraphicsBlock = CType(Union.data(j), GraphicsBlock)
                    piece.GetBegEndPoint(beginPt, endPt)
                    If ComponentMath.IsSamePoint(beginPt, jointPt) Then
                        jointPt = endPt
                    ElseIf ComponentMath.IsSamePoint(endPt, jointPt) Then
                        jointPt = beginPt
                    Else
                        Continue For
                    End If
                    ordered.data.Add(piece)
                    used.Add(j)
                    found = True
                    Exit For
                Next
                If Not found Then Exit Do
            Loop
            ordered.DblMbr = Union.DblMbr
            OrderUnion = ordered
        End Sub
    End Class
End Namespace
