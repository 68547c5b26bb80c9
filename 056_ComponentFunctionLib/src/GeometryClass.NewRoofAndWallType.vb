' Creates or reuses Revit element types (a family symbol built from a fixed family, roof, wall,
' foundation slab and slab edge types) and gives each a defined shape. Each function first
' collects the candidate types in the document by family name, so that a type whose name already
' exists is returned instead of duplicated. Otherwise it duplicates a template type and either
' sets size parameters or replaces its compound structure with one structural layer. Afterwards it
' clears or attaches the property entity handled by GetPropertyEntity, ClearProperty and
' AddProperty. Only CopyElementType opens its own transaction; the others modify doc directly and
' need a transaction opened by the caller.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass

Partial Public Class GeometryClass

    ''' <summary>
    ''' Widths arrive in millimetres and also form the type name, so the same five numbers always
    ''' map to the same symbol.
    ''' </summary>
    Shared Function NewHjdType2(ByVal doc As Document, ByVal uWidth As Integer, ByVal lWidth As Integer, ByVal dWidth As Integer, ByVal rWidth As Integer, ByVal dth As Integer, ByVal prefixName As String) As FamilySymbol

        Dim dFamily As Family = GetFamily(doc, "CX后浇带_倒梯形")

        Dim lst As List(Of Element) = RevitVersionClass.GetFamilySymbols(dFamily)

        ' A loaded family with no symbols cannot be duplicated, so its family document is opened,
        ' one type "HJD" is added in that document's own transaction, and the family is loaded
        ' back into doc before the list is read again.
        If lst.Count = 0 Then
            Dim doc2 As Document = doc.EditFamily(dFamily)

            If doc2 IsNot Nothing Then
                Dim fMgr As FamilyManager = doc2.FamilyManager
                Dim tFam As New Transaction(doc2, "NewType")
                tFam.Start()
                Dim newType As FamilyType = fMgr.NewType("HJD")
                tFam.Commit()

                Dim familyLoadOpt As New MeFamilyLoadOptions
                dFamily = doc2.LoadFamily(doc, familyLoadOpt)
                lst = RevitVersionClass.GetFamilySymbols(dFamily)
                ' Closed without saving: the change only has to reach doc through LoadFamily, not
                ' the family file.
                doc2.Close(False)
            End If
        End If

        Dim NewFamSymbol As FamilySymbol = Nothing
        Dim duplicateType As FamilySymbol = Nothing

        ' Example: prefixName "LB" with widths 300, 200, 400, 200 and depth 150 gives
        ' "LBHJD-300-200-400-200-150". uWidth appears only here; no parameter receives it.
        Dim newtName As String = prefixName & "HJD-" & uWidth & "-" & lWidth & "-" & dWidth & "-" & rWidth & "-" & dth

        ' The first symbol is the template for any new type, so lst must hold at least one symbol
        ' at this point.
        duplicateType = lst(0)
        For Each fs As FamilySymbol In lst
            ' An existing symbol with the same name is returned with its parameters unchanged. A
            ' property entity is attached only if it has none, so an earlier entity is never
            ' replaced.
            If fs.Name = newtName Then
                Dim pEntity As ExtensibleStorage.Entity = GetPropertyEntity(fs)
                If pEntity Is Nothing Then
                    If prefixName = "LB" Then
                        AddProperty(fs, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                        SetProperValue(fs, doc, "截面类型", "倒梯形")
                    ElseIf prefixName = "DB" Then
                        AddProperty(fs, GetEntity("底板后浇带", doc, Nothing, ""))
                        SetProperValue(fs, doc, "截面类型", "倒梯形")
                    End If
                End If

                Return fs

            End If
        Next

        ' Duplicate gives back an ElementType, and TryCast turns it into a FamilySymbol.
        NewFamSymbol = TryCast(duplicateType.Duplicate(newtName), FamilySymbol)

        ' Any parameter the family lacks is skipped by the Nothing checks that follow. The values
        ' are then still those copied from the template.
        Dim pm_lw As Parameter = RevitVersionClass.GetElemParameter(NewFamSymbol, "左侧宽")
        Dim pm_dw As Parameter = RevitVersionClass.GetElemParameter(NewFamSymbol, "底宽度")
        Dim pm_rw As Parameter = RevitVersionClass.GetElemParameter(NewFamSymbol, "右侧宽")
        Dim pm_dth As Parameter = RevitVersionClass.GetElemParameter(NewFamSymbol, "倒梯高度")

        If pm_lw IsNot Nothing Then
            ' Revit stores lengths in feet, so millimetres are divided by 304.8. For example, 200
            ' mm becomes about 0.656 ft.
            Dim lWidthft As Double = lWidth / 304.8
            pm_lw.Set(lWidthft)
        End If
        If pm_dw IsNot Nothing Then
            Dim dWidthft As Double = dWidth / 304.8
            pm_dw.Set(dWidthft)
        End If
        If pm_rw IsNot Nothing Then
            Dim rWidthft As Double = rWidth / 304.8
            pm_rw.Set(rWidthft)
        End If
        If pm_dth IsNot Nothing Then
            Dim dthft As Double = dth / 304.8
            pm_dth.Set(dthft)
        End If

        ' The duplicate inherits the template's entity, so it is cleared before the entity
        ' matching the prefix is added. Any prefix other than "LB" or "DB" leaves the new symbol
        ' with no entity.
        Dim pEntity1 As ExtensibleStorage.Entity = GetPropertyEntity(NewFamSymbol)
        If pEntity1 IsNot Nothing Then
            ClearProperty(NewFamSymbol)
        End If
        If prefixName = "LB" Then
            AddProperty(NewFamSymbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            SetProperValue(NewFamSymbol, doc, "截面类型", "倒梯形")
        ElseIf prefixName = "DB" Then
            AddProperty(NewFamSymbol, GetEntity("底板后浇带", doc, Nothing, ""))
            SetProperValue(NewFamSymbol, doc, "截面类型", "倒梯形")
        End If

        Return NewFamSymbol

    End Function
    ''' <summary>
    ''' Duplicates a basic roof type and gives it one structural layer of a fixed width in feet. The
    ''' overload below takes that width from the caller.
    ''' </summary>
    Shared Function NewRoofType(ByVal doc As Document) As RoofType
        Dim duplicateType As RoofType = Nothing
        Dim newRoof As RoofType = Nothing

        Dim prefixName As String = "WM"

        ' A VB Collection keyed by type name. The Contains check prevents the duplicate-key error
        ' that Add would raise when two types share a name.
        Dim lst As New Collection
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(RoofType))

        Dim e As Element
        For Each e In collector.ToElements()
            If e.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本屋顶" Then
                If Not lst.Contains(e.Name) Then lst.Add(e, e.Name)
            End If
        Next

        ' The code relies on this call setting newRoof, because the next line dereferences it.
        ElementTypeDuplicate(lst, Nothing, newRoof, prefixName, 1, "")
        Dim roofctulayeroftype As CompoundStructure = newRoof.GetCompoundStructure

        Dim ctulayerlst As New List(Of CompoundStructureLayer)
        Dim ctlayertop As New CompoundStructureLayer
        ctlayertop.Width = 0.00656#
        ctlayertop.Function = MaterialFunctionAssignment.Structure
        ctulayerlst.Add(ctlayertop)

        ' SetLayers replaces every existing layer with the single one built above. That makes
        ' index 0 the only valid choice for the structural material layer.
        roofctulayeroftype.SetLayers(ctulayerlst)
        roofctulayeroftype.StructuralMaterialIndex = 0

        newRoof.SetCompoundStructure(roofctulayeroftype)

        ' The entity copied from the template is removed and none is added, so the roof type
        ' carries no property entity.
        Dim pEntity As ExtensibleStorage.Entity = GetPropertyEntity(newRoof)
        If pEntity IsNot Nothing Then
            ClearProperty(newRoof)
        End If

        Return newRoof

    End Function

    ''' <summary>
    ''' Same steps as the overload above, but the layer width comes from width, which is in feet.
    ''' </summary>
    Shared Function NewRoofType(ByVal doc As Document, ByVal width As Double) As RoofType
        Dim duplicateType As RoofType = Nothing
        Dim newRoof As RoofType = Nothing

        Dim prefixName As String = "WM"

        Dim lst As New Collection
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(RoofType))

        Dim e As Element
        For Each e In collector.ToElements()
            If e.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本屋顶" Then
                If Not lst.Contains(e.Name) Then lst.Add(e, e.Name)
            End If
        Next

        ElementTypeDuplicate(lst, Nothing, newRoof, prefixName, 1, "")
        Dim roofctulayeroftype As CompoundStructure = newRoof.GetCompoundStructure

        Dim ctulayerlst As New List(Of CompoundStructureLayer)
        Dim ctlayertop As New CompoundStructureLayer
        ctlayertop.Width = width
        ctlayertop.Function = MaterialFunctionAssignment.Structure
        ctulayerlst.Add(ctlayertop)

        roofctulayeroftype.SetLayers(ctulayerlst)
        roofctulayeroftype.StructuralMaterialIndex = 0

        newRoof.SetCompoundStructure(roofctulayeroftype)

        Dim pEntity As ExtensibleStorage.Entity = GetPropertyEntity(newRoof)
        If pEntity IsNot Nothing Then
            ClearProperty(newRoof)
        End If

        Return newRoof

    End Function

    ''' <summary>
    ''' With bAddSuffix True, TypeName is passed to ElementTypeDuplicate. With False it is the exact
    ''' name: an existing type of that name is returned untouched, or else the first collected basic
    ''' wall is duplicated under it.
    ''' </summary>
    Shared Function NewWallType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, Optional ByVal bAddSuffix As Boolean = True) As WallType
        Dim lst As New Collection
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        For Each wt As WallType In collector.ToElements()
            If wt.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                If Not lst.Contains(wt.Name) Then lst.Add(wt, wt.Name)
            End If
        Next

        Dim pEntity As ExtensibleStorage.Entity = Nothing
        Dim newWall As WallType = Nothing

        ' Any exception inside this block, including lst(1) on an empty collection, makes the
        ' function return Nothing.
        Try

            If bAddSuffix = True Then
                ElementTypeDuplicate(lst, Nothing, newWall, TypeName, 1, "")
            Else
                If lst.Contains(TypeName) Then
                    newWall = lst(TypeName)
                    ' This early return skips both the layer rewrite and the entity clearing
                    ' below.
                    Return newWall
                Else
                    Dim duplicateType As WallType = lst(1)
                    newWall = duplicateType.Duplicate(TypeName)
                End If
            End If

            ' The wall keeps only one structural layer of the given width in feet.
            Dim roofctulayeroftype As CompoundStructure = newWall.GetCompoundStructure

            Dim ctulayerlst As New List(Of CompoundStructureLayer)
            Dim ctlayertop As New CompoundStructureLayer
            ctlayertop.Width = width
            ctlayertop.Function = MaterialFunctionAssignment.Structure
            ctulayerlst.Add(ctlayertop)

            roofctulayeroftype.SetLayers(ctulayerlst)
            roofctulayeroftype.StructuralMaterialIndex = 0

            newWall.SetCompoundStructure(roofctulayeroftype)

        Catch ex As Exception
            Return Nothing
        End Try

        pEntity = GetPropertyEntity(newWall)
        If pEntity IsNot Nothing Then
            ClearProperty(newWall)
        End If

        Return newWall
    End Function

    ''' <summary>
    ''' Unlike NewWallType, a wall type found by name still has its layers rewritten. A new one is
    ''' duplicated from the given type, not from the collected list.
    ''' </summary>
    Shared Function NewWallTypeByName(ByVal doc As Document, ByVal width As Double, ByVal TypeName As String, ByVal type As ElementType, ByVal zsName As String) As WallType
        Dim pEntity As ExtensibleStorage.Entity = Nothing
        Dim NewWallType As WallType = Nothing

        Dim lst As New Collection
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        For Each wt As WallType In collector.ToElements()
            If wt.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                If Not lst.Contains(wt.Name) Then lst.Add(wt, wt.Name)
            End If
        Next

        ' VB Collection keys compare without regard to case, so a name differing only in case
        ' counts as existing.
        If lst.Contains(TypeName) Then
            NewWallType = lst(TypeName)
        Else
            NewWallType = type.Duplicate(TypeName)
        End If

        Dim roofctulayeroftype As CompoundStructure = NewWallType.GetCompoundStructure

        Dim ctulayerlst As New List(Of CompoundStructureLayer)
        Dim ctlayertop As New CompoundStructureLayer
        ctlayertop.Width = width
        ctlayertop.Function = MaterialFunctionAssignment.Structure
        ctulayerlst.Add(ctlayertop)

        roofctulayeroftype.SetLayers(ctulayerlst)
        roofctulayeroftype.StructuralMaterialIndex = 0

        NewWallType.SetCompoundStructure(roofctulayeroftype)

        ' The entity is cleared first, so only the one chosen by zsName below remains. An
        ' unrecognised zsName leaves the type with none.
        pEntity = GetPropertyEntity(NewWallType)
        If pEntity IsNot Nothing Then
            ClearProperty(NewWallType)
        End If

        If zsName = "踢脚线" Then
            pEntity = GetEntity("踢脚线", doc, Nothing, "")
            AddProperty(NewWallType, pEntity)
        ElseIf zsName = "内墙面" Then
            pEntity = GetEntity("内墙面", doc, Nothing, "")
            AddProperty(NewWallType, pEntity)
            ' Only the "内墙面" and "墙裙" branches also set "依附墙体材质"; the "踢脚线" branch attaches the
            ' entity alone.
            SetPropertyValue(NewWallType, "依附墙体材质", "所有墙体通用", doc)
        ElseIf zsName = "墙裙" Then
            pEntity = GetEntity("墙裙", doc, Nothing, "")
            AddProperty(NewWallType, pEntity)
            SetPropertyValue(NewWallType, "依附墙体材质", "所有墙体通用", doc)
        End If

        Return NewWallType

    End Function

    ''' <summary>
    ''' Mirrors NewWallType for floor types of family "基础底板": same name handling, single structural
    ''' layer and Nothing on any exception.
    ''' </summary>
    Shared Function NewFoundationSlabType(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, Optional ByVal bAddSuffix As Boolean = True) As FloorType
        Dim lst As New Collection
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FloorType))
        For Each wt As FloorType In collector.ToElements()
            If wt.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基础底板" Then
                If Not lst.Contains(wt.Name) Then lst.Add(wt, wt.Name)
            End If
        Next

        Dim pEntity As ExtensibleStorage.Entity = Nothing
        Dim newSlab As FloorType = Nothing

        Try

            If bAddSuffix = True Then
                ElementTypeDuplicate(lst, Nothing, newSlab, TypeName, 1, "")
            Else
                If lst.Contains(TypeName) Then
                    newSlab = lst(TypeName)
                    Return newSlab
                Else
                    Dim duplicateType As FloorType = lst(1)
                    newSlab = duplicateType.Duplicate(TypeName)
                End If
            End If

            Dim roofctulayeroftype As CompoundStructure = newSlab.GetCompoundStructure

            Dim ctulayerlst As New List(Of CompoundStructureLayer)
            Dim ctlayertop As New CompoundStructureLayer
            ctlayertop.Width = width
            ctlayertop.Function = MaterialFunctionAssignment.Structure
            ctulayerlst.Add(ctlayertop)

            roofctulayeroftype.SetLayers(ctulayerlst)
            roofctulayeroftype.StructuralMaterialIndex = 0

            newSlab.SetCompoundStructure(roofctulayeroftype)

        Catch ex As Exception
            Return Nothing
        End Try

        pEntity = GetPropertyEntity(newSlab)
        If pEntity IsNot Nothing Then
            ClearProperty(newSlab)
        End If

        Return newSlab
    End Function

    '新建楼板边线类型 斜砖模
    Public Shared Function NewSlabEdgeType(ByVal doc As Document, ByVal duplicateType As SlabEdgeType, ByVal TypeName As String, ByVal width As Double) As SlabEdgeType
        Dim newEdgeType As SlabEdgeType = Nothing
        Dim Newty As FamilySymbol = Nothing
        Dim comTy As FamilySymbol = Nothing

        ' First finds the profile symbol to use. The first symbol of family "CX砖模" becomes the
        ' template, and one whose name equals TypeName is taken directly.
        Dim collector As New FilteredElementCollector(doc)

        collector.OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_ProfileFamilies)

        Dim ids As ICollection(Of ElementId) = collector.ToElementIds
        For Each id As ElementId In ids
            Dim doorty As FamilySymbol = TryCast(doc.GetElement(id), FamilySymbol)
            If doorty Is Nothing Then Continue For

            If doorty.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "CX砖模" Then
                If comTy Is Nothing Then comTy = doorty
                If TypeName.Equals(doorty.Name) Then Newty = doorty : Exit For
            End If
        Next

        ' If no profile has that name, one is duplicated from the template. This happens before
        ' the function may return an existing edge type below.
        If Newty Is Nothing AndAlso comTy IsNot Nothing Then
            Newty = comTy.Duplicate(TypeName)
        End If

        ' Without a template from the caller, the last edge type of family "楼板边缘" found in the
        ' loop is used. A type already named TypeName is returned at once.
        If duplicateType Is Nothing Then
            Dim collector2 As New FilteredElementCollector(doc)
            collector2.OfClass(GetType(SlabEdgeType))

            Dim ids2 As ICollection(Of ElementId) = collector2.ToElementIds
            For Each id As ElementId In ids2
                Dim doorty As SlabEdgeType = TryCast(doc.GetElement(id), SlabEdgeType)
                If doorty Is Nothing Then Continue For

                If doorty.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "楼板边缘" Then
                    duplicateType = doorty
                End If

                If TypeName.Equals(doorty.Name) Then
                    newEdgeType = doorty
                    Return newEdgeType
                End If

            Next
        End If

        ' Repeats the name check for a caller-supplied template, so an existing type named
        ' TypeName is returned instead of duplicated.
        If duplicateType IsNot Nothing Then
            For Each el As Element In New FilteredElementCollector(doc).OfClass(GetType(SlabEdgeType))
                If TypeName.Equals(el.Name) Then Return TryCast(el, SlabEdgeType)
            Next
        End If

        Try

            If duplicateType IsNot Nothing Then
                newEdgeType = TryCast(duplicateType.Duplicate(TypeName), SlabEdgeType)

                ' Points the new edge type's "轮廓" parameter at the chosen profile. This is skipped
                ' when either the parameter or the profile is missing.
                Dim prt As Parameter = RevitVersionClass.GetElemParameter(newEdgeType, "轮廓")
                If prt IsNot Nothing AndAlso Newty IsNot Nothing Then prt.Set(Newty.Id)

            End If

        Catch ex As Exception
            Return Nothing
        End Try


        ' The entity copied from the template is cleared, and no entity is added.
        Dim ptity As ExtensibleStorage.Entity = GetPropertyEntity(newEdgeType)
        If ptity IsNot Nothing Then
            ClearProperty(newEdgeType)
        End If


        Return newEdgeType
    End Function

    '新建类型函数
    Public Shared Function CopyElementType(ByVal doc As Document, ByVal duplicateType As ElementType, ByVal typeName As String) As ElementType
        ' Collects every element of the template's runtime class by name, so the copy logic can
        ' check which names are taken.
        If duplicateType Is Nothing Then Return Nothing

        Dim lst As New Collection

        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(duplicateType.GetType)

        For Each e As Element In collector.ToElements()
            If Not lst.Contains(e.Name) Then lst.Add(e, e.Name)
        Next

        Dim NewElementType As ElementType = Nothing
        ' Opens its own transaction, so it cannot be called while another transaction is open on
        ' doc.
        Dim t As New Transaction(doc, "Everything")
        t.Start()
        ElementTypeCopy(lst, duplicateType, NewElementType, typeName, 1, "")

        ' The template's property entity is attached to the new type, so the copy carries the same
        ' properties. In the other functions it is cleared instead.
        If Not NewElementType Is Nothing Then
            Dim pEntity As ExtensibleStorage.Entity = Nothing
            pEntity = GetPropertyEntity(duplicateType)
            AddProperty(NewElementType, pEntity)
        End If
        t.Commit()

        Return NewElementType
    End Function

End Class
