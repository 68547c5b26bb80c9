' What 069 CADIntoLibIxreVik's lane conversion (LaneChange) calls on CADComponentMath and the class lacks, written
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
End Class
