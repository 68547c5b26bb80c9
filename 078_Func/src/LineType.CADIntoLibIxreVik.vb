' RebarChange.LineType: one straight line of a drawing as the conversions (069 axis, door/window and Revit-to-drawing
' helpers) hold it: its two end points, its angle and what the caller hangs on it. The tree lacks it; written from
' those callers, with the members they use. A structure: the door/window recognition (069 MCDLogicServe, MCDChangleClass) fills
' one declared without New, and reads the Tag of the one a search gives back as Nothing when it finds none.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Structure LineType
        Public Pt1 As PointDouble
        Public Pt2 As PointDouble
        ''' <summary>The line's angle (as ComponentMath.GetLineAngle gives it).</summary>
        Public Angle As Double
        ''' <summary>What the caller keeps with the line (an axis's data, a text ...).</summary>
        Public Tag As Object
    End Structure
End Namespace
