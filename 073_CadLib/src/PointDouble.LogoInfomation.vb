' The member of PointDouble that 068 LogoInfomation uses: a tag the caller puts on a point (there, the id of the
' Revit element the point stands for).
Partial Public Structure PointDouble
    Public flag As Integer
End Structure
