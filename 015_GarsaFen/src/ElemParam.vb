' Derives floor elevations in millimetres from Revit's internal feet by multiplying by 304.8. The
' top comes from the highest edge point of the floor geometry, and the bottom subtracts the
' thickness parameter. GetFloorBotHeight measures that bottom against a reference level chosen
' from the project's levels.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitFloorClass

Imports ComponentFunctionLib

Public Class ElemParam

    Public Shared Function GetFloorTopLevel(doc As Document, floor As Autodesk.Revit.DB.Element) As Double
        Dim eleArr = GeometryClass.GetPmEdgeArrFromInstance(doc, doc.Application, floor, 1)
        ' The start value is far below any real point; with no edges the result is -9999 × 304.8.
        ' Example: a highest point at Z 10 ft gives 3048 mm.
        Dim topLevel As Double = -9999
        For Each ed As Edge In eleArr
            topLevel = Math.Max(ed.AsCurve.GetEndPoint(0).Z, topLevel)
            topLevel = Math.Max(ed.AsCurve.GetEndPoint(1).Z, topLevel)
        Next
        topLevel *= 304.8
        Return topLevel

    End Function

    Public Shared Function GetFloorBotLevel(doc As Document, floor As Autodesk.Revit.DB.Element) As Double
        Dim thick = floor.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
        ' Example: a top of 3048 mm and a thickness of 0.5 ft give 3048 − 152.4 = 2895.6 mm.
        Return GetFloorTopLevel(doc, floor) - thick * 304.8
    End Function


    Public Shared Function GetFloorBotHeight(doc As Document, floor As Autodesk.Revit.DB.Element) As Double
        Dim level_Id As ElementId = Nothing
        level_Id = floor.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId
        Dim floorLevel As Level = doc.GetElement(level_Id)
        Dim levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        Dim num As Integer = 0
        ' floorLevel is reassigned inside the loop. With levels ascending at 0, 3 and 6 ft and the
        ' floor on 6, the count reaches 2 and the reference becomes the level at 3 ft, the one
        ' below. A floor on the lowest level keeps levels(0).
        For Each lv In levels
            If lv.Elevation < floorLevel.Elevation Then
                num += 1
            Else
                If num = 0 Then
                    floorLevel = levels(0)
                Else
                    floorLevel = levels(num - 1)
                End If
            End If
        Next
        Return GetFloorBotLevel(doc, floor) - (floorLevel.Elevation * 304.8)
    End Function

End Class
