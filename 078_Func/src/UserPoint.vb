' Wraps a CadLib point with an index and the integers fid and fno.
Imports CadLib

Public Structure UserPoint

    Public Index As Integer
    Public Pt As PointDouble
    Public fid As Integer
    Public fno As Integer

End Structure
