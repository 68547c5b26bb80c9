''' <summary>
''' Pairs an index and a double with the two UserPoint ends of a line.
''' </summary>
Public Structure Angle

    Public Index As Integer
    Public d As Double
    Public LinePs1 As UserPoint
    Public LinePs2 As UserPoint

End Structure
