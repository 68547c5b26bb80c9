' Normalizes a curve's direction by measuring the angle of its start-to-end vector from the +X
' axis, returning it reversed when that angle falls in the middle band and unchanged otherwise.
Imports CXSolidClass
Imports CadLib

Public Class DetailLineParse
    Public Shared Function GetLeftCurve(ByVal curve As CxCurve) As CxCurve
        Dim jsx As New CxXYZ(1, 0, 0)
        Dim dqx As CxXYZ = curve.Endxyz - curve.Starxyz
        Dim dx As Double = jsx.GetTowVectorAngle(dqx)
        If dqx.Y < 0 Then
            dx = 6.283185307179586 - dx
        End If
        If dx >= 0 AndAlso dx < 2.356194490192345 Then
            Return curve
        ElseIf dx >= 2.356194490192345 AndAlso dx < 5.497787143782138 Then
            Return curve.Reversed
        ElseIf dx > 5.497787143782138 Then
            Return curve
        Else
            Return curve
        End If
    End Function


End Class
