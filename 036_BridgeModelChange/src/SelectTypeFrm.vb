''' <summary>
''' The type-choice window whose constant MarkerLineModelFrm reads; the window itself is not in the tree and nothing
''' shows it, so only what the callers name is written here: FT_MM, millimetres per foot (Revit's internal length).
''' </summary>
Public Class SelectTypeFrm
    Public Const FT_MM As Double = 304.8
End Class
