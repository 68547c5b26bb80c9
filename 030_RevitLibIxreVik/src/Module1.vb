''' <summary>
''' Settings the library's callers share.
''' </summary>
Public Module Module1
    ''' <summary>
    ''' Tolerance for lengths (feet) and angles (radians) compared as equal; the same value as 056's
    ''' GeometryMath.Precision.
    ''' </summary>
    Public Precision As Double = 0.0001
End Module
