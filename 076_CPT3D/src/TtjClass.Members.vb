Imports CadLib
Imports Func
' Written from its caller: the part of TTJClass (strip footings in the 3D view) that AddData calls and the first
' commit's file of the class does not hold.
Partial Public Class TTJClass

    ''' <summary>
    ''' The footing's top (the foundation top, one level along the strip, so both heights are the same) and the two
    ''' ends of its line.
    ''' </summary>
    Public Sub GetBG(ByVal fno As Integer, ByVal fid As Integer, _
    ByRef Height1 As Double, ByRef Height2 As Double, _
    ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Exit Sub
        obj.GetBegEndPoint(Ps1, Ps2)
        Height1 = MemoryProperDataClass.GetJCCPTUpHeight(CadObj, fno, fid)
        Height2 = Height1
    End Sub
End Class
