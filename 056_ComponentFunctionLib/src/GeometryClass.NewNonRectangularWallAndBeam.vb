' Creates Revit elements from supplied geometry: a wall from a chain of curves, beams along a
' curve, a point-placed structural column instance, a blended family loaded into the project, and
' a dimension between two parallel grids. NewTL opens its own transaction in the new family
' document. Every other method changes doc directly, so the caller must already have a transaction
' open on it. The functions share no state and do not call one another. Most of them signal a
' missing input or a failed check by returning Nothing.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB


Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.DB.Structure
Imports GraphicsMathLib
Imports System.Linq
Imports RevitLibIxreVik
Imports System.Windows
Imports FuncIxreVik
Imports System.Math
Partial Public Class GeometryClass
    ''' <summary>
    ''' Creates a wall from a chain of curves, then gives it an unconnected height equal to the
    ''' curves' Z range, starting at the lowest endpoint. The curves must join end to end, because
    ''' CurveLoop.Append rejects a curve that does not start where the previous one ended. Returns
    ''' Nothing when the loop is not planar and holds no arc.
    ''' </summary>
    Public Shared Function NewNonRectangularWall(ByVal doc As Document, ByVal curves As List(Of Curve),
                                                 ByVal typeId As ElementId, ByVal levelId As ElementId,
                                                 Optional ByVal bStructural As Boolean = True) As Wall
        ' lowestLoc and bottomLoc start at sentinel values so that the first endpoint replaces
        ' them; bottomLoc ends up holding the highest endpoint Z.
        Dim lowestLoc As Double = 9999
        Dim bottomLoc As Double = -9999
        Dim unconnectedHeight As Double = 0.1
        For Each wallCurve In curves
            lowestLoc = Math.Min(wallCurve.GetEndPoint(0).Z, lowestLoc)
            lowestLoc = Math.Min(wallCurve.GetEndPoint(1).Z, lowestLoc)
            bottomLoc = Math.Max(wallCurve.GetEndPoint(0).Z, bottomLoc)
            bottomLoc = Math.Max(wallCurve.GetEndPoint(1).Z, bottomLoc)
        Next
        ' Example: endpoints ranging from Z 3 to Z 13 give an unconnected height of 10.
        unconnectedHeight = bottomLoc - lowestLoc


        ' An id of -1 means no level was given, so the level whose elevation is nearest the lowest
        ' endpoint is used; the document must contain at least one level.
        If (levelId.IntegerValue = -1) Then
            Dim Levelcollector = GeometryClass.GetElementsByType(doc, NameOf(Level))
            Dim lv1 As Level = Levelcollector(0)
            Dim distance1 As Double = Abs(lv1.Elevation - lowestLoc)
            For i = 0 To Levelcollector.Count - 1
                Dim lv2 As Level = Levelcollector(i)
                Dim distance2 As Double = Abs(lv2.Elevation - lowestLoc)
                ' The strict comparison keeps the earlier level on a tie, e.g. levels at 0 and 6
                ' with a lowest Z of 3.
                If (distance2 < distance1) Then
                    distance1 = Abs(lv2.Elevation - lowestLoc)
                    lv1 = Levelcollector(i)
                End If
            Next
            levelId = lv1.Id
        End If

        NewNonRectangularWall = Nothing

        Dim profile As New CurveLoop
        For Each crv In curves
            profile.Append(crv)
        Next

        ' A planar loop becomes a profile wall whose outline follows the curves directly.
        If profile.HasPlane Then
            NewNonRectangularWall = Wall.Create(doc, curves, typeId, levelId, bStructural)
        Else
            ' For a non-planar loop only an arc can be used: the arc whose start point is lowest
            ' becomes the wall's location line. That wall is created with the default type, so the
            ' requested type is applied afterwards.
            Dim newCurve = profile.Where(Function(c) TypeOf (c) Is Arc).OrderBy(Function(l As Curve) l.GetEndPoint(0).Z).FirstOrDefault
            If Not newCurve Is Nothing Then
                NewNonRectangularWall = Wall.Create(doc, newCurve, levelId, bStructural)
                NewNonRectangularWall.ChangeTypeId(typeId)
            End If
        End If
        If NewNonRectangularWall Is Nothing Then
            Return Nothing
        End If
        ' Base offset and height are set in both branches so the wall starts at the lowest
        ' endpoint; e.g. level elevation 2 and lowest Z 3 give a base offset of 1. Setting the top
        ' constraint to an invalid id leaves the height unconnected, so WALL_USER_HEIGHT_PARAM
        ' takes effect.
        Dim lv = CType(doc.GetElement(levelId), Level)
        NewNonRectangularWall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).Set(lowestLoc - lv.Elevation)
        NewNonRectangularWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).Set(New ElementId(-1))
        NewNonRectangularWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(unconnectedHeight)
    End Function
    ''' <summary>
    ''' Places a beam of the given type along dCurve on Level, then fixes its reference level,
    ''' justification and offsets. Returns Nothing when beamType is Nothing or placement yields no
    ''' instance.
    ''' </summary>
    Public Shared Function NewBeam(ByVal doc As Document, ByVal beamType As FamilySymbol, ByVal dCurve As Curve, ByVal Level As Level) As ElementId
        If beamType Is Nothing Then
            Return Nothing
        End If
        Dim familyinstancebeam As FamilyInstance = Nothing
        Dim beamStructuralType As StructuralType = StructuralType.Beam
        ' A family symbol must be active before an instance of it can be placed.
        If beamType.IsActive = False Then
            beamType.Activate()
        End If
        familyinstancebeam = doc.Create.NewFamilyInstance(dCurve, beamType, Level, beamStructuralType)
        If (familyinstancebeam IsNot Nothing) Then
            ' Placement may assign a different reference level, so it is reset to the requested
            ' one whenever the two differ.
            Dim lavel_param As Parameter = familyinstancebeam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
            If lavel_param IsNot Nothing Then
                If lavel_param.AsElementId <> Level.Id Then
                    lavel_param.Set(Level.Id)
                End If
            End If
            ' All three NewBeam overloads write the same justification and offset values; changing
            ' them in only one overload makes the overloads place beams differently.
            familyinstancebeam.Parameter(BuiltInParameter.YZ_JUSTIFICATION).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_JUSTIFICATION).Set(2)
            familyinstancebeam.Parameter(BuiltInParameter.YZ_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(CType(-1152365, BuiltInParameter)).Set(0)
            Return familyinstancebeam.Id
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Works like the simpler overload, but places the beam along the curve that
    ''' GeometryMath.ExtendCurve returns for dCurve, dtl and Z instead of along dCurve itself.
    ''' </summary>
    Public Shared Function NewBeam(doc As Document, dCurves As List(Of Curve), beamType As Autodesk.Revit.DB.FamilySymbol, dCurve As Curve, Z As Double, dtl As Double, level As Level) As ElementId
        If beamType Is Nothing Then
            Return Nothing
        End If
        Dim familyinstancebeam As FamilyInstance = Nothing
        Dim newdCurve As Curve = GeometryMath.ExtendCurve(dCurve, dtl, 2, Z)
        Dim beamStructuralType As StructuralType = StructuralType.Beam
        If beamType.IsActive = False Then
            beamType.Activate()
        End If
        familyinstancebeam = doc.Create.NewFamilyInstance(newdCurve, beamType, level, beamStructuralType)
        If (familyinstancebeam IsNot Nothing) Then
            Dim lavel_param As Parameter = familyinstancebeam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
            If lavel_param IsNot Nothing Then
                If lavel_param.AsElementId <> level.Id Then
                    lavel_param.Set(level.Id)
                End If
            End If
            familyinstancebeam.Parameter(BuiltInParameter.YZ_JUSTIFICATION).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_JUSTIFICATION).Set(2)
            familyinstancebeam.Parameter(BuiltInParameter.YZ_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(CType(-1152365, BuiltInParameter)).Set(0)
            Return familyinstancebeam.Id
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same as the previous overload but without the curve list; the placement curve again comes
    ''' from GeometryMath.ExtendCurve.
    ''' </summary>
    Public Shared Function NewBeam(doc As Document, beamType As Autodesk.Revit.DB.FamilySymbol, dCurve As Curve, Z As Double, dtl As Double, level As Level) As ElementId
        If beamType Is Nothing Then
            Return Nothing
        End If
        Dim familyinstancebeam As FamilyInstance = Nothing
        Dim newdCurve As Curve = GeometryMath.ExtendCurve(dCurve, dtl, 2, Z)
        Dim beamStructuralType As StructuralType = StructuralType.Beam
        If beamType.IsActive = False Then
            beamType.Activate()
        End If
        familyinstancebeam = doc.Create.NewFamilyInstance(newdCurve, beamType, level, beamStructuralType)
        If (familyinstancebeam IsNot Nothing) Then
            Dim lavel_param As Parameter = familyinstancebeam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
            If lavel_param IsNot Nothing Then
                If lavel_param.AsElementId <> level.Id Then
                    lavel_param.Set(level.Id)
                End If
            End If
            familyinstancebeam.Parameter(BuiltInParameter.YZ_JUSTIFICATION).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_JUSTIFICATION).Set(2)
            familyinstancebeam.Parameter(BuiltInParameter.YZ_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(BuiltInParameter.Z_OFFSET_VALUE).Set(0)
            familyinstancebeam.Parameter(CType(-1152365, BuiltInParameter)).Set(0)
            Return familyinstancebeam.Id
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Places a non-hosted DLJCType instance at origin as a structural column on level, applies the
    ''' level offset and, for a non-zero angle, rotates it about the vertical through origin.
    ''' Returns Nothing when the level or type is missing or no instance is created.
    ''' </summary>
    Public Shared Function NewDLJC(ByVal doc As Document, ByVal DLJCType As FamilySymbol, origin As XYZ, ByVal angle As Double, level As Autodesk.Revit.DB.Level, Optional offset As Double = 0) As ElementId
        If level Is Nothing Then
            Return Nothing
        End If
        If DLJCType Is Nothing Then
            Return Nothing
        End If
        Dim newSymbolMod As Autodesk.Revit.Creation.Document = doc.Create
        If DLJCType.IsActive = False Then
            DLJCType.Activate()
        End If
        Dim instSymbolMod As FamilyInstance = newSymbolMod.NewFamilyInstance(origin, DLJCType, level, StructuralType.Column)
        If instSymbolMod Is Nothing Then
            Return Nothing
        End If
        ' Each parameter is checked for Nothing before it is set, so a family that lacks one of
        ' them still gets the other.
        Dim paramreflevel As Parameter = instSymbolMod.Parameter(BuiltInParameter.UNHOSTED_HOST_ID_PARAM)

        Dim paramoffset As Parameter = instSymbolMod.Parameter(BuiltInParameter.FAMILY_LEVEL_OFFSET_PARAM)
        If paramreflevel IsNot Nothing Then
            paramreflevel.Set(level.Id)
        End If
        If paramoffset IsNot Nothing Then
            paramoffset.Set(offset)
        End If
        '=============转动===========================
        If angle = 0 Then

        Else
            ' The axis is a vertical line through origin's X and Y. Only its position and
            ' direction matter, so the Z span of 0 to 10 is arbitrary. RotateElement takes the
            ' angle in radians.
            Dim startP As XYZ = New XYZ(origin.X, origin.Y, 0)
            Dim endP As XYZ = New XYZ(origin.X, origin.Y, 10)
            Dim VerticalLine As Line = CreateLine(startP, endP)
            ElementTransformUtils.RotateElement(doc, instSymbolMod.Id, VerticalLine, angle)
        End If
        Return instSymbolMod.Id
    End Function
    ''' <summary>
    ''' Builds a family from a generic model template chosen by the host application's version
    ''' number and adds a blend between two triangles. It then loads the family into doc and closes
    ''' the family document without saving.
    ''' </summary>
    Public Shared Function NewTL(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal doc As Document) As Document
        Dim newFamilyDoc As Document = app.NewFamilyDocument("E:\RevitWELSAVIO\RevitWELSAVIO1.0\output\RFA\" & doc.Application.VersionNumber & "\公制常规模型.rft")
        Dim familydoclevel As Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(newFamilyDoc).First()
        ' The base triangle at Z 0 has corners (0,0), (0,5) and (5,5); the top triangle at Z 10
        ' has (0,0), (0,8) and (8,8), so the blend widens from legs of 5 to legs of 8.
        Dim CurveStartPoint1 As XYZ = New XYZ(0, 0, 0)
        Dim CurveEndPoint1 As XYZ = New XYZ(0, 5, 0)
        Dim CurveEndPoint2 As XYZ = New XYZ(5, 5, 0)
        Dim Path00 As Line = CreateLine(CurveStartPoint1, CurveEndPoint1)
        Dim Path01 As Line = CreateLine(CurveEndPoint1, CurveEndPoint2)
        Dim Path02 As Line = CreateLine(CurveEndPoint2, CurveStartPoint1)

        Dim CurveStartPoint2 As XYZ = New XYZ(0, 0, 10)
        Dim CurveEndPoint3 As XYZ = New XYZ(0, 8, 10)
        Dim CurveEndPoint4 As XYZ = New XYZ(8, 8, 10)
        Dim Path10 As Line = CreateLine(CurveStartPoint2, CurveEndPoint3)
        Dim Path11 As Line = CreateLine(CurveEndPoint3, CurveEndPoint4)
        Dim Path12 As Line = CreateLine(CurveEndPoint4, CurveStartPoint2)

        ' The family document is a separate document, so its changes need a transaction of their
        ' own.
        Dim tran As New Transaction(newFamilyDoc, "Everything")
        tran.Start()
        Dim PathcArrayProfile0 As CurveArray = New CurveArray
        Dim PathArrayProfile0 As CurveArrArray = New CurveArrArray

        PathcArrayProfile0.Append(CreateLine(CurveStartPoint1, CurveEndPoint1))
        'type b coordinates
        PathcArrayProfile0.Append(CreateLine(CurveEndPoint1, CurveEndPoint2))
        'type c coordinates
        PathcArrayProfile0.Append(CreateLine(CurveEndPoint2, CurveStartPoint1))

        PathArrayProfile0.Append(PathcArrayProfile0)

        Dim PathcArrayProfile1 As CurveArray = New CurveArray
        Dim PathArrayProfile1 As CurveArrArray = New CurveArrArray

        PathcArrayProfile1.Append(CreateLine(CurveStartPoint2, CurveEndPoint3))
        'type b coordinates
        PathcArrayProfile1.Append(CreateLine(CurveEndPoint3, CurveEndPoint4))
        'type c coordinates
        PathcArrayProfile1.Append(CreateLine(CurveEndPoint4, CurveStartPoint2))

        PathArrayProfile1.Append(PathcArrayProfile1)


        Dim Profile0 As SweepProfile = app.Create.NewCurveLoopsProfile(PathArrayProfile0)
        Dim Profile1 As SweepProfile = app.Create.NewCurveLoopsProfile(PathArrayProfile1)
        Dim StartSweepCurveStartPoint As XYZ = New XYZ(0, 0, 0)
        Dim StartSweepCurveEndPoint As XYZ = New XYZ(0, 20, 0)
        Dim StartSweepCurve As Curve = CreateLine(StartSweepCurveStartPoint, StartSweepCurveEndPoint)
        If StartSweepCurve Is Nothing Then
            Return Nothing
        End If
        Dim myNormalArray As XYZ = New XYZ(XYZ.BasisZ.X, XYZ.BasisZ.Y, XYZ.BasisZ.Z)
        Dim myPlane As Autodesk.Revit.DB.Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(myNormalArray, XYZ.Zero)
        Dim mySketchPlane As SketchPlane = SketchPlane.Create(newFamilyDoc, myPlane)
        ' NewBlend takes the top profile before the base profile; False as the first argument
        ' makes the blend a void rather than a solid. The sketch plane lies at Z 0 with an upward
        ' normal, matching the base triangle.
        Dim myBlend As Blend = newFamilyDoc.FamilyCreate.NewBlend(False, PathcArrayProfile1, PathcArrayProfile0, mySketchPlane)
        Dim newfamilytype As FamilyType = newFamilyDoc.FamilyManager.NewType("cs")

        ' The commit comes before LoadFamily so the blend and the new type are part of the family
        ' loaded into doc.
        tran.Commit()
        Dim newFamily As Family = newFamilyDoc.LoadFamily(doc, UIDocument.GetRevitUIFamilyLoadOptions)
        ' Passing False closes the family document without saving it, so only the copy loaded into
        ' doc remains.
        newFamilyDoc.Close(False)
        Return newFamilyDoc
    End Function
    ''' <summary>
    ''' Creates a dimension in the active view between two parallel straight grids, drawn offsetLen
    ''' beyond the chosen ends; StartOrEnd is the endpoint index, 0 for start and 1 for end. Returns
    ''' Nothing for curved or non-parallel grids, coincident dimension points, or a failed creation.
    ''' </summary>
    Public Shared Function NewGridDim(doc As Document, grid1 As Grid, grid2 As Grid, StartOrEnd1 As Integer, StartOrEnd2 As Integer, Optional offsetLen As Double = 5) As ElementId
        Dim dimensionLine As Line = Nothing
        Dim references As New ReferenceArray
        Dim newdimension As Dimension
        Dim gridLine1 As Line = TryCast(grid1.Curve, Line)
        Dim gridLine2 As Line = TryCast(grid2.Curve, Line)
        If gridLine1 Is Nothing OrElse gridLine2 Is Nothing Then
            Return Nothing
        End If
        Dim curveAngle = gridLine1.Direction.AngleTo(gridLine2.Direction)
        ' Both parallel and antiparallel directions pass, within the tolerance of
        ' GeometryMath.double_equals.
        If Not GeometryMath.double_equals(curveAngle, 0) AndAlso Not GeometryMath.double_equals(curveAngle, PI) Then
            Return Nothing
        End If
        Dim direction1 As XYZ = gridLine1.Direction
        ' With end 0 chosen, the direction is reversed so the offset still points away from the
        ' grid.
        If (StartOrEnd1 = 0) Then
            direction1 = -direction1
        End If
        Dim direction2 As XYZ = gridLine2.Direction
        If (StartOrEnd2 = 0) Then
            direction2 = -direction2
        End If
        Dim len1 As Double = offsetLen
        Dim len2 As Double = offsetLen
        ' Projecting vec12 onto direction1 shows which chosen end lies farther along the grids.
        ' That grid keeps offsetLen, and the other grid's offset grows by the projection so both
        ' dimension points line up. Example: ends (0,0) and (10,3), direction (0,1), offset 5: the
        ' projection of 3 gives points (0,8) and (10,8).
        Dim vec12 = grid2.Curve.GetEndPoint(StartOrEnd2) - grid1.Curve.GetEndPoint(StartOrEnd1)
        Dim angle As Double = direction1.AngleTo(vec12)
        If angle < PI / 2 Then
            len1 = len1 + Cos(angle) * grid2.Curve.GetEndPoint(StartOrEnd2).DistanceTo(grid1.Curve.GetEndPoint(StartOrEnd1))
        ElseIf angle > PI / 2 Then
            len2 = len2 + Abs(Cos(angle)) * grid2.Curve.GetEndPoint(StartOrEnd2).DistanceTo(grid1.Curve.GetEndPoint(StartOrEnd1))
        End If
        Dim line1P = grid1.Curve.GetEndPoint(StartOrEnd1) + direction1 * len1
        Dim line2P = grid2.Curve.GetEndPoint(StartOrEnd2) + direction2 * len2
        ' A dimension line needs two distinct points, so the function gives up when the two points
        ' are closer than GeometryMath.Precision2.
        If line1P.DistanceTo(line2P) < GeometryMath.Precision2 Then
            Return Nothing
        End If
        dimensionLine = GeometryClass.CreateLine(grid1.Curve.GetEndPoint(StartOrEnd1) + direction1 * len1, grid2.Curve.GetEndPoint(StartOrEnd2) + direction2 * len2)
        If dimensionLine Is Nothing Then
            Return Nothing
        End If
        Dim gridSelector = New AnalyticalModelSelector(grid1.Curve)
        gridSelector.CurveSelector = AnalyticalCurveSelector.WholeCurve
        ' The dimension references the two grid elements themselves.
        references.Append(New Reference(grid1))
        gridSelector = New AnalyticalModelSelector(grid2.Curve)
        gridSelector.CurveSelector = AnalyticalCurveSelector.StartPoint
        references.Append(New Reference(grid2))
        ' Any exception from NewDimension is caught and reported as Nothing.
        Try
            '开始创建尺寸标注
            newdimension = doc.Create.NewDimension(doc.ActiveView, dimensionLine, references)

        Catch ex As Exception
            Return Nothing
        End Try
        references.Clear()
        Return newdimension.Id
    End Function
End Class
