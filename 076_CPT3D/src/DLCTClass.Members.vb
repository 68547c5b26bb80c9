Imports CadLib
Imports Func
' Written from its callers: the part of DLCTClass (isolated footings in the 3D view) that CPTView calls and the
' first commit's file of the class does not hold.
Partial Public Class DLCTClass

    ''' <summary>
    ''' A cone-shaped footing from the faces of this class: the base step on the drawn outline (lineobj, corners 0
    ''' to 3 and the first again), size(4) high; the sloped middle, size(5) high, up to the top step; the top step,
    ''' size(6) high, on the top outline ps, which is the base outline drawn in about the footing's point to
    ''' size(2) by size(3) of size(0) by size(1) in the footing's own directions. The top lies at the height GetBG
    ''' gives.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New GraphyRec
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If Not TypeOf obj Is PolyLineBlock Then Exit Sub
        Dim lineobj As PolyLineBlock = CType(obj, PolyLineBlock)
        If lineobj.ps.Length < 5 Then Exit Sub
        Dim size As Integer() = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), size)
        If size Is Nothing OrElse size.Length < 7 OrElse size(0) = 0 OrElse size(1) = 0 Then Exit Sub
        GetBG(fno, fid, height, height1, pt0, pt1)

        Dim x, y, angle As Double
        GetDLCTinfo(fno, fid, x, y, angle)
        Dim centre As New PointDouble(x, y)
        Dim ps(3) As PointDouble
        For i As Integer = 0 To 3
            Dim p As PointDouble = lineobj.ps(i)
            ComponentMath.RotatePoint(p, -angle, centre)
            p.X = centre.X + (p.X - centre.X) * size(2) / size(0)
            p.Y = centre.Y + (p.Y - centre.Y) * size(3) / size(1)
            ComponentMath.RotatePoint(p, angle, centre)
            ps(i) = p
        Next

        AddDiMianZhuiXing(lineobj, size, ps)
        AddXiaZuoMianZhuiXing(lineobj, size, ps)
        AddXiaHouMianZhuiXing(lineobj, size, ps)
        AddXiaLeftMianZhuiXing(lineobj, size, ps)
        AddXiaQianMianZhuiXing(lineobj, size, ps)
        AddZhongYouMianZhuiXing(lineobj, size, ps)
        AddZhongHouMianZhuiXing(lineobj, size, ps)
        AddZhongLeftMianZhuiXing(lineobj, size, ps)
        AddZhongQianMianZhuiXing(lineobj, size, ps)
        AddShangYouMianZhuiXing(lineobj, size, ps)
        AddShangHouMianZhuiXing(lineobj, size, ps)
        AddShangLeftMianZhuiXing(lineobj, size, ps)
        AddShangQianMianZhuiXing(lineobj, size, ps)
        AddZheMianZhuiXing(lineobj, size, ps)
    End Sub
End Class
