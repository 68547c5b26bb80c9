Imports Autodesk.Revit.DB

''' <summary>
''' 桩顶对齐承台底: moves a pile up or down so that its top stands the given length inside the cap above it. Written
''' from its callers (015's pile-alignment window, 069's pile conversion), which move one pile at a time inside their
''' own transaction and report the piles that have no cap above them.
''' </summary>
Public Class PoleAlignCmd
    ''' <summary>
    ''' The cap of a pile: the lowest structural foundation above the pile's foot (a pile cap family, a strip footing or
    ''' a foundation slab, not another pile) whose plan box holds the pile's centre. The pile is moved so its top is
    ''' intoLength (feet) above the cap's bottom. False, and the pile stays, when no cap is found.
    ''' </summary>
    Public Shared Function Align(ByVal doc As Document, ByVal pile As Element, ByVal intoLength As Double) As Boolean
        If doc Is Nothing OrElse pile Is Nothing Then Return False
        Dim pileBox As BoundingBoxXYZ = pile.BoundingBox(Nothing)
        If pileBox Is Nothing Then Return False
        Dim centre As New XYZ((pileBox.Min.X + pileBox.Max.X) / 2, (pileBox.Min.Y + pileBox.Max.Y) / 2, 0)

        Dim cap As BoundingBoxXYZ = Nothing
        For Each elem As Element In New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFoundation).WhereElementIsNotElementType().ToElements()
            If elem.Id = pile.Id OrElse IsPile(doc, elem) Then Continue For
            If Not (TypeOf elem Is FamilyInstance OrElse TypeOf elem Is WallFoundation OrElse TypeOf elem Is Floor) Then Continue For
            Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
            If box Is Nothing Then Continue For
            If centre.X < box.Min.X OrElse centre.X > box.Max.X OrElse centre.Y < box.Min.Y OrElse centre.Y > box.Max.Y Then Continue For
            If box.Min.Z <= pileBox.Min.Z Then Continue For
            If cap Is Nothing OrElse box.Min.Z < cap.Min.Z Then cap = box
        Next
        If cap Is Nothing Then Return False

        Dim dz As Double = cap.Min.Z + intoLength - pileBox.Max.Z
        If Math.Abs(dz) > 0.000001 Then
            ElementTransformUtils.MoveElement(doc, pile.Id, New XYZ(0, 0, dz))
        End If
        Return True
    End Function

    ''' <summary>A pile: a foundation whose 构件类型 is one of the pile kinds that ZhuangSelectFilter passes.</summary>
    Private Shared Function IsPile(ByVal doc As Document, ByVal elem As Element) As Boolean
        Dim names As String() = {"预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩"}
        Return names.Contains(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", doc))
    End Function
End Class
