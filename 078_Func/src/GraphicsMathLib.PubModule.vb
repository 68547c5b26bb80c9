' GraphicsMathLib.PubModule, which the Revit add-in's parts name (003, 015, 019, 027, 028, 031, 056, 058, 061, 069,
' 076): the drawing (CadCore) that their overlay and closed-area calls work on. The part that opens the drawing
' sets it.
Imports CadLib

Namespace Global.GraphicsMathLib
    Public Module PubModule
        Public CadObj As CadCore
    End Module
End Namespace
