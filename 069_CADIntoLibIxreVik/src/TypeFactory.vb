' Creates or reuses Revit element types and places family instances. The family-symbol methods
' share one path: find the family by name and throw if it is missing, seed a first type in the
' family editor when the family has none, key the family's symbols by name in a VB Collection,
' then either return the type whose name already matches or duplicate the first symbol under the
' new name. Beam types also get a width-by-height suffix and their b and h parameters set. Types
' created this way have their property entity from RevitDBOClass cleared before they are returned.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitLibIxreVik
Imports RevitGeometryLib.GeometryOperation
Imports GraphicsMathLib.Unit


Public Class TypeFactory

    ''' <summary>
    ''' Scans every Family element in the document and returns the first whose name matches exactly,
    ''' or Nothing when none does or the document has no families.
    ''' </summary>
    Private Shared Function getFamily(ByVal m_doc As Document, ByVal familyName As String) As Family
        Dim fam As Family = Nothing
        Dim col As FilteredElementCollector = New FilteredElementCollector(m_doc)
        col.OfClass(GetType(Family))
        Dim fams As IList(Of Element) = col.ToElements
        Dim famNames As List(Of String) = New List(Of String)
        If (Not (fams) Is Nothing) _
                    AndAlso (fams.Count <> 0) Then
            For Each theFam As Family In fams
                famNames.Add(theFam.Name)
                If (theFam.Name = familyName) Then
                    fam = theFam
                    Exit For

                End If

            Next

        End If

        Return fam

    End Function
    

    ''' <summary>
    ''' Returns the conduit type named newName when the document already has one, unchanged;
    ''' otherwise duplicates from the first type in the collection.
    ''' </summary>
    Public Shared Function NewConduitType(ByVal m_doc As Document, ByVal typeName As String,
                                         ByVal newName As String) As ConduitType

        Dim FilterType As FilteredClass(Of ConduitType) = New FilteredClass(Of ConduitType)
        Dim newType As ConduitType = Nothing
        Dim col As Collection = FilterType.getSystemTypeCol(m_doc)
        If col.Contains(newName) Then
            newType = col.Item(newName)
            Return newType
        End If

        ' Conduit types carry no size, so the suffix is always the literal "(0x0)".
        Dim suffix As String = "(" & 0 & "x" & 0 & ")"
        RevitCPUClass.ElementTypeDuplicate(col, col.Item(1), newType, newName, 1, suffix)

        Return newType

    End Function

    ''' <summary>
    ''' Builds the type under its plain name, or through ElementTypeDuplicate when bAddSuffix is
    ''' set; unlike NewBeamType, the family is looked up through CreateDetailElement.GetFamily
    ''' rather than getFamily.
    ''' </summary>
    Public Shared Function NewFamilySymbol(ByVal m_doc As Document, ByVal familyName As String, ByVal TypeName As String, Optional bAddSuffix As Boolean = False) As FamilySymbol
        Dim fam As Family = CreateDetailElement.GetFamily(m_doc, familyName)
        Dim msg As String
        If fam Is Nothing Then
            msg = "根据'" & familyName & "'找不到对应的族类型"
            Throw New System.Exception(msg)

        End If

        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)
        ' A family with no symbols cannot be duplicated from, so one type named TypeName is added
        ' in the family editor and the family is reloaded into m_doc; the reload has to happen
        ' before the family document is closed without saving, and the symbols are then read
        ' again.
        If symbols.Count = 0 Then
            Dim newDoc As Document = m_doc.EditFamily(fam)
            If newDoc IsNot Nothing Then
                Dim famManager As FamilyManager = newDoc.FamilyManager
                Dim newType As FamilyType = famManager.NewType(TypeName)
                fam = newDoc.LoadFamily(m_doc)
            End If
            newDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fam)
        End If
        Dim FamSymbols As Collection = New Collection
        ' Collection.Add uses the type name as key, so Contains and Item(name) below look types up
        ' by name, and Item(1) is the first symbol because the Collection is 1-based.
        For Each item As FamilySymbol In symbols
            FamSymbols.Add(item, item.Name)

        Next
        Dim newInstance As FamilySymbol = Nothing
        Dim newTypeName As String = TypeName
        If bAddSuffix Then
            RevitCPUClass.ElementTypeDuplicate(FamSymbols, Nothing, newInstance, TypeName, 1, "")
        Else
            '当不加后缀时，如果已经存在相应的类型就直接返回
            If FamSymbols.Contains(newTypeName) Then
                newInstance = FamSymbols.Item(newTypeName)
                Return newInstance
            End If
            '当不加后缀，且没有重名的时候，创建新的类型
            newInstance = CType(FamSymbols.Item(1), FamilySymbol).Duplicate(newTypeName)

        End If

        If newInstance Is Nothing Then
            Return Nothing
        End If

        ' Runs only for a type reached through the suffix or duplicate path, clearing any property
        ' entity it carries before it is handed back.
        Dim dboEntity As Entity = RevitDBOClass.GetPropertyEntity(newInstance)
        If dboEntity IsNot Nothing Then
            RevitDBOClass.ClearProperty(newInstance)
        End If
        Return newInstance

    End Function

    ''' <summary>
    ''' Runs the same lookup and empty-family seeding as NewFamilySymbol but creates no type of its
    ''' own beyond that seed; it only reports whether TypeName exists and, if so, hands that symbol
    ''' back through reElem.
    ''' </summary>
    Public Shared Function IsContainFamilySymbol(ByVal m_doc As Document, ByVal familyName As String, ByVal TypeName As String, Optional ByRef reElem As Element = Nothing) As Boolean
        Dim fam As Family = CreateDetailElement.GetFamily(m_doc, familyName)
        Dim msg As String
        If fam Is Nothing Then
            msg = "根据'" & familyName & "'找不到对应的族类型"
            Throw New System.Exception(msg)

        End If

        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)
        If symbols.Count = 0 Then
            Dim newDoc As Document = m_doc.EditFamily(fam)
            If newDoc IsNot Nothing Then
                Dim famManager As FamilyManager = newDoc.FamilyManager
                Dim newType As FamilyType = famManager.NewType(TypeName)
                fam = newDoc.LoadFamily(m_doc)
            End If
            newDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fam)
        End If
        Dim FamSymbols As Collection = New Collection
        For Each item As FamilySymbol In symbols
            FamSymbols.Add(item, item.Name)

        Next

        If FamSymbols.Contains(TypeName) Then
            reElem = FamSymbols.Item(TypeName)
            Return True
        Else
            Return False
        End If

    End Function





    ''' <summary>
    ''' B and H go through CovertToMilliMeters and are rounded to whole millimetres, so fractional
    ''' sizes are lost and both the type name and the b and h values use the rounded numbers.
    ''' </summary>
    Public Shared Function NewBeamType(ByVal m_doc As Document, ByVal familyName As String,
                                       ByVal TypeName As String, ByVal B As Double, ByVal H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol
        '梁尺寸只支持整数  不支持小数输入 
        Dim fam As Family = getFamily(m_doc, familyName)
        If fam Is Nothing Then
            Throw New System.Exception("根据'" & familyName & "'找不到对应的族类型")
        End If


        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)

        If symbols.Count = 0 Then
            Dim newDoc As Document = m_doc.EditFamily(fam)
            If newDoc IsNot Nothing Then
                Dim famManager As FamilyManager = newDoc.FamilyManager
                Dim newType As FamilyType
                Dim typename1 As String = TypeName
                ' With bAddSuffix the seed type is named TypeName & "1", so it does not take the
                ' plain base name.
                If bAddSuffix Then typename1 = typename1 & "1"
                newType = famManager.NewType(typename1)
                fam = newDoc.LoadFamily(m_doc)
            End If
            newDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fam)
        End If

        Dim FamSymbols As Collection = New Collection
        For Each item As FamilySymbol In symbols
            FamSymbols.Add(item, item.Name)

        Next

        Dim newName As String
        Dim dboEntity As Entity = Nothing
        Dim newInstance As FamilySymbol = Nothing

        Dim w As Integer
        Dim h1 As Integer

        ' The 0.0001 nudges values that land just below a whole number before the implicit Integer
        ' conversion rounds them: 299.99996 becomes 300.00006 and rounds to 300, giving suffix
        ' "(300x600)" for a 600 height, and a base name of KL gives KL(300x600).
        w = GraphicsMathLib.Unit.CovertToMilliMeters(B) + 0.0001
        h1 = GraphicsMathLib.Unit.CovertToMilliMeters(H) + 0.0001
        Dim suffix As String = "(" & w & "x" & h1 & ")"

        newName = TypeName & suffix
        If bAddSuffix Then
            ' In the suffix path the name is built by ElementTypeDuplicate from TypeName and the
            ' size suffix, not from newName.
            RevitCPUClass.ElementTypeDuplicate(FamSymbols, Nothing, newInstance, TypeName, 1, suffix)
        Else
            ' '判断包含不包含
            If FamSymbols.Contains(newName) = True Then
                newInstance = FamSymbols.Item(newName)

                dboEntity = RevitDBOClass.GetPropertyEntity(newInstance)
                If dboEntity IsNot Nothing Then
                    RevitDBOClass.ClearProperty(newInstance)
                End If
                Return newInstance
            End If
            newInstance = CType(FamSymbols.Item(1), FamilySymbol).Duplicate(newName)

        End If

        If newInstance Is Nothing Then
            Return Nothing
        End If

        ' Revit stores lengths internally in feet, so millimetres are divided by 304.8: 300 mm is
        ' set as about 0.984.
        RevitVersionClass.GetElemParameter(newInstance, "b").Set(w / 304.8)
        RevitVersionClass.GetElemParameter(newInstance, "h").Set(h1 / 304.8)

        dboEntity = RevitDBOClass.GetPropertyEntity(newInstance)
        If dboEntity IsNot Nothing Then
            RevitDBOClass.ClearProperty(newInstance)

        End If
        Return newInstance

    End Function

    ''' <summary>
    ''' Places the symbol at pt on the given level as structural framing of unknown type, then
    ''' rotates it about pt by angle; if creation returns Nothing, no rotation is tried and Nothing
    ''' is returned.
    ''' </summary>
    Public Shared Function NewFamilyInstance(ByVal m_doc As Document, ByVal type As FamilySymbol, ByVal pt As XYZ, _
                             ByVal angle As Double, ByVal level As Level) As FamilyInstance

        Dim newInstance As FamilyInstance = Nothing
        newInstance = m_doc.Create.NewFamilyInstance(pt, type, level, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)
        If newInstance IsNot Nothing Then
            ComponentFunctionLib.GeometryClass.RotateElement(m_doc, newInstance, angle, pt)
        End If
        Return newInstance

    End Function

    Public Shared Sub ConnectWG(ByVal wgInstance As FamilyInstance, ByVal zgConduit As Conduit)


    End Sub

End Class
