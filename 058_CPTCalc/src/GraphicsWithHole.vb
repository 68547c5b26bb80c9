' Net area is the outer block's area minus each hole's area, e.g. 100 - 10 - 5 = 85.
Imports CadLib
Namespace Global.CptLib

Public Class GraphicsWithHole
    Public areaObj As GraphicsBlock
    Public holeObjs() As GraphicsBlock
    ''' <summary>
    ''' Grows the array by one slot per call and stores the new hole in the last slot.
    ''' </summary>
    Public Sub AddHole(ByVal hole As GraphicsBlock)
        If holeObjs Is Nothing Then
            ReDim holeObjs(0)
        Else
            ReDim Preserve holeObjs(holeObjs.Length)
        End If
        holeObjs(holeObjs.Length - 1) = hole
    End Sub

    Public Function CalcArea() As Double
        Dim a As Double = areaObj.CalcArea
        If holeObjs Is Nothing Then
            Return a
        ElseIf holeObjs.Length = 0 Then
            Return a
        End If
        For Each hole In holeObjs
            a -= hole.CalcArea
        Next
        Return a
    End Function
End Class
End Namespace
