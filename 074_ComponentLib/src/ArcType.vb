' RebarChange.ArcType: one arc of a drawing as 069's door/window conversion holds it (ChangleMCDForm's arc walls,
' MCDLogicServe's door swings): its centre, radius, start and end angle and what the caller hangs on it. The tree lacks
' it; written from those callers, with the members they use (a structure, like RebarChange.LineType).
Imports CadLib

Namespace Global.RebarChange
    Public Structure ArcType
        Public OriginPt As PointDouble
        Public Radius As Double
        ''' <summary>The start and end angle, in degrees as CadLib.ArcBlock gives them.</summary>
        Public StartAngle As Double
        Public EndAngle As Double
        ''' <summary>What the caller keeps with the arc (the wall's ElementId ...).</summary>
        Public Tag As Object
    End Structure
End Namespace
