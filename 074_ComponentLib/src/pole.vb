' A column (or pier, or pad footing) that the column recognition (PoleChangeClass) finds in a drawing, as 069
' CADIntoLibIxreVik's column conversion (ComPoleClass, ComPoleChangeClass) reads it; the tree lacks it (074's
' ComponentLib.pole is the drawing-canvas version's record, with a ComText label and no outline).
Imports CadLib

Namespace Global.RebarChange
    Public Class pole
        ''' <summary>The name label of the column; Nothing when the drawing gives none.</summary>
        Public zBzStr As TextObjectBlock
        ''' <summary>The closed outline of the column (a union of its segments).</summary>
        Public graphyObj As GraphicsBlock
        ''' <summary>The size that the label writes (as in "KZ1 400x600": widh 400, height 600); 0 when it writes none.</summary>
        Public widh As Double
        Public height As Double
    End Class
End Namespace
