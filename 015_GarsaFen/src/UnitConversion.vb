''' <summary>
''' Unit conversion and the curve-end choice that BeamToColumnClass names and the tree lacks, written from that
''' caller: Revit keeps lengths in feet, the program's settings are in millimetres.
''' </summary>
Public Class UnitConversion
    ''' <summary>毫米转英尺: 304.8 mm to the foot.</summary>
    Public Shared Function MiliMterTransFeet_VB(ByVal mm As Double) As Double
        Return mm / 304.8
    End Function
End Class

''' <summary>
''' Which ends GeometryMath.ExtendCurve lengthens (its extendType: 0 start, 1 end, 2 both). BeamToColumnClass
''' extends two members whose ends may meet the column at either side, so ENDSIDE is both end sides.
''' </summary>
Public Enum EndType
    ENDSIDE = 2
End Enum
