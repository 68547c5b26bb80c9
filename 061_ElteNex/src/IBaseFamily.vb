''' <summary>
''' What every installation component family that the calculation builds (BasicsFamily and the families derived
''' from it) is. Absent from the first commit; BasicsFamily implements it and implements no member through it.
''' </summary>
Friend Interface IBaseFamily
End Interface
