Imports CadLib
Imports Func
' Written from its caller: the part of GriderClass (beams in the 3D view) that AddData calls and the first commit's
' file of the class does not hold.
Partial Public Class GriderClass

    ''' <summary>
    ''' The beam's top at its start (upHeight1) and at its end (upHeight2), relative to the floor, read at each end
    ''' point (a sloped beam has two), and the two end points.
    ''' </summary>
    Private Sub GetGirderInfo(ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight1 As Double, ByRef upHeight2 As Double, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        obj.GetBegEndPoint(pt1, pt2)
        Dim up, down As Integer
        MemoryProperDataClass.GetGirderUDHeight(CadObj, fno, fid, curfloorHeight, pt1, up, down)
        upHeight1 = up
        MemoryProperDataClass.GetGirderUDHeight(CadObj, fno, fid, curfloorHeight, pt2, up, down)
        upHeight2 = up
    End Sub
End Class
