''' <summary>
''' Converts angles between degrees and radians.
''' </summary>
Public Module DoubleExtensions
    ' 将角度转为弧度
    Public Function ToRad(x As Double) As Double
        ' For example, 90 / 180 * π gives π/2.
        Return x / 180 * Math.PI
    End Function

    ' 将弧度转为角度
    Public Function ToDeg(x As Double) As Double
        Return x * 180 / Math.PI
    End Function
End Module
