''' <summary>
''' One component group's floor range, with its count and area.
''' </summary>
Public Structure MCDtable
    Dim id As Integer
    Dim gj_name As String
    Dim descript As String
    Dim floorfrom As Integer
    Dim floorto As Integer
    Dim num As Integer
    Dim result As Double
End Structure
