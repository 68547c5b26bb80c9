Imports Autodesk.Revit.DB

''' <summary>
''' 独基顶标高同底板顶标高: moves a footing up or down so that its top stands level with the top of the floor (the base
''' slab) that it lies under. Written from its caller, the isolated foundation conversion (DLJForm), which hands it each
''' footing it made, one at a time inside its own transaction, when that option is chosen.
''' </summary>
Public Class DJAlignCmd
    ''' <summary>
    ''' The slab of a footing: the floor whose plan box holds the footing's centre; where several do (the floors of the
    ''' storeys above), the lowest, the base slab (that rule chosen here). The footing is moved so its top is the slab's top. False, and the
    ''' footing stays, when no slab is found.
    ''' </summary>
    Public Shared Function Align(ByVal doc As Document, ByVal footing As Element) As Boolean
        If doc Is Nothing OrElse footing Is Nothing Then Return False
        Dim box As BoundingBoxXYZ = footing.BoundingBox(Nothing)
        If box Is Nothing Then Return False
        Dim cx As Double = (box.Min.X + box.Max.X) / 2
        Dim cy As Double = (box.Min.Y + box.Max.Y) / 2

        Dim slabTop As Double = Double.NaN
        For Each elem As Element In New FilteredElementCollector(doc).OfClass(GetType(Floor)).ToElements()
            Dim slab As BoundingBoxXYZ = elem.BoundingBox(Nothing)
            If slab Is Nothing Then Continue For
            If cx < slab.Min.X OrElse cx > slab.Max.X OrElse cy < slab.Min.Y OrElse cy > slab.Max.Y Then Continue For
            If Double.IsNaN(slabTop) OrElse slab.Max.Z < slabTop Then slabTop = slab.Max.Z
        Next
        If Double.IsNaN(slabTop) Then Return False

        Dim dz As Double = slabTop - box.Max.Z
        If Math.Abs(dz) > 0.000001 Then ' already level within 0.000001 ft (chosen here)
            ElementTransformUtils.MoveElement(doc, footing.Id, New XYZ(0, 0, dz))
        End If
        Return True
    End Function
End Class
