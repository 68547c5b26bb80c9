' OtherClass, which 056 and 015 call without a namespace and the tree lacks: written from its callers (the level
' naming after a new storey and the slab thickness read from a floor type); only the members they call.
Partial Public Class OtherClass
    ''' <summary>The number that the name ends with ("标高 3" gives 3); 0 when it ends with no digit.</summary>
    Public Shared Function GetEndNum(ByVal name As String) As Integer
        If name Is Nothing Then Return 0
        Dim i As Integer = name.Length
        While i > 0 AndAlso Char.IsDigit(name(i - 1))
            i -= 1
        End While
        If i = name.Length Then Return 0
        Dim n As Integer
        If Integer.TryParse(name.Substring(i), n) Then Return n
        Return 0
    End Function

    ''' <summary>Takes the digits off the end of the name ("标高 3" becomes "标高 ").</summary>
    Public Shared Sub ReMoveEndNum(ByRef name As String)
        If name Is Nothing Then Exit Sub
        name = name.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c)
    End Sub

    ''' <summary>A length in feet with the rounding noise of the unit conversion taken off (to 0.001 mm).</summary>
    Public Shared Function ReviseDouble(ByVal value As Double) As Double
        Return Math.Round(value * 304.8, 3) / 304.8
    End Function
End Class
