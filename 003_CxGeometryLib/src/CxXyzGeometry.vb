' Small vector and point-array helpers built on CxXYZ. They cover reversing a point array,
' measuring the counter-clockwise angle between two vectors in the XY plane, and a folded cosine
' between two vectors.
Imports CXSolidClass
Public Class CxXyzGeometry

    ''' <summary>
    ''' 点数组的翻转
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    Public Shared Function ReverseXyzArr(ByVal arr As CxXYZ()) As CxXYZ()
        ' Null or empty input returns Nothing. Otherwise a new array is filled and the input array
        ' is left in its order.
        If arr Is Nothing OrElse arr.Length = 0 Then Return Nothing
        Dim arrnew(arr.Length - 1) As CxXYZ
        For i = 0 To arr.Length - 1
            arrnew(arr.Length - 1 - i) = arr(i)
        Next
        Return arrnew
    End Function


    ''' <summary>
    ''' 获得二个方向的夹角
    ''' </summary>
    ''' <param name="V1"></param>
    ''' <param name="V2"></param>
    ''' <returns></returns>
    Public Shared Function GetAngleCounterClockWise(ByVal V1 As CxXYZ, ByVal V2 As CxXYZ) As Double
        Dim V1ang As Double = CxXYZ.BasisX.GetTowVectorAngle(V1)
        ' GetTowVectorAngle is treated as 0 to 180 degrees; a negative Y turns it into a full
        ' 0–360 heading. Example: V1 (0,1) is 90 and V2 (1,-1) is 315, so the result is 225.
        If V1.Y < 0 Then
            V1ang = 360 - V1ang
        End If
        Dim V2ang As Double = CxXYZ.BasisX.GetTowVectorAngle(V2)
        If V2.Y < 0 Then
            V2ang = 360 - V2ang
        End If
        Dim ang = V2ang - V1ang
        If ang < 0 Then ang = 360 + ang
        ang = Math.Round(ang, 3)
        ' After rounding to 3 decimals, a value equal to 360 is reported as 0, so the range is 0
        ' up to but not including 360.
        If BaseCalculation.BoolEqualDouble(ang, 360) Then
            ang = 0
        End If
        Return ang
    End Function


    '求出二个不同曲率向量余弦值
    Public Shared Function GetTowVectorCosValue(ByVal vector1 As CxXYZ, ByVal vector2 As CxXYZ) As Double
        If vector1 Is Nothing OrElse vector2 Is Nothing Then Return 1
        Dim ang = vector1.GetTowVectorAngle(vector2)
        ' Null vectors, an exact right angle, and a cosine below 0.001 all return 1. Obtuse angles
        ' are folded first, so 120 degrees gives the same 0.5 as 60 degrees.
        If BaseCalculation.BoolEqualDouble(ang, 90) Then
            Return 1
        End If
        If ang > 90 Then ang = 180 - ang
        Dim radian As Double = ang * Math.PI / 180
        Dim cosvalue As Double = Math.Cos(radian)
        If cosvalue < 0.001 Then
            cosvalue = 1
        End If
        Return cosvalue
    End Function


End Class
