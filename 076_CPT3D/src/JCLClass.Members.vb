Imports CadLib
Imports Func
' Written from its caller: the part of JCLClass (foundation beams in the 3D view) that AddData calls and the first
' commit's file of the class does not hold.
Partial Public Class JCLClass

    ''' <summary>
    ''' The beam's top at its start and at its end (a foundation beam's top is one level, so both are the same) and
    ''' its two end points.
    ''' </summary>
    Public Sub GetBG(ByVal fno As Integer, ByVal fid As Integer, _
    ByRef Height1 As Double, ByRef Height2 As Double, _
    ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        obj.GetBegEndPoint(Ps1, Ps2)
        Dim up, down As Integer
        MemoryProperDataClass.GetJCLUDHeight(CadObj, fno, fid, up, down)
        Height1 = up
        Height2 = up
    End Sub
End Class
