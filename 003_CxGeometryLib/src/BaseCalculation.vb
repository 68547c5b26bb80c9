' Written from its callers (003's geometry classes, 019 RebarFunc): the library's number helpers, which the tree
' lacks. Angles are in degrees unless a name says radian.
Imports CXSolidClass

''' <summary>基础计算：双精度比较与角度、弧度换算</summary>
Public Class BaseCalculation
    ''' <summary>
    ''' Two values closer than this count as equal. The callers compare angles in degrees (rounded to
    ''' three places) and coordinates in millimetres, so a thousandth is below any difference they mean.
    ''' </summary>
    Public Const Tolerance As Double = 0.001

    ''' <summary>两个双精度数在容差内相等</summary>
    Public Shared Function BoolEqualDouble(ByVal value1 As Double, ByVal value2 As Double) As Boolean
        Return Math.Abs(value1 - value2) < Tolerance
    End Function

    ''' <summary>角度转弧度</summary>
    Public Shared Function ConverAngleToRadian(ByVal angle As Double) As Double
        Return CxMath.AngleToRadian(angle)
    End Function

    ''' <summary>弧度转角度</summary>
    Public Shared Function ConverRadianToAngle(ByVal radian As Double) As Double
        Return CxMath.RadianToAngle(radian)
    End Function
End Class
