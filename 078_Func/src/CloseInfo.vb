' Groups a GraphicsBlock with two integers, fno and fid, into one value.
Imports CadLib

Public Structure CloseInfo

    Public Obj As GraphicsBlock
    Public fno As Integer
    Public fid As Integer

End Structure
