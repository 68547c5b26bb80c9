' Gives callers one fixed set of Shared members for Revit geometry, rebar, floors, tags, graphic
' overrides, filled regions, selection and units, so their code never names a version-specific
' implementation. Every member reads RevitVersion.Version at the moment of the call and passes the
' work to a member of that object, returning its result as is. This class keeps no fields, so the
' only shared state is whatever RevitVersion.Version holds. Calls may be made in any order as far
' as this class is concerned. ByRef parameters let the version layer write values back into the
' caller's variables.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

''' <summary>
''' Each member forwards to RevitVersion.Version, which decides how the call is made for the running
''' Revit version. Members here add no argument checks or exception handling, so exceptions from the
''' version layer reach the caller unchanged.
''' </summary>
Public Class RevitVersionClass
    ''' <summary>
    ''' The Plane goes to the caller exactly as the version layer produces it, with no conversion or
    ''' check in between. If the version layer yields Nothing, so does this member.
    ''' </summary>
    Public Shared Function GetSurface(face As Face) As Plane
        Return RevitVersion.Version.GetSurface(face)
    End Function

    ''' <summary>
    ''' The Double comes back in whatever units the version layer reports, with no conversion here.
    ''' Callers comparing it with other lengths must use those same units.
    ''' </summary>
    Public Shared Function BarDiameter(r As RebarBarType) As Double
        Return RevitVersion.Version.BarDiameter(r)
    End Function

    ''' <summary>
    ''' The result is typed Object. CreateRebarCoupler accepts such Objects as either data argument
    ''' and casts them to ReinforcementData, so a value from here can be passed straight there as
    ''' long as it holds that type.
    ''' </summary>
    Public Shared Function CreateRebarReinforcementData(rebarId As ElementId, iEnd As Integer) As Object
        Return RevitVersion.Version.CreateRebarReinforcementData(rebarId, iEnd)
    End Function

    ''' <summary>
    ''' Bridges an Object-typed signature to the typed version call. The inputs are cast, the error
    ''' is cast into a typed local, the call runs, and the local is copied back. For example, an
    ''' Object variable holding Nothing comes back holding a boxed RebarCouplerError.
    ''' </summary>
    Public Shared Function CreateRebarCoupler(doc As Document, typeId As ElementId, pFirstData As Object, pSecondData As Object, ByRef [error] As Object) As Object
        Dim couplerDoc As Document = doc
        Dim couplerTypeId As ElementId = typeId
        ' Both data arguments must be ReinforcementData or Nothing; any other type makes CType
        ' throw InvalidCastException before the coupler call is made.
        Dim firstData As ReinforcementData = CType(pFirstData, ReinforcementData)
        Dim secondData As ReinforcementData = CType(pSecondData, ReinforcementData)
        ' A caller may pass Nothing for error; it converts to the enum's zero value.
        Dim couplerError As RebarCouplerError = CType([error], RebarCouplerError)
        ' couplerError is a local. The version layer can change it only if its parameter is ByRef,
        ' and only the local's final value is copied back to the caller.
        Dim coupler As RebarCoupler = RevitVersion.Version.CreateRebarCoupler(couplerDoc, couplerTypeId, firstData, secondData, couplerError)
        ' This is written back only after the forwarded call returns, so if that call throws, the
        ' caller's error keeps its old value.
        [error] = couplerError
        ' The Object result holds a RebarCoupler or Nothing.
        Return coupler
    End Function

    Public Shared Function IsRebarFreeForm(r As Autodesk.Revit.DB.Structure.Rebar) As Boolean
        Return RevitVersion.Version.IsRebarFreeForm(r)
    End Function

    ''' <summary>
    ''' Returns the Parameter object itself, not its value, so callers read or set the diameter
    ''' through the Parameter API.
    ''' </summary>
    Public Shared Function GetRebarModelDIAMETER(barType As RebarBarType) As Parameter
        Return RevitVersion.Version.GetRebarModelDIAMETER(barType)
    End Function

    ''' <summary>
    ''' For this and every other ByRef object parameter in this class, changes to the same instance
    ''' always reach the caller. A replacement instance reaches the caller only if the forwarded
    ''' parameter is ByRef as well.
    ''' </summary>
    Public Shared Sub SetUnitsFormatMeters(ByRef f As FormatOptions)
        RevitVersion.Version.SetUnitsFormatMeters(f)
    End Sub

    ''' <summary>
    ''' This is a Sub, so callers learn of a failed load only if the version layer throws.
    ''' </summary>
    Public Shared Sub RevitLinkTypeLoad(linkType As RevitLinkType)
        RevitVersion.Version.RevitLinkTypeLoad(linkType)
    End Sub

    ''' <summary>
    ''' Both basis vectors come before the origin. All three arguments are XYZ, so swapping them at
    ''' a call site still compiles.
    ''' </summary>
    Public Shared Function CreateByOriginAndBasis(xVec As XYZ, yVec As XYZ, origin As XYZ) As Plane
        Dim newPlane As Plane = RevitVersion.Version.CreateByOriginAndBasis(xVec, yVec, origin)
        Return newPlane
    End Function

    ''' <summary>
    ''' This member takes only name, so any other option the caller needs must be set on the
    ''' returned object.
    ''' </summary>
    Public Shared Function ExternalDefinitionCreationOptions(name As String) As Autodesk.Revit.DB.ExternalDefinitionCreationOptions
        Return RevitVersion.Version.ExternalDefinitionCreationOptions(name)
    End Function

    ''' <summary>
    ''' Pairs with SetLeaderEnd on the same tag: a point read here can be adjusted and written back
    ''' there.
    ''' </summary>
    Public Shared Function GetLeaderEnd(doc As Document, resultTab As IndependentTag) As XYZ
        Return RevitVersion.Version.GetLeaderEnd(doc, resultTab)
    End Function

    Public Shared Function GetLeaderElbow(doc As Document, resultTab As IndependentTag) As XYZ
        ' This forwards to GetsLeaderElbow, whose spelling differs from this member's name.
        Return RevitVersion.Version.GetsLeaderElbow(doc, resultTab)
    End Function

    ''' <summary>
    ''' This is a Sub, so whether the new end took effect can be checked only by calling
    ''' GetLeaderEnd again.
    ''' </summary>
    Public Shared Sub SetLeaderEnd(doc As Document, resultTab As IndependentTag, LeaderEnd As XYZ)
        RevitVersion.Version.SetLeaderEnd(doc, resultTab, LeaderEnd)
    End Sub

    ''' <summary>
    ''' The elbow and the end are set through separate calls, and each call forwards only its own
    ''' point.
    ''' </summary>
    Public Shared Sub SetLeaderElbow(doc As Document, resultTab As IndependentTag, LeaderElbow As XYZ)
        RevitVersion.Version.SetLeaderElbow(doc, resultTab, LeaderElbow)
    End Sub

    ''' <summary>
    ''' No argument has a default, so every caller must supply slopedArrow and slope explicitly.
    ''' Here level comes before floorType, unlike NewFoundationSlab and NewFloor.
    ''' </summary>
    Public Shared Function NewSlab(doc As Document, profile As CurveArray, level As Level, floorType As FloorType, slopedArrow As Line, slope As Double, isStructural As Boolean) As Floor
        Return RevitVersion.Version.NewSlab(doc, profile, level, floorType, slopedArrow, slope, isStructural)
    End Function

    ''' <summary>
    ''' Returns only an id; callers resolve it to an element through a document themselves.
    ''' </summary>
    Public Shared Function TaggedLoaclElementid(tag As IndependentTag) As ElementId
        Return RevitVersion.Version.TaggedLoaclElementid(tag)
    End Function

    ''' <summary>
    ''' One of two overloads, which VB picks by argument count. This one passes a type string to
    ''' test against, while the one-argument form below leaves the whole test to the version layer.
    ''' </summary>
    Public Shared Function IsParameterType(p As Parameter, type As String) As Boolean
        Return RevitVersion.Version.IsParameterType(p, type)
    End Function

    Public Shared Function IsParameterType(p As Parameter) As Boolean
        Return RevitVersion.Version.IsParameterType(p)
    End Function

    ''' <summary>
    ''' Uses the same order as NewFloor plus a trailing normal, with floorType before level.
    ''' FloorType and Level are different types, so mixing up that order fails to compile.
    ''' </summary>
    Public Shared Function NewFoundationSlab(doc As Document, profile As CurveArray, floorType As FloorType, level As Level, [structural] As Boolean, normal As XYZ) As Floor
        Return RevitVersion.Version.NewFoundationSlab(doc, profile, floorType, level, [structural], normal)
    End Function

    Public Shared Function NewFloor(doc As Document, profile As CurveArray, floorType As FloorType, level As Level, [structural] As Boolean) As Floor
        Return RevitVersion.Version.NewFloor(doc, profile, floorType, level, [structural])
    End Function

    ''' <summary>
    ''' The document comes after the name here, the reverse of most members in this class. String
    ''' and Document differ in type, so a swap fails to compile.
    ''' </summary>
    Public Shared Function AddParameter(parameterName As String, fDoc As Document) As FamilyParameter
        Return RevitVersion.Version.AddParameter(parameterName, fDoc)
    End Function

    Public Shared Sub EraseSchemaAndAllEntities(doc As Document, s As Autodesk.Revit.DB.ExtensibleStorage.Schema)
        RevitVersion.Version.EraseSchemaAndAllEntities(doc, s)
    End Sub

    ''' <summary>
    ''' The argument order is the reverse of IsParameterType: the unit type string comes first and
    ''' the Parameter second.
    ''' </summary>
    Public Shared Function IsDefinitionUnitType(UnitType As String, p As Parameter) As Boolean
        Return RevitVersion.Version.IsDefinitionUnitType(UnitType, p)
    End Function

    Public Shared Sub SetFormatOptions(ByRef f As FormatOptions)
        RevitVersion.Version.SetFormatOptions(f)
    End Sub

    ''' <summary>
    ''' DimensionType is taken ByRef. A SpotDimensionType variable binds to the by-value overload
    ''' further down, because SpotDimensionType derives from DimensionType and VB picks the more
    ''' specific parameter type.
    ''' </summary>
    Public Shared Function GetUnitsFormatOptions(ByRef DimensionType As Autodesk.Revit.DB.DimensionType) As FormatOptions
        Return RevitVersion.Version.GetUnitsFormatOptions(DimensionType)
    End Function

    ''' <summary>
    ''' Overloads are chosen by declared type. A spot dimension type held in a variable typed
    ''' DimensionType binds to this ByRef overload, not the SpotDimensionType one.
    ''' </summary>
    Public Shared Sub SetUnitsFormatOptions(ByRef DimensionType As Autodesk.Revit.DB.DimensionType, f As FormatOptions)
        RevitVersion.Version.SetUnitsFormatOptions(DimensionType, f)
    End Sub

    ''' <summary>
    ''' Changes land on the OverrideGraphicSettings the caller holds. The caller must still apply
    ''' those settings to a view for them to show.
    ''' </summary>
    Public Shared Sub SetSurfaceBackgroundPatternVisible(ByRef o As OverrideGraphicSettings, b As Boolean)
        RevitVersion.Version.SetSurfaceBackgroundPatternVisible(o, b)
    End Sub

    ''' <summary>
    ''' The rules list is handed over as is; an empty list is passed on rather than rejected here.
    ''' </summary>
    Public Shared Sub SetRules(p As ParameterFilterElement, rules As IList(Of FilterRule))
        RevitVersion.Version.SetRules(p, rules)
    End Sub

    ''' <summary>
    ''' Callers can test this first and then read the association through
    ''' GetAssociatedGlobalParameter, which returns an ElementId.
    ''' </summary>
    Public Shared Function CanBeAssociatedWithGlobalParameters(p As Parameter) As Boolean
        Return RevitVersion.Version.CanBeAssociatedWithGlobalParameters(p)
    End Function

    Public Shared Function GetAssociatedGlobalParameter(p As Parameter) As ElementId
        Return RevitVersion.Version.GetAssociatedGlobalParameter(p)
    End Function

    Public Shared Sub SetProjectionFillPatternVisible(ByRef OverrideGraphic As OverrideGraphicSettings, b As Boolean)
        RevitVersion.Version.SetProjectionFillPatternVisible(OverrideGraphic, b)
    End Sub

    ''' <summary>
    ''' The path is a CurveLoop, not the CurveArray that the floor members take, so a floor profile
    ''' cannot be passed here without converting it.
    ''' </summary>
    Public Shared Function RailingCreate(doc As Document, CurveLoop As Autodesk.Revit.DB.CurveLoop, RailingType As Autodesk.Revit.DB.Architecture.RailingType, level As Level) As Autodesk.Revit.DB.Architecture.Railing
        Return RevitVersion.Version.RailingCreate(doc, CurveLoop, RailingType, level)
    End Function

    ''' <summary>
    ''' The result is typed Curve, so callers needing members of a more specific curve type must
    ''' cast it.
    ''' </summary>
    Public Shared Function EllipseCreate(center As XYZ, xRadius As Double, yRadius As Double, xAxis As XYZ, yAxis As XYZ) As Curve
        Return RevitVersion.Version.EllipseCreate(center, xRadius, yRadius, xAxis, yAxis)
    End Function

    ''' <summary>
    ''' Takes SpotDimensionType by value, unlike the DimensionType overloads above that take it
    ''' ByRef.
    ''' </summary>
    Public Shared Sub SetUnitsFormatOptions(ele As SpotDimensionType, f As FormatOptions)
        RevitVersion.Version.SetUnitsFormatOptions(ele, f)
    End Sub

    Public Shared Function GetUnitsFormatOptions(ele As SpotDimensionType) As FormatOptions
        Return RevitVersion.Version.GetUnitsFormatOptions(ele)
    End Function

    Public Shared Sub SetCategoryHidden(v As View, Cat As Category, visible As Boolean)
        RevitVersion.Version.SetCategoryHidden(v, Cat, visible)
    End Sub

    ''' <summary>
    ''' Lookup is by the PName string. When no such parameter exists, the caller gets whatever the
    ''' version layer returns, and no exception is added here.
    ''' </summary>
    Public Shared Function GetElemParameter(elem As Element, PName As String) As Parameter
        Return RevitVersion.Version.GetElemParameter(elem, PName)
    End Function

    ''' <summary>
    ''' Symbols come back typed as Element, so callers needing FamilySymbol members must cast.
    ''' GetFamilySymbolIds below returns only the ids.
    ''' </summary>
    Public Shared Function GetFamilySymbols(fm As Family) As List(Of Element)
        Return RevitVersion.Version.GetFamilySymbols(fm)
    End Function

    Public Shared Function GetFamilySymbolIds(fm As Family) As List(Of ElementId)
        Return RevitVersion.Version.GetFamilySymbolIds(fm)
    End Function

    ''' <summary>
    ''' Takes a whole list, while SetSelectElemId below takes a single id. Whether either one
    ''' replaces or adds to the current selection is decided by the version layer.
    ''' </summary>
    Public Shared Sub SetSelectElemIds(UIDoc As UIDocument, selectIds As List(Of ElementId))
        RevitVersion.Version.SetSelectElemIds(UIDoc, selectIds)
    End Sub

    Public Shared Sub SetSelectElemId(UIDoc As UIDocument, Id As ElementId)
        RevitVersion.Version.SetSelectElemId(UIDoc, Id)
    End Sub

    ''' <summary>
    ''' GetSelectElemIds and GetSelectElems both read the selection; the first returns ids and the
    ''' second returns elements.
    ''' </summary>
    Public Shared Function GetSelectElemIds(UIDoc As UIDocument) As List(Of ElementId)
        Return RevitVersion.Version.GetSelectElemIds(UIDoc)
    End Function

    Public Shared Function GetSelectElems(UIDoc As UIDocument) As List(Of Element)
        Return RevitVersion.Version.GetSelectElems(UIDoc)
    End Function

    ''' <summary>
    ''' AllFreeCurve is nested: an outer list of inner curve lists. Both levels pass through
    ''' unchanged.
    ''' </summary>
    Public Shared Function FreeCurveRebar(m_doc As Document, barType As RebarBarType, host As Element, AllFreeCurve As IList(Of IList(Of Curve))) As Autodesk.Revit.DB.Structure.Rebar
        Return RevitVersion.Version.FreeCurveRebar(m_doc, barType, host, AllFreeCurve)
    End Function

    ''' <summary>
    ''' These defaults are applied here, so callers that omit them get bMax True, btm 0 and top 100
    ''' from this member, whatever the version layer would default to.
    ''' </summary>
    Public Shared Function NewGrid(doc As Document, curve As Curve, Optional bMax As Boolean = True, Optional btm As Double = 0, Optional top As Double = 100) As Grid
        ' Optional defaults are compiled into each call site in VB. Changing the values in the
        ' signature therefore affects existing callers only once they are recompiled.
        Return RevitVersion.Version.NewGrid(doc, curve, bMax, btm, top)
    End Function

    Public Shared Sub ExtendToAllLevels(grid As Grid)
        RevitVersion.Version.ExtendToAllLevels(grid)
    End Sub

    ''' <summary>
    ''' There are nine positional arguments, and origin, base and up are all XYZ, so swapping any
    ''' two of them still compiles. Check that order at each call site.
    ''' </summary>
    Public Shared Function NewTextNote(doc As Document, view As View, textT As TextNoteType, origin As XYZ, base As XYZ, up As XYZ, length As Double, textAlign As TextAlignFlags, strText As String) As TextNote
        Return RevitVersion.Version.NewTextNote(doc, view, textT, origin, base, up, length, textAlign, strText)
    End Function

    Public Shared Function CreateDirectShape(doc As Document) As DirectShape
        ' This forwards to CreateElement; the version layer has no member named CreateDirectShape.
        Return RevitVersion.Version.CreateElement(doc)
    End Function

    ''' <summary>
    ''' type is declared as Element, so any element compiles here. systemTypeId and levelId are ids,
    ''' while type is passed as an object.
    ''' </summary>
    Public Shared Function CreateDuct(m_doc As Document, systemTypeId As ElementId, type As Element, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As MEPCurve
        Return RevitVersion.Version.CreateDuct(m_doc, systemTypeId, type, levelId, startPoint, endPoint)
    End Function

    Public Shared Function GetLevelPlaneReference(level As Level) As Reference
        Return RevitVersion.Version.GetLevelPlaneReference(level)
    End Function

    Public Shared Function GetPlane(refPlane As ReferencePlane) As Plane
        Return RevitVersion.Version.GetPlane(refPlane)
    End Function

    ''' <summary>
    ''' This and the next two members each read one thing from a BoundarySegment: its curve, its
    ''' element id, or the element itself.
    ''' </summary>
    Public Shared Function GetBoundarySegmentCurve(b As BoundarySegment) As Curve
        Return RevitVersion.Version.GetBoundarySegmentCurve(b)
    End Function

    Public Shared Function GetBoundarySegmentElemId(b As BoundarySegment) As ElementId
        Return RevitVersion.Version.GetBoundarySegmentElemId(b)
    End Function

    ''' <summary>
    ''' Needs doc, unlike GetBoundarySegmentElemId, because an id alone does not yield an Element.
    ''' </summary>
    Public Shared Function GetBoundarySegmentElem(doc As Document, b As BoundarySegment) As Element
        Return RevitVersion.Version.GetBoundarySegmentElem(doc, b)
    End Function

    ''' <summary>
    ''' elevation goes on with no unit conversion here.
    ''' </summary>
    Public Shared Function NewLevel(doc As Document, elevation As Double) As Level
        Return RevitVersion.Version.NewLevel(doc, elevation)
    End Function

    ''' <summary>
    ''' Returns the System.Type itself, so callers can filter or test by class without naming the
    ''' Revit class in their own code.
    ''' </summary>
    Public Shared Function GetType_WallFoundationType() As System.Type
        Return RevitVersion.Version.GetType_WallFoundationType()
    End Function

    Public Shared Function GetType_WallFoundation() As System.Type
        Return RevitVersion.Version.GetType_WallFoundation()
    End Function

    Public Shared Sub SetVisibility(ByRef v As View, cat As Category, b As Boolean)
        RevitVersion.Version.SetVisibility(v, cat, b)
    End Sub

    ''' <summary>
    ''' There are separate tests for the type element and the instance element; passing one does not
    ''' imply passing the other.
    ''' </summary>
    Public Shared Function IsWallFoundationType(elem As Element) As Boolean
        Return RevitVersion.Version.IsWallFoundationType(elem)
    End Function

    Public Shared Function IsWallFoundation(elem As Element) As Boolean
        Return RevitVersion.Version.IsWallFoundation(elem)
    End Function

    ''' <summary>
    ''' Ids and elements come in pairs: GetWallFoundationTypeIds with GetWallFoundationTypes, and
    ''' GetWallFoundationIds with GetWallFoundations.
    ''' </summary>
    Public Shared Function GetWallFoundationTypeIds(doc As Document) As List(Of ElementId)
        Return RevitVersion.Version.GetWallFoundationTypeIds(doc)
    End Function

    Public Shared Function GetWallFoundationTypes(doc As Document) As List(Of Element)
        Return RevitVersion.Version.GetWallFoundationTypes(doc)
    End Function

    Public Shared Function GetWallFoundationIds(doc As Document) As List(Of ElementId)
        Return RevitVersion.Version.GetWallFoundationIds(doc)
    End Function

    Public Shared Function GetWallFoundations(doc As Document) As List(Of Element)
        Return RevitVersion.Version.GetWallFoundations(doc)
    End Function

    ''' <summary>
    ''' Returns an ElementId, not the wall element; resolve it through a document to get the wall.
    ''' </summary>
    Public Shared Function GetWallFoundationWallId(wallFoundation As Element) As ElementId
        Return RevitVersion.Version.GetWallFoundationWallId(wallFoundation)
    End Function

    ''' <summary>
    ''' Normal comes before origin, the same order as CreateByNormalAndOrigin. Both are XYZ, so a
    ''' swap still compiles.
    ''' </summary>
    Public Shared Function NewPlane(normal As XYZ, origin As XYZ) As Plane
        Return RevitVersion.Version.NewPlane(normal, origin)
    End Function

    ''' <summary>
    ''' VB picks the overload by argument types: (XYZ, XYZ) selects the one above, and (Document,
    ''' CurveArray) selects this one.
    ''' </summary>
    Public Shared Function NewPlane(doc As Document, curveloop As CurveArray) As Plane
        Return RevitVersion.Version.NewPlane(doc, curveloop)
    End Function

    ''' <summary>
    ''' Three Booleans sit side by side and are forwarded in the same order. A call site that swaps
    ''' them compiles but changes the meaning.
    ''' </summary>
    Public Shared Function GetCenterlineCurves(rebar As Autodesk.Revit.DB.Structure.Rebar, adjustForSelfIntersection As Boolean, suppressHooks As Boolean, suppressBendRadius As Boolean, multiplanarOption As MultiplanarOption, barPositionIndex As Integer) As IList(Of Curve)
        Return RevitVersion.Version.GetCenterlineCurves(rebar, adjustForSelfIntersection, suppressHooks, suppressBendRadius, multiplanarOption, barPositionIndex)
    End Function

    ''' <summary>
    ''' The four bounds are outputs: whatever the version layer writes to them lands in the caller's
    ''' variables.
    ''' </summary>
    Public Shared Sub GetRectangle(UIDoc As UIDocument, ByRef Top As Double, ByRef Bottom As Double, ByRef Left As Double, ByRef Right As Double)
        RevitVersion.Version.GetRectangle(UIDoc, Top, Bottom, Left, Right)
    End Sub

    ''' <summary>
    ''' Returns a Rebar; callers should keep using the returned reference.
    ''' </summary>
    Public Shared Function ScaleToBox(rebar As Autodesk.Revit.DB.Structure.Rebar, Origin As XYZ, xVert As XYZ, yVert As XYZ) As Autodesk.Revit.DB.Structure.Rebar
        Return RevitVersion.Version.ScaleToBox(rebar, Origin, xVert, yVert)
    End Function

    Public Shared Function SetLayoutAsSingle(rebar As Autodesk.Revit.DB.Structure.Rebar) As Autodesk.Revit.DB.Structure.Rebar
        Return RevitVersion.Version.SetLayoutAsSingle(rebar)
    End Function

    ''' <summary>
    ''' BarNum, spacing and the three trailing Booleans are positional and forwarded in the same
    ''' order.
    ''' </summary>
    Public Shared Function SetLayoutAsNumberWithSpacing(rebar As Autodesk.Revit.DB.Structure.Rebar, BarNum As Integer, spacing As Double, barsOnNormalSide As Boolean, firstShow As Boolean, lastShow As Boolean) As Autodesk.Revit.DB.Structure.Rebar
        Return RevitVersion.Version.SetLayoutAsNumberWithSpacing(rebar, BarNum, spacing, barsOnNormalSide, firstShow, lastShow)
    End Function

    Public Shared Function RebarShapeId(rebar As Autodesk.Revit.DB.Structure.Rebar) As ElementId
        Return RevitVersion.Version.RebarShapeId(rebar)
    End Function

    ''' <summary>
    ''' Unlike ScaleToBox this member returns nothing, so any change shows only on the rebar passed
    ''' in.
    ''' </summary>
    Public Shared Sub ScaleToBoxFor3D(rebar As Autodesk.Revit.DB.Structure.Rebar, origin As XYZ, xVec As XYZ, yVec As XYZ, height As Double)
        RevitVersion.Version.ScaleToBoxFor3D(rebar, origin, xVec, yVec, height)
    End Sub

    Public Shared Function RebarNormal(rebar As Autodesk.Revit.DB.Structure.Rebar) As XYZ
        Return RevitVersion.Version.RebarNormal(rebar)
    End Function

    ''' <summary>
    ''' Callers use rebar-first order, as with RebarShapeId. Only the forwarded call reverses it,
    ''' and because Rebar and ElementId differ in type, a mistaken order fails to compile.
    ''' </summary>
    Public Shared Sub SetRebarShapeId(rebar As Autodesk.Revit.DB.Structure.Rebar, eleId As ElementId)
        ' The argument order flips here: the forwarded call takes the id first and the rebar
        ' second.
        RevitVersion.Version.SetRebarShapeId(eleId, rebar)
    End Sub

    Public Shared Sub SetFloatingRectangle(data As DockablePaneProviderData, application As UIControlledApplication)
        RevitVersion.Version.SetFloatingRectangle(data)
    End Sub

    ''' <summary>
    ''' This member takes the foundation instance, while the next one takes its type, matching the
    ''' instance and type tests above.
    ''' </summary>
    Public Shared Function GetWallFoundation_STRUCTURAL_ELEVATION_AT_BOTTOM(elem As Element) As Parameter
        Return RevitVersion.Version.GetWallFoundation_STRUCTURAL_ELEVATION_AT_BOTTOM(elem)
    End Function

    Public Shared Function GetWallFoundationType_STRUCTURAL_FOUNDATION_THICKNESS(elem As Element) As Parameter
        Return RevitVersion.Version.GetWallFoundationType_STRUCTURAL_FOUNDATION_THICKNESS(elem)
    End Function

    Public Shared Function CreateByNormalAndOrigin(normal As XYZ, origin As XYZ) As Plane
        Return RevitVersion.Version.CreateByNormalAndOrigin(normal, origin)
    End Function

    ''' <summary>
    ''' All three points are XYZ and are forwarded in the given order, so swapping two of them still
    ''' compiles.
    ''' </summary>
    Public Shared Function CreateByThreePoints(point1 As XYZ, point2 As XYZ, point3 As XYZ) As Plane
        Return RevitVersion.Version.CreateByThreePoints(point1, point2, point3)
    End Function

    ''' <summary>
    ''' Filters by schema Guid and returns a quick filter, which can be passed to a collector.
    ''' </summary>
    Public Shared Function NewExtensibleStorageFilter(guid As System.Guid) As ElementQuickFilter
        Return RevitVersion.Version.NewExtensibleStorageFilter(guid)
    End Function
    ''' <summary>
    ''' One of two overloads: (Document, View, Element, XYZ) selects this one, and the
    ''' seven-argument form below takes a view id and a Reference instead.
    ''' </summary>
    Public Shared Function IndependentTagCreate(doc As Document, view As View, ele As Element, poi As XYZ) As IndependentTag
        ' The Nothing initial value is replaced at once by the forwarded result, so it never
        ' reaches the caller.
        Dim tag As IndependentTag = Nothing
        tag = RevitVersion.Version.IndependentTagCreate(doc, view, ele, poi)
        Return tag
    End Function

    ''' <summary>
    ''' Cut and projection each have their own color and pattern-id setters here; setting one does
    ''' not set the other.
    ''' </summary>
    Public Shared Sub SetCutFillColor(ByRef o As OverrideGraphicSettings, color As Color)
        RevitVersion.Version.SetCutFillColor(o, color)
    End Sub

    Public Shared Sub SetProjectionFillColor(ByRef o As OverrideGraphicSettings, color As Color)
        RevitVersion.Version.SetProjectionFillColor(o, color)
    End Sub
    Public Shared Sub SetProjectionFillPatternId(ByRef o As OverrideGraphicSettings, fillpatternid As Autodesk.Revit.DB.ElementId)
        RevitVersion.Version.SetProjectionFillPatternId(o, fillpatternid)
    End Sub

    Public Shared Sub SetCutFillPatternId(ByRef o As OverrideGraphicSettings, fillpatternid As Autodesk.Revit.DB.ElementId)
        RevitVersion.Version.SetCutFillPatternId(o, fillpatternid)
    End Sub

    ''' <summary>
    ''' Foreground and background have separate setters: FilledRegionTypeColor and
    ''' FilledRegionTypeFillPatternId for the foreground, and FilledRegionBackgroundPatternId and
    ''' BackgroundPatternColor for the background.
    ''' </summary>
    Public Shared Sub FilledRegionTypeBackground(ByRef f As FilledRegionType, b As Boolean)
        RevitVersion.Version.FilledRegionTypeBackground(f, b)
    End Sub

    ''' <summary>
    ''' The version comes back as a String, so comparisons on it are textual unless the caller
    ''' parses it.
    ''' </summary>
    Public Shared Function SavedInVersion(ByRef f As BasicFileInfo) As String
        Return RevitVersion.Version.SavedInVersion(f)
    End Function

    Public Shared Sub FilledRegionTypeColor(ByRef f As FilledRegionType, c As Color)
        RevitVersion.Version.FilledRegionTypeColor(f, c)
    End Sub

    Public Shared Sub FilledRegionBackgroundPatternId(ByRef f As FilledRegionType, eId As ElementId)
        RevitVersion.Version.FilledRegionBackgroundPatternId(f, eId)
    End Sub

    Public Shared Sub BackgroundPatternColor(ByRef f As FilledRegionType, c As Color)
        RevitVersion.Version.BackgroundPatternColor(f, c)
    End Sub

    Public Shared Sub FilledRegionTypeFillPatternId(ByRef f As FilledRegionType, eId As ElementId)
        RevitVersion.Version.FilledRegionTypeFillPatternId(f, eId)
    End Sub

    ''' <summary>
    ''' ownerDBViewId is an id rather than a View, and the tag target is a Reference rather than an
    ''' Element, unlike the overload above.
    ''' </summary>
    Public Shared Function IndependentTagCreate(document As Document, ownerDBViewId As ElementId, referenceToTag As Reference, addLeader As Boolean, tagMode As TagMode, tagOrientation As TagOrientation, pnt As XYZ) As IndependentTag
        Return RevitVersion.Version.IndependentTagCreate(document, ownerDBViewId, referenceToTag, addLeader, tagMode, tagOrientation, pnt)
    End Function

    ''' <summary>
    ''' Which strings map to which ACADVersion, and what happens for an unknown string, is decided
    ''' entirely by the version layer.
    ''' </summary>
    Public Shared Function GetCADVersion(CadVersion As String) As ACADVersion
        Return RevitVersion.Version.GetCADVersion(CadVersion)
    End Function

    ''' <summary>
    ''' A two-argument call always selects this overload; the three-argument one below adds
    ''' isContainGirder.
    ''' </summary>
    Public Shared Sub UnjoinGeometry(doc As Document, elem As Element)
        RevitVersion.Version.UnjoinGeometry(doc, elem)
    End Sub

    Public Shared Function IsRebarShapeDriven(elem As Autodesk.Revit.DB.Structure.Rebar) As Boolean
        ' This forwards to GetIsRebarShapeDriven.
        Return RevitVersion.Version.GetIsRebarShapeDriven(elem)
    End Function
    ''' <summary>
    ''' Takes doc along with the rebar; callers can test IsRebarShapeDriven on the same rebar first.
    ''' </summary>
    Public Shared Function ComputeDrivingCurves(doc As Document, elem As Autodesk.Revit.DB.Structure.Rebar) As List(Of Curve)
        Return RevitVersion.Version.ComputeDrivingCurves(doc, elem)
    End Function

    Public Shared Sub UnjoinGeometry(doc As Document, elem As Element, isContainGirder As Boolean)
        RevitVersion.Version.UnjoinGeometry(doc, elem, isContainGirder)
    End Sub
    ''' <summary>
    ''' colInter is a VB Collection, which is untyped and 1-based, so its items' types are checked
    ''' only at run time.
    ''' </summary>
    Public Shared Sub JoinGeometry(doc As Document, elem As Element, colInter As Microsoft.VisualBasic.Collection)
        RevitVersion.Version.JoinGeometry(doc, elem, colInter)
    End Sub

    ''' <summary>
    ''' Takes any Element, so passing an element that is not a text note still compiles.
    ''' </summary>
    Public Shared Function GetTextNoteLocation(elem As Element) As XYZ
        Return RevitVersion.Version.GetTextNoteLocation(elem)
    End Function

    ''' <summary>
    ''' Reads the value that FilledRegionTypeColor sets, so a set-then-get round trip can confirm
    ''' the change.
    ''' </summary>
    Public Shared Function GetFilledRegionTypeColor(ByRef f As FilledRegionType) As Color
        Return RevitVersion.Version.GetFilledRegionTypeColor(f)
    End Function
End Class
