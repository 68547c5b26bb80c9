''' <summary>
''' Converts lengths between feet and millimetres using 304.8 millimetres per foot, and converts
''' radians to degrees, all through shared functions.
''' </summary>
Public Class Unit
    Public Const UnitConst As Double = 304.8
    Public Const METERS As Double = 0.3048
    Public Const MILLIMETERS As Double = 304.8
    Public Const PRECISION As Double = 0.00001

    ''' <summary>
    ''' 将单位的英尺转换为毫米
    ''' </summary>
    Public Shared Function CovertToMilliMeters(value As Double) As Double
        ' Example: 2 feet gives 2 × 304.8 = 609.6 millimetres.
        Return value * UnitConst
    End Function

    ''' <summary>
    ''' 将单位的毫米转换为英尺
    ''' </summary>
    Public Shared Function CovertToYC(value As Double) As Double
        ' Example: 609.6 millimetres gives 609.6 / 304.8 = 2 feet.
        Return value / UnitConst
    End Function

    ''' <summary>
    ''' 将弧度转换为角度(默认是弧度)
    ''' </summary>
    Public Shared Function CovertToJD(value As Double) As Double
        ' Example: π radians gives π × 180 / π = 180 degrees.
        Return value * 180 / Math.PI
    End Function
End Class
