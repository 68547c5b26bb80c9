' Pairs an outer block with hole blocks and computes net area as the outer area minus each hole's
' area.
Imports CadLib

Public Class GraphicsWithHole
    Public areaObj As GraphicsBlock
    Public holeObjs As GraphicsBlock()

    Public Sub AddHole(ByVal hole As GraphicsBlock)
        If holeObjs Is Nothing Then
            ReDim holeObjs(0 To 0)
        Else
            ' Grows the array by one and keeps existing entries: length 2 becomes 3, and the new
            ' hole goes at index 2.
            ReDim Preserve holeObjs(0 To holeObjs.Length)
        End If
        holeObjs(holeObjs.Length - 1) = hole
    End Sub

    Public Function CalcArea() As Double
        Dim r As Double = areaObj.CalcArea
        ' With no holes the result is areaObj's area unchanged.
        If Not holeObjs Is Nothing Then
            If holeObjs.Length > 0 Then
                For Each hole As GraphicsBlock In holeObjs
                    r = r - hole.CalcArea
                Next
            End If
        End If
        Return r
    End Function
End Class
