''' <summary>
''' Factors that convert feet to meters or millimeters, plus two small tolerances.
''' </summary>
Public Class UnitConst
    Friend Const METERS As Double = 0.3048 '1 ft
    Friend Const MILLIMETERS As Double = 304.8 '1 ft
    Friend Const PRECISION As Double = 0.00001
    ''' <summary>
    ''' 0.00263 ft × 304.8 ≈ 0.80 mm.
    ''' </summary>
    Friend Const MINLENGTH As Double = 0.00263 '0.8 mm
End Class
