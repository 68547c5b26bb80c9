' Members that the Revit add-in's parts call on GraphicsMathLib.LayerObjectClass (003, 015, 027, 058, 069) and
' Func.LayerObjectClass lacks, written from those callers. They work on the drawing data in memory
' (GraphicsBlockDataClass, CloseClassNew) where Func's forms draw onto a layer of a CadCore.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' Puts a closed ring of points (last point = first) in order from its left-most point: the smallest X,
        ''' and among points less than 1 apart in X the larger Y. The ring keeps its direction and is closed
        ''' again on the new first point.
        ''' </summary>
        Public Shared Sub TransOrderPs(ByRef ps() As PointDouble)
            If ps Is Nothing OrElse ps.Length < 2 Then Exit Sub
            Dim n As Integer = ps.Length - 1
            Dim baseIndex As Integer = 0
            For i As Integer = 1 To n - 1
                If Math.Abs(ps(baseIndex).X - ps(i).X) < 1 Then
                    If ps(baseIndex).Y < ps(i).Y Then baseIndex = i
                ElseIf ps(baseIndex).X > ps(i).X Then
                    baseIndex = i
                End If
            Next
            Dim newPs(n) As PointDouble
            For i As Integer = 0 To n - 1
                newPs(i) = ps((baseIndex + i) Mod n)
            Next
            newPs(n) = newPs(0)
            ps = newPs
        End Sub

        ''' <summary>
        ''' 由线和弧构建最大面域: the largest area that the lines and arcs close, as a union of its segments;
        ''' Nothing when they close none.
        ''' </summary>
        Public Shared Function ConstructMaxAreaGraphy(ByVal LineObj() As PolyLineBlock, ByVal ArcObj() As ArcBlock) As GraphicsBlock
            Dim data As New GraphicsBlockDataClass
            data.DrawObj(LineObj)
            data.DrawObj(ArcObj)
            Dim closeObj As New CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing, rePs() As Collection = Nothing
            closeObj.GetMaxCloseArea(ps, rePs)
            If ps Is Nothing Then Return Nothing
            Dim union As UnionBlock = Nothing
            closeObj.UnionPsToUnion(ps(0), union)
            Return union
        End Function

        ''' <summary>
        ''' The largest area that the block's lines and arcs close, moved out by length (inFlag False) or in
        ''' (inFlag True), as a union; reGraphy is Nothing when the block closes no area.
        ''' </summary>
        Public Overloads Shared Sub GetExtenGraphy(ByVal graphy As GraphicsBlock, ByVal length As Double, ByRef reGraphy As GraphicsBlock, ByVal inFlag As Boolean)
            Dim data As New GraphicsBlockDataClass
            data.DrawObj(graphy, 0)
            Dim closeObj As New CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing, rePs() As Collection = Nothing
            closeObj.GetMaxCloseArea(ps, rePs)
            reGraphy = Nothing
            If ps Is Nothing Then Exit Sub
            Dim outline As Collection = ps(0)
            If length <> 0 Then closeObj.TransformIntOutClose(ps(0), rePs(0), outline, inFlag, length)
            Dim union As UnionBlock = Nothing
            closeObj.UnionPsToUnion(outline, union)
            reGraphy = union
        End Sub
    End Class
End Namespace
