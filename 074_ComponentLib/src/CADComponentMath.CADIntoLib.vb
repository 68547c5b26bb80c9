' What 069 CADIntoLibIxreVik's lane conversion (LaneChange) and check list (InspectForm) call on CADComponentMath and the class lacks, written
' from those calls.
Imports CadLib

Partial Public Class CADComponentMath
    ''' <summary>The drawing that the overlay calls of the conversions work on: the one GraphicsMathLib.PubModule keeps
    ''' (the add-in's start sets it).</summary>
    Public Shared Property CadObj As CadCore
        Get
            Return Global.GraphicsMathLib.PubModule.CadObj
        End Get
        Set(value As CadCore)
            Global.GraphicsMathLib.PubModule.CadObj = value
        End Set
    End Property
    ''' <summary>True when the two angles (degrees) name the same direction within Tolerance degrees, across the
    ''' 360° wrap: an arc whose start and end angles agree so is closed (InspectForm writes it as a circle).</summary>
    Public Shared Function IsSameAngle(ByVal Angle1 As Double, ByVal Angle2 As Double, ByVal Tolerance As Double) As Boolean
        Dim d As Double = Math.Abs(Angle1 - Angle2) Mod 360
        Return d <= Tolerance OrElse 360 - d <= Tolerance
    End Function
End Class
