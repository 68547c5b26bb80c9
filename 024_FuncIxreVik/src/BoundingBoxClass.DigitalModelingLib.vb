' BoundingBoxClass: one block (or outline) of a linked CAD drawing that a conversion places as a family instance:
' its insertion point in the model (feet), its bounding rectangle and outline in drawing millimetres, and its layer.
' The tree lacks it (the callers name it RebarChange.BoundingBoxClass); written from them (013
' StreerLampChangeMainForm/StreerLampChange, 015 FloorDataForm, 069 ParkingChange/BlackChange) with the members they use.
Imports Autodesk.Revit.DB
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class BoundingBoxClass
        ''' <summary>Insertion point in the model, in feet (z = 0).</summary>
        Public Origt As XYZ
        ''' <summary>Bounding rectangle of the block in the drawing, in millimetres.</summary>
        Public Mbr As MBRDoubleVar
        ''' <summary>The block's outline as one drawing object.</summary>
        Public Union As GraphicsBlock
        ''' <summary>The CAD layer the block was taken from.</summary>
        Public LayerName As String
        ''' <summary>The serial number (流水号) read from the label next to the block.</summary>
        Public Number As String
    End Class
End Namespace
