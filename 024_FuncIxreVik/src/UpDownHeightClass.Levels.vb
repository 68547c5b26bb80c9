Imports Autodesk.Revit.DB

Partial Public Class UpDownHeightClass
    ' The two absolute elevations (millimetres) that GetTopHeight and GetBotLevel use and the file lacks.

    ''' <summary>
    ''' 获取构件顶标高: columns and walls take their top level plus top offset, as GetBotLevel takes the base;
    ''' anything else (or a top that isn't set) the highest point of its geometry.
    ''' </summary>
    Public Shared Function GetTopLevel(ByVal doc As Document, ByVal elem As Element) As Double
        Dim topLevelParam As Parameter = Nothing
        Dim topOffsetParam As Parameter = Nothing
        If TypeOf elem Is FamilyInstance AndAlso elem.Category IsNot Nothing Then
            Select Case elem.Category.Id.IntegerValue
                Case BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns
                    topLevelParam = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
                    topOffsetParam = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
            End Select
        ElseIf TypeOf elem Is Wall Then
            topLevelParam = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE)
            topOffsetParam = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET)
        End If
        If topLevelParam IsNot Nothing AndAlso TypeOf doc.GetElement(topLevelParam.AsElementId()) Is Level Then
            Dim topHostLevel As Double = CType(doc.GetElement(topLevelParam.AsElementId()), Level).Elevation
            Dim topOffset As Double = If(topOffsetParam Is Nothing, 0.0, topOffsetParam.AsDouble())
            Return ChangeType((topHostLevel + topOffset) * 304.8)
        End If
        Dim minZ As Double = 0.0
        Dim maxZ As Double = 0.0
        GetMaxMinZValue(doc, doc.Application, elem, maxZ, minZ)
        Return maxZ * 304.8
    End Function

    ''' <summary>The bottom of a floor, ceiling or roof: the lowest point of its geometry.</summary>
    Public Shared Function GetFloorBotLevel(ByVal doc As Document, ByVal floor As Element) As Double
        Dim minZ As Double = 0.0
        Dim maxZ As Double = 0.0
        GetMaxMinZValue(doc, doc.Application, floor, maxZ, minZ)
        Return ChangeType(minZ * 304.8)
    End Function
End Class
