' Declares one member, RoomChangeModel, taking an untyped Object argument.
Imports Autodesk.Revit.DB

Public Interface RoomImodelUpdata
    Sub RoomChangeModel(ByVal obj As Object)
End Interface
