''' <summary>
''' Converts angles between degrees and radians by scaling with Math.PI over 180, so 180 maps to
''' Math.PI.
''' </summary>
Public Module DoubleExtensions


    Public Function ToRad(x As Double) As Double
        Return x / 180 * Math.PI
    End Function

    Public Function ToDeg(x As Double) As Double
        Return x * 180 / Math.PI
    End Function

End Module
