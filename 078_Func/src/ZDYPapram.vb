''' <summary>
''' Holds an integer Id, an integer IsX, and a single-precision Value.
''' </summary>
Public Structure ZDYPapram

    Public Id As Integer
    Public IsX As Integer
    Public Value As Single

End Structure
