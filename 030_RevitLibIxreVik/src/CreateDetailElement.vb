Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

''' <summary>
''' Makes the element types and elements the program draws: types of the program's families (found in the project,
''' else loaded from the family library RFA\&lt;Revit version&gt; beside this library), wall, floor and foundation slab
''' types of a given thickness, and placed columns, footings and beams. Lengths are in feet, angles in radians.
''' A type made by copying another loses the copied stored properties, so that the caller gives it its own.
''' Written from the callers in 066 CxFmRevitBase; 056's GeometryClass holds the same makers.
''' </summary>
Public Class CreateDetailElement
    ''' <summary>
    ''' The family of that name in the project; else the family file RFA\&lt;version&gt;\familyName.rfa is loaded (inside
    ''' a transaction). Nothing, after telling the user, when there is no such file.
    ''' </summary>
    Public Shared Function GetFamily(ByVal doc As Document, ByVal familyName As String) As Family
        Return GetFamily(doc, "", familyName)
    End Function

    ''' <summary>
    ''' As GetFamily(doc, familyName), with the family file in the library's subfolder folderName.
    ''' </summary>
    Public Shared Function GetFamily(ByVal doc As Document, ByVal folderName As String, ByVal familyName As String) As Family
        For Each fam As Family In New FilteredElementCollector(doc).OfClass(GetType(Family)).ToElements()
            If fam.Name = familyName Then Return fam
        Next
        Dim folder As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CreateDetailElement).Assembly.Location), "RFA", doc.Application.VersionNumber)
        If folderName <> "" Then folder = IO.Path.Combine(folder, folderName)
        Dim rfaPath As String = IO.Path.Combine(folder, familyName & ".rfa")
        If Not IO.File.Exists(rfaPath) Then
            TaskDialog.Show("提示", "无法找到 " & familyName & ".rfa")
            Return Nothing
        End If
        Dim loaded As Family = Nothing
        doc.LoadFamily(rfaPath, loaded)
        Return loaded
    End Function

    ''' <summary>
    ''' The type typeName of the family: the one there is, else a copy of the family's first type under that name
    ''' (with bAddSuffix always a new copy, named typeName1, typeName2, … by the first free name). Nothing when the
    ''' family can't be had or has no type.
    ''' </summary>
    Public Shared Function NewFamilySymbol(ByVal doc As Document, ByVal familyName As String, ByVal typeName As String, Optional ByVal bAddSuffix As Boolean = False) As FamilySymbol
        Dim fam As Family = GetFamily(doc, familyName)
        If fam Is Nothing Then Return Nothing
        Dim existing As Boolean
        Return TypeOfFamily(fam, typeName, bAddSuffix, existing)
    End Function

    ''' <summary>
    ''' A rectangular column type: NewFamilySymbol's type, with its section "b" x "h" set to B x H (also on a type
    ''' that was there).
    ''' </summary>
    Public Shared Function NewColumnType_JX(ByVal doc As Document, ByVal familyName As String, ByVal typeName As String, ByVal B As Double, ByVal H As Double, Optional ByVal bAddSuffix As Boolean = False) As FamilySymbol
        If typeName Is Nothing OrElse Trim(typeName).Length = 0 Then Return Nothing
        Dim fam As Family = GetFamily(doc, familyName)
        If fam Is Nothing Then Return Nothing
        Dim existing As Boolean
        Dim colType As FamilySymbol = TypeOfFamily(fam, Trim(typeName), bAddSuffix, existing)
        If colType Is Nothing Then Return Nothing
        SetLength(colType, "b", B)
        SetLength(colType, "h", H)
        Return colType
    End Function

    ''' <summary>
    ''' A round column type: NewFamilySymbol's type, a new one getting the diameter 2 x R as "b"; a type that was
    ''' there is given back as it is.
    ''' </summary>
    Public Shared Function NewColumnType_R(ByVal doc As Document, ByVal familyName As String, ByVal typeName As String, ByVal R As Double, Optional ByVal bAddSuffix As Boolean = False) As FamilySymbol
        If typeName Is Nothing OrElse Trim(typeName).Length = 0 Then Return Nothing
        Dim fam As Family = GetFamily(doc, familyName)
        If fam Is Nothing Then Return Nothing
        Dim existing As Boolean
        Dim colType As FamilySymbol = TypeOfFamily(fam, Trim(typeName), bAddSuffix, existing)
        If colType Is Nothing OrElse existing Then Return colType
        SetLength(colType, "b", R * 2)
        Return colType
    End Function

    ''' <summary>
    ''' The type of a column of any outline: the first type of the family "CX异形柱_" &amp; typeName, made when the
    ''' project lacks it from the structural column template (RFT\&lt;version&gt;\公制结构柱.rft) as the outline
    ''' extruded between the template's first two levels (bInStart: the caller has a transaction open on doc).
    ''' Nothing when it can't be made.
    ''' </summary>
    Public Shared Function NewColumnType_YX(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal curveArray As CurveArray, ByVal typeName As String, Optional ByVal bInStart As Boolean = False) As FamilySymbol
        Return OutlineType(doc, app, curveArray, "CX异形柱", typeName, "公制结构柱.rft", Nothing, bInStart)
    End Function

    ''' <summary>
    ''' The type of a footing of any outline: the first type of the family "CX异形独基_" &amp; typeName, made when the
    ''' project lacks it from the structural foundation template (RFT\&lt;version&gt;\公制结构基础.rft) as the outline
    ''' extruded 450 mm down, with a length parameter "厚度" (bInStart as NewColumnType_YX). Nothing when it can't
    ''' be made.
    ''' </summary>
    Public Shared Function NewDLJCType_YX(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal curveArray As CurveArray, ByVal typeName As String, Optional ByVal bInStart As Boolean = False) As FamilySymbol
        Return OutlineType(doc, app, curveArray, "CX异形独基", typeName, "公制结构基础.rft", "厚度", bInStart)
    End Function

    ''' <summary>
    ''' A new type of slab bars beside the family's types symbollist: a copy of the first under the name typeName
    ''' followed by the first free number (BMJ1, BMJ2, …). Nothing when there is no type to copy.
    ''' </summary>
    Public Shared Function NewBjType(ByVal doc As Document, ByVal typeName As String, ByVal symbollist As List(Of Element)) As Element
        If symbollist Is Nothing OrElse symbollist.Count = 0 Then Return Nothing
        Dim names As New HashSet(Of String)(From s In symbollist Select s.Name)
        Dim baseType As ElementType = CType(symbollist(0), ElementType)
        For Each t As ElementType In New FilteredElementCollector(doc).OfClass(baseType.GetType()).ToElements()
            names.Add(t.Name)
        Next
        Dim n As Integer = 1
        While names.Contains(typeName & n)
            n += 1
        End While
        Dim newType As ElementType = baseType.Duplicate(typeName & n)
        If RevitDBOClass.GetPropertyEntity(newType) IsNot Nothing Then RevitDBOClass.ClearProperty(newType)
        Return newType
    End Function

    ''' <summary>
    ''' A column of the type at origin, turned by angle about its vertical axis, from level1 (+ offset1) up to
    ''' level2 (+ offset2); without a second level (or the same one) it stands on level1 from offset1 to offset1 +
    ''' offset2. With bInspectIntersect a column that meets another column is taken away again. Gives its id, or
    ''' Nothing.
    ''' </summary>
    Public Shared Function NewColumn(ByVal doc As Document, ByVal columnType As FamilySymbol, ByVal origin As XYZ, ByVal angle As Double, ByVal level1 As Level, ByVal level2 As Level, Optional ByVal offset1 As Double = 0, Optional ByVal offset2 As Double = 0, Optional ByVal bInspectIntersect As Boolean = False) As ElementId
        If level1 Is Nothing OrElse columnType Is Nothing Then Return Nothing
        If Not columnType.IsActive Then columnType.Activate()
        Dim instance As FamilyInstance = doc.Create.NewFamilyInstance(origin, columnType, level1, StructuralType.Column)
        If instance Is Nothing Then Return Nothing

        Dim topOffset As Double = offset2
        If level2 Is Nothing OrElse level1.Id = level2.Id Then
            level2 = level1
            topOffset = offset1 + offset2
        End If
        SetParam(instance, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, level1.Id)
        SetParam(instance, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, offset1)
        SetParam(instance, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, level2.Id)
        SetParam(instance, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, topOffset)
        TurnAbout(doc, instance, origin, angle)

        If bInspectIntersect Then
            Dim bodies As New List(Of Solid)
            Dim geo As GeometryElement = instance.Geometry(New Options())
            If geo IsNot Nothing Then bodies.AddRange(geo.OfType(Of Solid)())
            For Each body As Solid In bodies
                Dim clash = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).
                    WherePasses(New ElementIntersectsSolidFilter(body)).ToElementIds().Where(Function(id) id <> instance.Id).ToList()
                If clash.Count > 0 Then
                    doc.Delete(instance.Id)
                    Return Nothing
                End If
            Next
        End If
        Return instance.Id
    End Function

    ''' <summary>
    ''' A footing of the type at origin on level (offset above it), turned by angle about its vertical axis. Gives
    ''' its id, or Nothing.
    ''' </summary>
    Public Shared Function NewDLJC(ByVal doc As Document, ByVal DLJCType As FamilySymbol, ByVal origin As XYZ, ByVal angle As Double, ByVal level As Level, Optional ByVal offset As Double = 0) As ElementId
        If level Is Nothing OrElse DLJCType Is Nothing Then Return Nothing
        If Not DLJCType.IsActive Then DLJCType.Activate()
        Dim instance As FamilyInstance = doc.Create.NewFamilyInstance(origin, DLJCType, level, StructuralType.Footing)
        If instance Is Nothing Then Return Nothing
        SetParam(instance, BuiltInParameter.FAMILY_LEVEL_OFFSET_PARAM, offset)
        TurnAbout(doc, instance, origin, angle)
        Return instance.Id
    End Function

    ''' <summary>
    ''' A beam of the type along the curve, referenced to level, its top on the curve (no justification offsets).
    ''' Gives its id, or Nothing.
    ''' </summary>
    Public Shared Function NewBeam(ByVal doc As Document, ByVal beamType As FamilySymbol, ByVal dCurve As Curve, ByVal level As Level) As ElementId
        If beamType Is Nothing Then Return Nothing
        If Not beamType.IsActive Then beamType.Activate()
        Dim beam As FamilyInstance = doc.Create.NewFamilyInstance(dCurve, beamType, level, StructuralType.Beam)
        If beam Is Nothing Then Return Nothing
        Dim levelParam As Parameter = beam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
        If levelParam IsNot Nothing AndAlso levelParam.AsElementId() <> level.Id Then levelParam.Set(level.Id)
        SetParam(beam, BuiltInParameter.YZ_JUSTIFICATION, 0)
        SetParam(beam, BuiltInParameter.Z_JUSTIFICATION, 2)
        SetParam(beam, BuiltInParameter.YZ_OFFSET_VALUE, 0.0)
        SetParam(beam, BuiltInParameter.Z_OFFSET_VALUE, 0.0)
        Return beam.Id
    End Function

    ''' <summary>
    ''' A floor type (of the system family 楼板) of that name and thickness (one structural layer): the one there is,
    ''' given back as it is, else a copy of the first floor type with the thickness set; with bAddSuffix always a
    ''' new copy under the first free name. Nothing when there is no floor type to copy.
    ''' </summary>
    Public Shared Function NewFloorType(ByVal doc As Document, ByVal width As Double, ByVal TypeName As String, Optional ByVal bAddSuffix As Boolean = True) As FloorType
        Return CType(LayeredType(doc, GetType(FloorType), "楼板", TypeName, width, bAddSuffix), FloorType)
    End Function

    ''' <summary>
    ''' A foundation slab type (of the system family 基础底板), as NewFloorType.
    ''' </summary>
    Public Shared Function NewFoundationSlabType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, Optional ByVal bAddSuffix As Boolean = True) As FloorType
        Return CType(LayeredType(doc, GetType(FloorType), "基础底板", TypeName, width, bAddSuffix), FloorType)
    End Function

    ''' <summary>
    ''' A basic wall type (of the system family 基本墙), as NewFloorType with the width.
    ''' </summary>
    Public Shared Function NewWallType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, Optional ByVal bAddSuffix As Boolean = True) As WallType
        Return CType(LayeredType(doc, GetType(WallType), "基本墙", TypeName, width, bAddSuffix), WallType)
    End Function

    ''' <summary>
    ''' The line between the points; Nothing when they are closer than Module1.Precision2.
    ''' </summary>
    Public Shared Function CreateLine(ByVal pt0 As XYZ, ByVal pt1 As XYZ) As Line
        If pt0.DistanceTo(pt1) < Precision2 Then Return Nothing
        Return Line.CreateBound(pt0, pt1)
    End Function

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' The family's type typeName (existing True), or a new copy of its first type (with suffix: the first free
    ''' name typeName1, typeName2, …), its copied properties cleared.
    ''' </summary>
    Private Shared Function TypeOfFamily(ByVal fam As Family, ByVal typeName As String, ByVal bAddSuffix As Boolean, ByRef existing As Boolean) As FamilySymbol
        existing = False
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)
        If symbols.Count = 0 Then Return Nothing
        Dim names As New HashSet(Of String)(From s In symbols Select s.Name)
        If Not bAddSuffix Then
            Dim found As Element = symbols.FirstOrDefault(Function(s) s.Name = typeName)
            If found IsNot Nothing Then
                existing = True
                Return CType(found, FamilySymbol)
            End If
        End If
        Dim newType As FamilySymbol = CType(CType(symbols(0), ElementType).Duplicate(FreeName(names, typeName, bAddSuffix)), FamilySymbol)
        If RevitDBOClass.GetPropertyEntity(newType) IsNot Nothing Then RevitDBOClass.ClearProperty(newType)
        Return newType
    End Function

    ''' <summary>
    ''' A wall or floor type of the system family familyName with one structural layer width thick.
    ''' </summary>
    Private Shared Function LayeredType(ByVal doc As Document, ByVal typeClass As Type, ByVal familyName As String, ByVal typeName As String, ByVal width As Double, ByVal bAddSuffix As Boolean) As HostObjAttributes
        Dim types As New List(Of HostObjAttributes)
        For Each t As HostObjAttributes In New FilteredElementCollector(doc).OfClass(typeClass).ToElements()
            If t.FamilyName = familyName Then types.Add(t)
        Next
        Try
            If Not bAddSuffix Then
                Dim found As HostObjAttributes = types.FirstOrDefault(Function(t) t.Name = typeName)
                If found IsNot Nothing Then Return found
            End If
            If types.Count = 0 Then Return Nothing
            Dim names As New HashSet(Of String)(From t In types Select t.Name)
            Dim newType As HostObjAttributes = CType(types(0).Duplicate(FreeName(names, typeName, bAddSuffix)), HostObjAttributes)
            Dim structure1 As CompoundStructure = newType.GetCompoundStructure()
            Dim layer As New CompoundStructureLayer()
            layer.Width = width
            layer.Function = MaterialFunctionAssignment.Structure
            structure1.SetLayers(New List(Of CompoundStructureLayer) From {layer})
            structure1.StructuralMaterialIndex = 0
            newType.SetCompoundStructure(structure1)
            If RevitDBOClass.GetPropertyEntity(newType) IsNot Nothing Then RevitDBOClass.ClearProperty(newType)
            Return newType
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A family made from a template (RFT\&lt;version&gt;\templateName beside this library) as the outline extruded
    ''' from the template's first level (up to its second level, else 450 mm down), with a length parameter
    ''' paramName when one is given, and the one type typeName; saved as the family file familyName_typeName.rfa in
    ''' the library folder RFA\&lt;version&gt;, loaded into the project from there (inside the caller's transaction when
    ''' bInStart, else in one of its own) and the file deleted. Gives the family's first type; a family of that name
    ''' already in the project is taken as it is. Nothing when it can't be made.
    ''' </summary>
    Private Shared Function OutlineType(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal curveArray As CurveArray, ByVal familyName As String, ByVal typeName As String, ByVal templateName As String, ByVal paramName As String, ByVal bInStart As Boolean) As FamilySymbol
        Dim fullName As String = familyName & "_" & typeName
        Try
            Dim family As Family = Nothing
            For Each fam As Family In New FilteredElementCollector(doc).OfClass(GetType(Family)).ToElements()
                If fam.Name = fullName Then
                    family = fam
                    Exit For
                End If
            Next
            If family Is Nothing Then
                Dim libraryFolder As String = IO.Path.GetDirectoryName(GetType(CreateDetailElement).Assembly.Location)
                Dim folder As String = IO.Path.Combine(libraryFolder, "RFT", doc.Application.VersionNumber)
                Dim famDoc As Document
                Try
                    famDoc = app.NewFamilyDocument(IO.Path.Combine(folder, templateName))
                Catch ex As Exception
                    TaskDialog.Show("提示", folder & "中未找到‘" & templateName & "’文件 ")
                    Return Nothing
                End Try
                Using t As New Transaction(famDoc, "Everything")
                    t.Start()
                    Dim levels As List(Of Level) = New FilteredElementCollector(famDoc).OfClass(GetType(Level)).Cast(Of Level)().ToList()
                    If levels.Count = 0 Then Return Nothing
                    Dim baseZ As Double = levels(0).Elevation
                    Dim height As Double = 450 / 304.8
                    Dim upward As Boolean = paramName Is Nothing AndAlso levels.Count > 1
                    If upward Then height = levels(1).Elevation - baseZ
                    Dim profile As New CurveArray
                    For Each c As Curve In curveArray
                        profile.Append(Line.CreateBound(New XYZ(c.GetEndPoint(0).X, c.GetEndPoint(0).Y, baseZ), New XYZ(c.GetEndPoint(1).X, c.GetEndPoint(1).Y, baseZ)))
                    Next
                    Dim profiles As New CurveArrArray
                    profiles.Append(profile)
                    Dim sketch As SketchPlane = SketchPlane.Create(famDoc, RevitVersionClass.CreateByNormalAndOrigin(XYZ.BasisZ, New XYZ(0, 0, baseZ)))
                    famDoc.FamilyCreate.NewExtrusion(True, profiles, sketch, If(upward, height, -height))
                    famDoc.FamilyManager.NewType(typeName)
                    If paramName IsNot Nothing Then
                        Dim thickness As FamilyParameter = famDoc.FamilyManager.AddParameter(paramName, BuiltInParameterGroup.INVALID, ParameterType.Length, False)
                        famDoc.FamilyManager.Set(thickness, height)
                    End If
                    t.Commit()
                End Using
                ' loading a family file names the family after the file
                Dim fileName As String = IO.Path.Combine(libraryFolder, "RFA", doc.Application.VersionNumber, fullName & ".rfa")
                famDoc.SaveAs(fileName, New SaveAsOptions With {.OverwriteExistingFile = True})
                famDoc.Close(False)
                If bInStart Then
                    doc.LoadFamily(fileName, family)
                Else
                    Using t2 As New Transaction(doc, "Everything")
                        t2.Start()
                        doc.LoadFamily(fileName, family)
                        t2.Commit()
                    End Using
                End If
                IO.File.Delete(fileName)
            End If
            Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(family)
            If symbols.Count = 0 Then Return Nothing
            Return CType(symbols(0), FamilySymbol)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Shared Function FreeName(ByVal names As HashSet(Of String), ByVal typeName As String, ByVal bAddSuffix As Boolean) As String
        If Not bAddSuffix AndAlso Not names.Contains(typeName) Then Return typeName
        Dim n As Integer = 1
        While names.Contains(typeName & n)
            n += 1
        End While
        Return typeName & n
    End Function

    Private Shared Sub SetLength(ByVal elem As Element, ByVal name As String, ByVal value As Double)
        Dim p As Parameter = RevitVersionClass.GetElemParameter(elem, name)
        If p IsNot Nothing Then p.Set(value)
    End Sub

    Private Shared Sub SetParam(ByVal elem As Element, ByVal bip As BuiltInParameter, ByVal value As Object)
        Dim p As Parameter = elem.Parameter(bip)
        If p Is Nothing OrElse p.IsReadOnly Then Return
        If TypeOf value Is ElementId Then
            p.Set(CType(value, ElementId))
        ElseIf TypeOf value Is Integer Then
            p.Set(CInt(value))
        Else
            p.Set(CDbl(value))
        End If
    End Sub

    Private Shared Sub TurnAbout(ByVal doc As Document, ByVal elem As Element, ByVal origin As XYZ, ByVal angle As Double)
        If angle = 0 Then Return
        Dim axis As Line = Line.CreateBound(New XYZ(origin.X, origin.Y, 0), New XYZ(origin.X, origin.Y, 10))
        ElementTransformUtils.RotateElement(doc, elem.Id, axis, angle)
    End Sub
End Class
