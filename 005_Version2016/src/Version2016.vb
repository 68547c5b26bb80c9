#Region "Imports directives"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
#End Region


''' <summary>
''' Contains functions whose Revit API form differs between Revit versions, implemented for Revit 2016.
''' </summary>
Public Class Version2016

    ''' <summary>
    ''' Returns the first element with the given name parameter or Nothing.
    ''' </summary>
    Public Shared Function GetElemParameter(elem As Element, PName As String) As Parameter
        Return elem.LookupParameter(PName)
    End Function

    ''' <summary>
    ''' Returns a list of all family types for a given family.
    ''' </summary>
    Public Shared Function GetFamilySymbols(fm As Family) As List(Of Element)
        Dim eList As New List(Of Element)
        For Each id As ElementId In fm.GetFamilySymbolIds()
            ' Each symbol is looked up in the family's own document, so the family must belong to
            ' a document.
            Dim e As Element = fm.Document.GetElement(id)
            eList.Add(e)
        Next

        Return eList
    End Function

    ''' <summary>
    ''' Returns a list of all family type Ids for a given family.
    ''' </summary>
    Public Shared Function GetFamilySymbolIds(fm As Family) As List(Of ElementId)
        Dim eList As New List(Of ElementId)
        For Each id As ElementId In fm.GetFamilySymbolIds()
            eList.Add(id)
        Next

        Return eList
    End Function

    ''' <summary>
    ''' Sets the selection to the elements with the given element Ids.
    ''' </summary>
    Public Shared Sub SetSelectElemIds(UIDoc As UIDocument, selectIds As List(Of ElementId))
        UIDoc.Selection.GetElementIds().Clear()
        UIDoc.Selection.SetElementIds(selectIds)
    End Sub

    ''' <summary>
    ''' Sets the selection to the element with the given element Id.
    ''' </summary>
    Public Shared Sub SetSelectElemId(UIDoc As UIDocument, Id As ElementId)
        Dim selectIDs As New List(Of ElementId)
        selectIDs.Add(Id)

        UIDoc.Selection.GetElementIds().Clear()
        UIDoc.Selection.SetElementIds(selectIDs)
    End Sub

    ''' <summary>
    ''' Returns the list of selected element Ids.
    ''' </summary>
    Public Shared Function GetSelectElemIds(UIDoc As UIDocument) As List(Of ElementId)
        Dim eList As List(Of ElementId)
        eList = UIDoc.Selection.GetElementIds()

        Return eList
    End Function

    ''' <summary>
    ''' Returns the list of selected elements.
    ''' </summary>
    Public Shared Function GetSelectElems(UIDoc As UIDocument) As List(Of Element)
        Dim eList As New List(Of Element)
        For Each id As ElementId In UIDoc.Selection.GetElementIds()
            ' Each element is taken from UIDoc.Document, so the selection is read against the
            ' active document.
            eList.Add(UIDoc.Document.GetElement(id))
        Next

        Return eList
    End Function

    ''' <summary>
    ''' Creates a new grid line and returns it.
    ''' </summary>
    Public Shared Function NewGrid(doc As Document, curve As Curve, Optional bMax As Boolean = True, Optional btm As Double = 0, Optional top As Double = 100) As Grid
        Dim grid As Grid = Nothing

        ' A grid is created only for a Line or an Arc. For any other curve type, grid is still
        ' Nothing when SetVerticalExtents is reached.
        If TypeOf curve Is Line Then
            grid = Grid.Create(doc, CType(curve, Line))
        ElseIf TypeOf curve Is Arc Then
            grid = Grid.Create(doc, CType(curve, Arc))
        End If

        Dim levels As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements()
        ' The seeds 9999 and -9999 are replaced by the lowest and highest level elevations. If no
        ' level is found, or the named levels are absent, btm and top are used for that end.
        Dim beta As Double = 9999
        Dim theta As Double = -9999
        If bMax Then
            For Each level As Level In levels
                beta = Math.Min(beta, level.Elevation)
                theta = Math.Max(theta, level.Elevation)
            Next
        Else
            For Each level As Level In levels
                ' Names must match exactly, so a level named differently leaves the seed value for
                ' that end.
                If level.Name = "B-L" Then
                    beta = level.Elevation
                End If
                If level.Name = "T-L" Then
                    theta = level.Elevation
                End If
            Next
        End If
        If beta = 9999 Then
            beta = btm
        End If
        If theta = -9999 Then
            theta = top
        End If

        ' The extents are padded by 15 at each end. For example, levels at 0 and 30 give extents
        ' of -15 to 45.
        beta -= 15
        theta += 15

        grid.SetVerticalExtents(beta, theta)


        Return grid
    End Function

    ''' <summary>
    ''' Maximizes the grid line from bottom to top of all levels.
    ''' </summary>
    Public Shared Sub ExtendToAllLevels(grid As Grid)
        grid.Maximize3DExtents()
    End Sub

    ''' <summary>
    ''' Creates a new text note and returns it.
    ''' </summary>
    Public Shared Function NewTextNote( _
    doc As Document, _
    view As View, _
    textT As TextNoteType, _
    origin As XYZ, _
    base As XYZ, _
    up As XYZ, _
    length As Double, _
    textAlign As TextAlignFlags, _
    strText As String _
    ) As TextNote
        Dim options As New TextNoteOptions()
        ' AngleOnPlaneTo returns the counterclockwise angle from the X axis, from 0 to 2 pi, so a
        ' base pointing below the X axis keeps its own rotation.
        options.Rotation = XYZ.BasisX.AngleOnPlaneTo(base, XYZ.BasisZ)
        options.HorizontalAlignment = If((textAlign And TextAlignFlags.TEF_ALIGN_LEFT) = TextAlignFlags.TEF_ALIGN_LEFT, HorizontalTextAlignment.Left, If((textAlign And TextAlignFlags.TEF_ALIGN_CENTER) = TextAlignFlags.TEF_ALIGN_CENTER, HorizontalTextAlignment.Center, HorizontalTextAlignment.Right))
        options.TypeId = textT.Id

        Dim myNote As TextNote = TextNote.Create(doc, view.Id, origin, strText, options)
        Return myNote
    End Function

    ''' <summary>
    ''' Returns the level plane reference.
    ''' </summary>
    Public Shared Function GetLevelPlaneReference(level As Level) As Reference
        Return level.GetPlaneReference()
    End Function

    ''' <summary>
    ''' Returns the reference plane.
    ''' </summary>
    Public Shared Function GetPlane(refPlane As ReferencePlane) As Plane
        Return refPlane.GetPlane()
    End Function

    ''' <summary>
    ''' Returns the curve of a specified BoundarySegment.
    ''' </summary>
    Public Shared Function GetBoundarySegmentCurve(b As BoundarySegment) As Curve
        Return b.GetCurve()
    End Function

    ''' <summary>
    ''' Returns the element Id of the associated element of a specified BoundarySegment.
    ''' </summary>
    Public Shared Function GetBoundarySegmentElemId(b As BoundarySegment) As ElementId
        Return b.ElementId
    End Function

    ''' <summary>
    ''' Returns the associated element of a specified BoundarySegment.
    ''' </summary>
    Public Shared Function GetBoundarySegmentElem(doc As Document, b As BoundarySegment) As Element
        Return doc.GetElement(b.ElementId)
    End Function

    ''' <summary>
    ''' Returns the new level.
    ''' </summary>
    Public Shared Function NewLevel(doc As Document, elevation As Double) As Level
        Dim createdLevel As Level = Level.Create(doc, elevation)

        Return createdLevel
    End Function

    ''' <summary>
    ''' Returns the Type of WallFoundationType.
    ''' </summary>
    Public Shared Function GetType_WallFoundationType() As Type
        Return GetType(WallFoundationType)
    End Function

    ''' <summary>
    ''' Returns the Type of WallFoundation.
    ''' </summary>
    Public Shared Function GetType_WallFoundation() As Type
        Return GetType(WallFoundation)
    End Function

    ''' <summary>
    ''' Returns true if the given element is a wall foundation type.
    ''' </summary>
    Public Shared Function IsWallFoundationType(elem As Element) As Boolean
        If TypeOf elem Is WallFoundationType Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns true if the given element is a wall foundation.
    ''' </summary>
    Public Shared Function IsWallFoundation(elem As Element) As Boolean
        If TypeOf elem Is WallFoundation Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns all wall foundation type Ids in the document.
    ''' </summary>
    Public Shared Function GetWallFoundationTypeIds(doc As Document) As List(Of ElementId)
        Return New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(WallFoundationType)).ToElementIds().ToList()
    End Function

    ''' <summary>
    ''' Returns all wall foundation types in the document.
    ''' </summary>
    Public Shared Function GetWallFoundationTypes(doc As Document) As List(Of Element)
        Return New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(WallFoundationType)).ToElements().ToList()
    End Function

    ''' <summary>
    ''' Returns all wall foundation Ids in the document.
    ''' </summary>
    Public Shared Function GetWallFoundationIds(doc As Document) As List(Of ElementId)
        Return New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(WallFoundation)).ToElementIds().ToList()
    End Function

    ''' <summary>
    ''' Returns all wall foundations in the document.
    ''' </summary>
    Public Shared Function GetWallFoundations(doc As Document) As List(Of Element)
        Return New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(WallFoundation)).ToElements().ToList()
    End Function

    ''' <summary>
    ''' Returns the associated wall Id of the given wall foundation.
    ''' </summary>
    Public Shared Function GetWallFoundationWallId(wallFoundation As Element) As ElementId
        Dim WallId As ElementId = Nothing

        ' Returns Nothing for any element that is not a WallFoundation, so callers must check the
        ' result before use.
        If TypeOf wallFoundation Is WallFoundation Then
            WallId = (CType(wallFoundation, WallFoundation)).WallId
        End If

        Return WallId
    End Function

    ''' <summary>
    ''' Returns the text note location point.
    ''' </summary>
    Public Shared Function GetTextNoteLocation(elem As Element) As XYZ
        ' Throws InvalidCastException if elem is not a TextNote.
        Dim textNote As TextNote = CType(elem, TextNote)
        ' Each internal coordinate is multiplied by 304.8; for example, X = 2.0 returns 609.6. The
        ' result is not in the same units as the input, so it must not be passed back to API calls
        ' that expect internal coordinates.
        Dim location As New XYZ(textNote.Coord.X * 304.8, textNote.Coord.Y * 304.8, textNote.Coord.Z * 304.8)
        Return location
    End Function

    ''' <summary>
    ''' Creates a new plane with a given normal and origin XYZ.
    ''' </summary>
    Public Shared Function CreateByNormalAndOrigin(normal As XYZ, origin As XYZ) As Plane
        Return New Plane(normal, origin)
    End Function

    ''' <summary>
    ''' Creates a new plane with a given normal and origin XYZ.
    ''' </summary>
    Public Shared Function NewPlane(normal As XYZ, origin As XYZ) As Plane
        Dim p As Plane = New Plane(normal, origin)
        Return p
    End Function

    ''' <summary>
    ''' Creates a new plane with a given closed CurveArray.
    ''' </summary>
    Public Shared Function NewPlane(doc As Document, curveloop As CurveArray) As Plane
        ' The curves in curveloop must lie in one plane for a plane to be derived from them.
        Dim p As Plane = doc.Application.Create.NewPlane(curveloop)
        Return p
    End Function

    ''' <summary>
    ''' Gets the Rebar Center Curves.
    ''' </summary>
    Public Shared Function GetCenterlineCurves(rebar As Rebar, adjustForSelfIntersection As Boolean, suppressHooks As Boolean, suppressBendRadius As Boolean, multiplanarOption As MultiplanarOption, barPositionIndex As Integer) As System.Collections.Generic.IList(Of Curve)
        Return rebar.GetCenterlineCurves(adjustForSelfIntersection, suppressHooks, suppressBendRadius, multiplanarOption)
    End Function

    ''' <summary>
    ''' Gets the Rectangle 
    ''' </summary>
    Public Shared Sub GetRectangle(UIDoc As UIDocument, ByRef Top As Double, ByRef Bottom As Double, ByRef Left As Double, ByRef Right As Double)
        ' The four values are copied out of MainWindowExtents through ByRef arguments, and nothing
        ' else is returned.
        Dim rect As Rectangle = UIDoc.Application.MainWindowExtents
        Top = rect.Top
        Bottom = rect.Bottom
        Left = rect.Left
        Right = rect.Right
    End Sub

    ''' <summary>
    ''' Gets the RebarShapeId from the Rebar object.
    ''' </summary>
    Public Shared Function RebarShapeId(rebar As Rebar) As ElementId
        Return rebar.RebarShapeId
    End Function

    ''' <summary>
    ''' Scales the rebars to the given box.
    ''' </summary>
    Public Shared Sub ScaleToBoxFor3D(rebar As Rebar, origin As XYZ, xVec As XYZ, yVec As XYZ, height As Double)
        rebar.ScaleToBoxFor3D(origin, xVec, yVec, height)
    End Sub

    ''' <summary>
    ''' Gets the Normal of the Rebar object.
    ''' </summary>
    Public Shared Function RebarNormal(rebar As Rebar) As XYZ
        Return rebar.Normal
    End Function

    ''' <summary>
    ''' Scales the rebars to the given box.
    ''' </summary>
    Public Shared Function ScaleToBox(rebar As Rebar, Origin As XYZ, xVert As XYZ, yVert As XYZ) As Rebar
        rebar.ScaleToBox(Origin, xVert, yVert)
        Return rebar
    End Function

    ''' <summary>
    ''' Sets the layout for the rebar instance.
    ''' </summary>
    Public Shared Function SetLayoutAsSingle(rebar As Rebar) As Rebar
        rebar.SetLayoutAsSingle()
        Return rebar
    End Function

    ''' <summary>
    ''' Sets the layout for the rebar instance.
    ''' </summary>
    Public Shared Function SetLayoutAsNumberWithSpacing(rebar As Rebar, BarNum As Integer, spacing As Double, barsOnNormalSide As Boolean, firstShow As Boolean, lastShow As Boolean) As Rebar
        rebar.SetLayoutAsNumberWithSpacing(BarNum, spacing, barsOnNormalSide, firstShow, lastShow)
        Return rebar
    End Function

    ''' <summary>
    ''' Sets the category visibility.
    ''' </summary>
    Public Shared Sub SetVisibility(ByRef v1 As View, cat As Category, b As Boolean)
        v1.SetVisibility(cat, b)
    End Sub

    ''' <summary>
    ''' Sets the RebarShapeId to the Rebar object.
    ''' </summary>
    Public Shared Sub SetRebarShapeId(eleId As ElementId, rebar As Rebar)
        rebar.RebarShapeId = eleId
    End Sub

    ''' <summary>
    ''' SetFloatingRectangle to the given DockablePaneProviderData.
    ''' </summary>
    Public Shared Sub SetFloatingRectangle(data As DockablePaneProviderData)
        ' The Rectangle arguments are left, top, right and bottom, so the initial floating pane
        ' spans 590 by 190.
        data.InitialState.SetFloatingRectangle(New Rectangle(10, 10, 600, 200))
    End Sub

    ''' <summary>
    ''' Gets the WallFoundation's STRUCTURAL_ELEVATION_AT_BOTTOM.
    ''' </summary>
    Public Shared Function GetWallFoundation_STRUCTURAL_ELEVATION_AT_BOTTOM(elem As Element) As Parameter
        ' Throws InvalidCastException if elem is not a WallFoundation.
        Dim wallFD As WallFoundation = CType(elem, WallFoundation)
        Return wallFD.Parameter(BuiltInParameter.STRUCTURAL_ELEVATION_AT_BOTTOM)
    End Function

    ''' <summary>
    ''' Gets the WallFoundationType's STRUCTURAL_FOUNDATION_THICKNESS.
    ''' </summary>
    Public Shared Function GetWallFoundationType_STRUCTURAL_FOUNDATION_THICKNESS(elem As Element) As Parameter
        ' Throws InvalidCastException if elem is not a WallFoundationType.
        Dim wallF As WallFoundationType = CType(elem, WallFoundationType)
        Return wallF.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS)
    End Function

    ''' <summary>
    ''' Returns a new ExtensibleStorageFilter.
    ''' </summary>
    Public Shared Function NewExtensibleStorageFilter(guid As System.Guid) As ElementQuickFilter
        Dim esf As New ExtensibleStorageFilter(guid)
        Return esf
    End Function

    ''' <summary>
    ''' Unjoin Geometry for the given element.
    ''' </summary>
    Public Shared Sub UnjoinGeometry(doc As Document, elem As Element)
        Try
            ' Instances whose category id is -2001320 have end joins disallowed at both ends, 0
            ' and 1, before unjoining. This removes end joins as well as geometry joins for them.
            If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = -2001320 Then
                StructuralFramingUtils.DisallowJoinAtEnd(CType(elem, FamilyInstance), 0)
                StructuralFramingUtils.DisallowJoinAtEnd(CType(elem, FamilyInstance), 1)
            End If

            ' Only geometry joins reported for elem are visited. Elements that are not joined to
            ' elem are untouched, apart from elem's own end joins above.
            Dim ids As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, elem)
            If ids.Count <> 0 Then
                For Each id As ElementId In ids
                    Dim e As Element = doc.GetElement(id)
                    If TypeOf e Is FamilyInstance AndAlso e.Category.Id.IntegerValue = -2001320 Then
                        StructuralFramingUtils.DisallowJoinAtEnd(CType(e, FamilyInstance), 0)
                        StructuralFramingUtils.DisallowJoinAtEnd(CType(e, FamilyInstance), 1)
                    End If
                    ' A failed unjoin for one pair is swallowed so the remaining joined elements
                    ' are still processed. An exception anywhere else ends the method silently and
                    ' leaves earlier unjoins in place.
                    Try
                        JoinGeometryUtils.UnjoinGeometry(doc, elem, e)
                    Catch ex2 As Exception
                        Dim i As Integer = 1
                    End Try
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unjoin Geometry for the given element.
    ''' </summary>
    Public Shared Sub UnjoinGeometry(doc As Document, elem As Element, isContainGirder As Boolean)
        Try
            ' When isContainGirder is False, end joins of instances in category -2001320 are left
            ' as they are, and only geometry joins are removed.
            If isContainGirder Then
                If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = -2001320 Then
                    StructuralFramingUtils.DisallowJoinAtEnd(CType(elem, FamilyInstance), 0)
                    StructuralFramingUtils.DisallowJoinAtEnd(CType(elem, FamilyInstance), 1)
                End If
            End If

            Dim ids As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, elem)
            If ids.Count <> 0 Then
                For Each id As ElementId In ids
                    Dim e As Element = doc.GetElement(id)
                    If isContainGirder Then
                        If TypeOf e Is FamilyInstance AndAlso e.Category.Id.IntegerValue = -2001320 Then
                            StructuralFramingUtils.DisallowJoinAtEnd(CType(e, FamilyInstance), 0)
                            StructuralFramingUtils.DisallowJoinAtEnd(CType(e, FamilyInstance), 1)
                        End If
                    End If
                    ' A failed unjoin for one pair is swallowed so the loop continues. Other
                    ' exceptions are caught by the outer handler and stop the method without
                    ' notice.
                    Try
                        JoinGeometryUtils.UnjoinGeometry(doc, elem, e)
                    Catch ex2 As Exception
                        Dim i As Integer = 1
                    End Try
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Join Geometry for the given element and collection.
    ''' </summary>
    Public Shared Sub JoinGeometry(doc As Document, elem As Element, col As Collection)
        Try
            ' End joins are re-allowed on elem even when col is empty, because this runs before
            ' the empty check.
            If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id.IntegerValue = -2001320 Then
                StructuralFramingUtils.AllowJoinAtEnd(CType(elem, FamilyInstance), 0)
                StructuralFramingUtils.AllowJoinAtEnd(CType(elem, FamilyInstance), 1)
            End If
            If col Is Nothing OrElse col.Count = 0 Then
                Return
            End If

            Dim id As ElementId
            For Each item As Object In col
                ' Every item in col must be an ElementId. Any other item throws outside the inner
                ' Try, so the outer handler ends the loop and the remaining items are never
                ' joined.
                id = CType(item, ElementId)
                ' The element itself is skipped by comparing integer ids, so col may contain
                ' elem's own id.
                If elem.Id.IntegerValue = id.IntegerValue Then
                    Continue For
                End If
                Dim e As Element = doc.GetElement(id)
                If TypeOf e Is FamilyInstance AndAlso e.Category.Id.IntegerValue = -2001320 Then
                    StructuralFramingUtils.AllowJoinAtEnd(CType(e, FamilyInstance), 0)
                    StructuralFramingUtils.AllowJoinAtEnd(CType(e, FamilyInstance), 1)
                End If

                Try
                    ' Pairs that are already joined are skipped rather than joined again, so
                    ' repeated calls with the same collection have no further effect.
                    If JoinGeometryUtils.AreElementsJoined(doc, elem, e) Then
                        Continue For
                    End If

                    JoinGeometryUtils.JoinGeometry(doc, elem, e)
                Catch ex2 As Exception
                    Dim i As Integer = 1
                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates tag for the given reabr.
    ''' </summary>
    Public Shared Function IndependentTagCreate(doc As Document, view As View, reabr As Element, poi As XYZ) As IndependentTag
        ' The tag is added by category with a leader and horizontal orientation. The view must be
        ' one in which reabr can be tagged.
        Dim tag As IndependentTag = doc.Create.NewTag(view, reabr, True, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, poi)
        Return tag
    End Function

    ''' <summary>
    ''' Sets the CutFillColor.
    ''' </summary>
    Public Shared Sub SetCutFillColor(ByRef o As OverrideGraphicSettings, color As Color)
        o.SetCutFillColor(color)
    End Sub

    ''' <summary>
    ''' Sets the ProjectionFillColor.
    ''' </summary>
    Public Shared Sub SetProjectionFillColor(ByRef o As OverrideGraphicSettings, color As Color)
        o.SetProjectionFillColor(color)
    End Sub

    ''' <summary>
    ''' Sets the ProjectionFillPatternId.
    ''' </summary>
    Public Shared Sub SetProjectionFillPatternId(ByRef o As OverrideGraphicSettings, fillpatternid As ElementId)
        o.SetProjectionFillPatternId(fillpatternid)
    End Sub

    ''' <summary>
    ''' Sets the CutFillPatternId.
    ''' </summary>
    Public Shared Sub SetCutFillPatternId(ByRef o As OverrideGraphicSettings, fillpatternid As ElementId)
        o.SetCutFillPatternId(fillpatternid)
    End Sub

    ''' <summary>
    ''' Sets the Background for FilledRegionType.
    ''' </summary>
    Public Shared Sub FilledRegionTypeBackground(ByRef f As FilledRegionType, b As Boolean)
        f.Background = CType(b, FilledRegionBackground)
    End Sub

    ''' <summary>
    ''' Sets the Color for FilledRegionType.
    ''' </summary>
    Public Shared Sub FilledRegionTypeColor(ByRef f As FilledRegionType, c As Color)
        f.Color = c
    End Sub

    ''' <summary>
    ''' Sets the FillPatternId for FilledRegionType.
    ''' </summary>
    Public Shared Sub FilledRegionTypeFillPatternId(ByRef f As FilledRegionType, eId As ElementId)
        f.FillPatternId = eId
    End Sub

    ''' <summary>
    ''' Returns a string identifying the version of Revit that was used to save the file.
    ''' </summary>
    Public Shared Function SavedInVersion(ByRef f As BasicFileInfo) As String
        Return f.SavedInVersion()
    End Function

    ''' <summary>
    ''' Erases the schema and the data every element holds for it.
    ''' </summary>
    Public Shared Sub EraseSchemaAndAllEntities(doc As Document, s As Schema)
        Schema.EraseSchemaAndAllEntities(s, False)
    End Sub

    ''' <summary>
    ''' Whether the parameter is of the type the callers name: the parameter type by name or number, or the storage type
    ''' by name ("Double", "1" for text, and so on).
    ''' </summary>
    Public Shared Function IsParameterType(p As Parameter, type As String) As Boolean
        Dim t As ParameterType = p.Definition.ParameterType
        Return t.ToString() = type OrElse CInt(t).ToString() = type OrElse p.StorageType.ToString() = type
    End Function
End Class
