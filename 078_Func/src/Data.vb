''' <summary>
''' Carries an index, a line's two UserPoint ends, and separate Left and Right flags.
''' </summary>
Public Structure Data

    Public Index As Integer
    Public LinePs1 As UserPoint
    Public LinePs2 As UserPoint
    Public Left As Boolean
    Public Right As Boolean

End Structure
