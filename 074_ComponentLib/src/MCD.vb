' RebarChange.MCD: one door, window or opening as 069's door/window conversion (MCDChangleClass) finds it: its label, the
' opening's centre line (on the door/window layers) and the centre line of the wall it sits in. The tree lacks it; written
' from that caller, with the members it uses.
Imports CadLib

Namespace Global.RebarChange
    Public Class MCD
        ''' <summary>The label (门窗洞标注): its text names the type and may carry the size.</summary>
        Public TextObj As TextObjectBlock
        ''' <summary>The opening's centre line; its Tag holds what the line came from.</summary>
        Public MCDCenterLine As LineType
        ''' <summary>The host wall's centre line; its Tag is the wall's ElementId.</summary>
        Public WallCenterLine As LineType
    End Class
End Namespace
