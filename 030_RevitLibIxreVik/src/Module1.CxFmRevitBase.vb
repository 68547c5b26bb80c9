' The member of Module1 that 066 CxFmRevitBase reads.
Partial Public Module Module1
    ''' <summary>
    ''' The shortest length (feet) the program draws or tells apart, 0.00263 ft = 0.8 mm; the same value as 056's
    ''' GeometryMath.Precision2.
    ''' </summary>
    Public Precision2 As Double = 0.00263
End Module
