' Builds or reuses Revit family types for post-cast strip cross-sections named by their
' dimensions. Each method looks up one named family in the project. If the family has no types, it
' adds one in the family editor and reloads the family so there is a template to copy. It then
' builds a type name from the dimensions and a category prefix, reuses a type with that exact name
' or duplicates the first type under it, and attaches the property entity chosen by the flag or
' prefix. Last, it writes the dimension parameters, dividing millimetres by 304.8 to get Revit's
' internal feet and turning degrees into radians.
Imports Autodesk.Revit.DB
Imports CADLib.Common
Imports CADLib.Math
Imports GraphicsMathLib
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class GeometryClass

    ''' <summary>
    ''' 根据十字形后浇带族参数创建后浇带族实例参数
	''' bLBQHJD表示是否是梁板墙后浇带，否则是底板后浇带
    ''' </summary>
    ''' <param name="doc">当前Revit文档</param>
    ''' <param name="zjk">总截宽</param>
    ''' <param name="jg1">截高1</param>
    ''' <param name="jg2">截高2</param>
    ''' <param name="jk1">截宽1</param>
    ''' <returns>十字形后浇带族类型</returns>
    ''' <remarks></remarks>
    Public Shared Function NewHjdType5(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer, ByVal jg2 As Integer, ByVal jk1 As Integer, ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol

        ' The family is found by its display name, so every later step depends on that family
        ' already being loaded in the document.
        Dim fmy As Family = GetFamily(doc, "十字形后浇带")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmy)
        ' The implicit Integer-to-String conversion keeps the raw millimetre value, which is what
        ' goes into the type name below.
        Dim jg1Str As String = jg1
        Dim jg2Str As String = jg2
        ' A negative height is read as a fraction of the host thickness and kept as text, e.g. jg1
        ' = -3 gives "h/3" both in the type name and in the description parameter.
        If jg1 < 0 Then jg1Str = "h/" & -jg1
        If jg2 < 0 Then jg2Str = "h/" & -jg2

        ' With zero types there is nothing to duplicate, so the family is opened for editing and
        ' one type named "HJD" is added. Reloading the family then gives the project a symbol at
        ' index 0 to serve as the template.
        If symbols.Count = 0 Then
            Dim _familyDoc As Document = doc.EditFamily(fmy)
            If Not _familyDoc Is Nothing Then
                Dim _familyManager As FamilyManager = _familyDoc.FamilyManager
                ' FamilyManager.NewType changes the family document, and Revit only allows that
                ' inside an open transaction on that document.
                Dim tFam As New Transaction(_familyDoc, "Everything")
                tFam.Start()
                Dim _type As FamilyType = _familyManager.NewType("HJD")
                tFam.Commit()
                Dim loadopt As New MeFamilyLoadOptions()
                ' LoadFamily returns the reloaded project family, and fmy is reassigned so that
                ' GetFamilySymbols below lists the new type.
                fmy = _familyDoc.LoadFamily(doc, loadopt)
            End If
            ' The edited copy is closed without saving; the new type already reached the project
            ' through LoadFamily.
            _familyDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fmy)
        End If
        Dim symbol1 As FamilySymbol = Nothing
        Dim symbol2 As FamilySymbol = Nothing
        ' The name encodes every input, so repeated calls with the same values map to one shared
        ' type. Example: zjk = 800, jg1 = -2, jg2 = 300, jk1 = 400, hjdLx = 1 gives
        ' "B-HJD*800*h/2*300*400".
        Dim typeName As String = "HJD*" & zjk & "*" & jg1Str & "*" & jg2Str & "*" & jk1
        ' A hjdLx outside 0 to 4 matches no case and leaves the name without a prefix.
        Select Case hjdLx
            Case 0
                typeName = "L-" & typeName
            Case 1
                typeName = "B-" & typeName
            Case 2
                typeName = "Q-" & typeName
            Case 3
                typeName = "DB-" & typeName
            Case 4
                typeName = "JCL-" & typeName
        End Select
        ' The first symbol of the family is the template copied when no type with the wanted name
        ' exists.
        symbol2 = symbols.Item(0)
        ' The loop does not exit on a match, so symbol1 ends up as the last symbol whose name is
        ' equal to typeName.
        For Each symbol As FamilySymbol In symbols
            If symbol.Name = typeName Then
                Dim propertyEntity = GetPropertyEntity(symbol)
                ' A type that already exists gets the property entity and section type only when
                ' it has no entity yet. An entity that is already there is left as it is.
                If propertyEntity Is Nothing Then
                    If bLBQHJD = True Then
                        AddProperty(symbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        AddProperty(symbol, GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    SetProperValue(symbol, doc, "截面类型", "十字形")
                End If
                symbol1 = symbol
            End If
        Next
        ' The conversion runs after the name is built, so the name keeps millimetres while the
        ' parameter gets feet as text, e.g. 300 becomes about 0.984. A zero height stays "0".
        If jg1 > 0 Then jg1Str = jg1 / 304.8
        If jg2 > 0 Then jg2Str = jg2 / 304.8
        ' The duplicate may carry over the template's entity, so it is cleared first. This leaves
        ' only the entity for the category chosen by bLBQHJD.
        If symbol1 Is Nothing Then
            symbol1 = TryCast(symbol2.Duplicate(typeName), FamilySymbol)
            Dim Entity = GetPropertyEntity(symbol1)
            If Not Entity Is Nothing Then
                ClearProperty(symbol1)
            End If
            If bLBQHJD = True Then
                AddProperty(symbol1, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                AddProperty(symbol1, GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            SetProperValue(symbol1, doc, "截面类型", "十字形")
        End If

        ' The parameters are written to reused and new types alike, so a reused type is reset to
        ' these values. Lengths go from millimetres to feet, e.g. zjk = 800 gives about 2.625.
        Call GetElemParameter(symbol1, "总截宽").Set(zjk / 304.8)
        ' The description parameters take strings, holding "h/n", a value in feet written as text,
        ' or "0".
        Call GetElemParameter(symbol1, "截高1_描述").Set(jg1Str)
        Call GetElemParameter(symbol1, "截高2_描述").Set(jg2Str)
        Call GetElemParameter(symbol1, "截宽1").Set(jk1 / 304.8)

        Return symbol1

    End Function

    ''' <summary>
    ''' 根据十字形下沉后浇带族参数创建后浇带族实例参数
    ''' bLBQHJD表示是否是梁板墙后浇带，否则是底板后浇带
    ''' </summary>
    ''' <param name="doc">当前Revit文档</param>
    ''' <param name="zjk">总截宽</param>
    ''' <param name="jg1">截高1</param>
    ''' <param name="jg2">截高2</param>
    ''' <param name="jk1">截宽1</param>
    ''' <returns>十字形下沉后浇带族类型</returns>
    ''' <remarks></remarks>
    Public Shared Function NewHjdType6(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer, ByVal jg2 As Integer,
                                       ByVal jk1 As Integer, ByVal jk2 As Integer, ByVal jk3 As Integer,
                                       ByVal txg As Integer, ByVal pd As Double,
                                       ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol

        ' The flow is the same as in NewHjdType5, against the sunken cross-shaped family, with
        ' three more widths, a trapezoid height and a slope.
        Dim fmy As Family = GetFamily(doc, "十字形下沉后浇带")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmy)
        Dim jg1Str As String = jg1
        Dim jg2Str As String = jg2
        If jg1 < 0 Then jg1Str = "h/" & -jg1
        If jg2 < 0 Then jg2Str = "h/" & -jg2

        If symbols.Count = 0 Then
            Dim _familyDoc As Document = doc.EditFamily(fmy)
            If Not _familyDoc Is Nothing Then
                Dim _familyManager As FamilyManager = _familyDoc.FamilyManager
                Dim tFam As New Transaction(_familyDoc, "Everything")
                tFam.Start()
                Dim _type As FamilyType = _familyManager.NewType("HJD")
                tFam.Commit()
                Dim loadopt As New MeFamilyLoadOptions()
                fmy = _familyDoc.LoadFamily(doc, loadopt)
            End If
            _familyDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fmy)
        End If
        Dim symbol1 As FamilySymbol = Nothing
        Dim symbol2 As FamilySymbol = Nothing
        ' The slope pd is a Double and is written with its default string form, so 1.5 gives
        ' "...*1.5". Values that differ only after rounding still give different type names.
        Dim typeName As String = "HJD*" & zjk & "*" & jg1Str & "*" & jg2Str & "*" & jk1 & "*" & jk2 & "*" & jk3 & "*" & txg & "*" & pd
        Select Case hjdLx
            Case 0
                typeName = "L-" & typeName
            Case 1
                typeName = "B-" & typeName
            Case 2
                typeName = "Q-" & typeName
            Case 3
                typeName = "DB-" & typeName
            Case 4
                typeName = "JCL-" & typeName
        End Select
        symbol2 = symbols.Item(0)
        For Each symbol As FamilySymbol In symbols
            If symbol.Name = typeName Then
                Dim propertyEntity = GetPropertyEntity(symbol)
                If propertyEntity Is Nothing Then
                    If bLBQHJD = True Then
                        AddProperty(symbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        AddProperty(symbol, GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    ' The section-type value marks these types as the sunken cross shape, unlike
                    ' the plain cross shape in NewHjdType5.
                    SetProperValue(symbol, doc, "截面类型", "十字形下沉")
                End If
                symbol1 = symbol
            End If
        Next
        ' Only positive heights become feet here; the "h/n" text from above is kept for negative
        ' inputs.
        If jg1 > 0 Then jg1Str = jg1 / 304.8
        If jg2 > 0 Then jg2Str = jg2 / 304.8
        If symbol1 Is Nothing Then
            symbol1 = TryCast(symbol2.Duplicate(typeName), FamilySymbol)
            Dim Entity = GetPropertyEntity(symbol1)
            If Not Entity Is Nothing Then
                ClearProperty(symbol1)
            End If
            If bLBQHJD = True Then
                AddProperty(symbol1, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                AddProperty(symbol1, GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            SetProperValue(symbol1, doc, "截面类型", "十字形下沉")
        End If

        ' Widths and the trapezoid height are divided by 304.8 to go from millimetres to feet
        ' before they are stored.
        Call GetElemParameter(symbol1, "总截宽").Set(zjk / 304.8)
        Call GetElemParameter(symbol1, "截高1_描述").Set(jg1Str)
        Call GetElemParameter(symbol1, "截高2_描述").Set(jg2Str)
        Call GetElemParameter(symbol1, "截宽1").Set(jk1 / 304.8)
        Call GetElemParameter(symbol1, "截宽2").Set(jk2 / 304.8)
        Call GetElemParameter(symbol1, "梯形高").Set(txg / 304.8)
        ' The slope comes in as degrees and is stored in radians, e.g. pd = 45 gives about 0.7854.
        Call GetElemParameter(symbol1, "坡度").Set(pd / 180 * Math.PI)

        Return symbol1

    End Function


    ''' <summary>
    ''' 根据内角下沉后浇带族参数创建后浇带族实例参数
    ''' bLBQHJD表示是否是梁板墙后浇带，否则是底板后浇带
    ''' </summary>
    ''' <param name="doc">当前Revit文档</param>
    ''' <param name="zjk">总截宽</param>
    ''' <param name="jg1">截高1</param>
    ''' <param name="jk1">截宽1</param>
    ''' <param name="jk2">截宽2</param>
    ''' <returns>内角下沉后浇带族类型</returns>
    ''' <remarks></remarks>
    Public Shared Function NewHjdType7(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer,
                                       ByVal jk1 As Integer, ByVal jk2 As Integer,
                                       ByVal txg As Integer, ByVal pd As Double,
                                       ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol

        ' This method has the same structure but only one height, for the inner-corner sunken
        ' family.
        Dim fmy As Family = GetFamily(doc, "内角下沉后浇带")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmy)
        Dim jg1Str As String = jg1

        If jg1 < 0 Then jg1Str = "h/" & -jg1

        If symbols.Count = 0 Then
            Dim _familyDoc As Document = doc.EditFamily(fmy)
            If Not _familyDoc Is Nothing Then
                Dim _familyManager As FamilyManager = _familyDoc.FamilyManager
                Dim tFam As New Transaction(_familyDoc, "Everything")
                tFam.Start()
                Dim _type As FamilyType = _familyManager.NewType("HJD")
                tFam.Commit()
                Dim loadopt As New MeFamilyLoadOptions()
                fmy = _familyDoc.LoadFamily(doc, loadopt)
            End If
            _familyDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fmy)
        End If
        Dim symbol1 As FamilySymbol = Nothing
        Dim symbol2 As FamilySymbol = Nothing
        ' The "NJHJD" stem keeps these type names apart from the other shapes when the same
        ' dimensions are used.
        Dim typeName As String = "NJHJD" & "*" & zjk & "*" & jg1Str & "*" & jk1 & "*" & jk2 & "*" & txg & "*" & pd
        Select Case hjdLx
            Case 0
                typeName = "L-" & typeName
            Case 1
                typeName = "B-" & typeName
            Case 2
                typeName = "Q-" & typeName
            Case 3
                typeName = "DB-" & typeName
            Case 4
                typeName = "JCL-" & typeName
        End Select
        symbol2 = symbols.Item(0)
        For Each symbol As FamilySymbol In symbols
            If symbol.Name = typeName Then
                Dim propertyEntity = GetPropertyEntity(symbol)
                If propertyEntity Is Nothing Then
                    If bLBQHJD = True Then
                        AddProperty(symbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        AddProperty(symbol, GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    SetProperValue(symbol, doc, "截面类型", "内角下沉")
                End If
                symbol1 = symbol
            End If
        Next
        ' As in the other methods, the name is already built, so only the parameter text switches
        ' to feet.
        If jg1 > 0 Then jg1Str = jg1 / 304.8

        If symbol1 Is Nothing Then
            symbol1 = TryCast(symbol2.Duplicate(typeName), FamilySymbol)
            Dim Entity = GetPropertyEntity(symbol1)
            If Not Entity Is Nothing Then
                ClearProperty(symbol1)
            End If
            If bLBQHJD = True Then
                AddProperty(symbol1, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                AddProperty(symbol1, GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            ' The section type recorded on new types is the inner-corner sunken shape.
            SetProperValue(symbol1, doc, "截面类型", "内角下沉")
        End If

        ' This shape has no second height, so only one description parameter is written.
        Call GetElemParameter(symbol1, "总截宽").Set(zjk / 304.8)
        Call GetElemParameter(symbol1, "截高1_描述").Set(jg1Str)
        Call GetElemParameter(symbol1, "截宽1").Set(jk1 / 304.8)
        Call GetElemParameter(symbol1, "截宽2").Set(jk2 / 304.8)
        Call GetElemParameter(symbol1, "梯形高").Set(txg / 304.8)
        ' The degrees are turned into radians in the same way as in NewHjdType6.
        Call GetElemParameter(symbol1, "坡度").Set(pd / 180 * Math.PI)

        Return symbol1

    End Function

    ''' <summary>
    ''' 根据外角下沉后浇带族参数创建后浇带族实例参数
    ''' bLBQHJD表示是否是梁板墙后浇带，否则是底板后浇带
    ''' </summary>
    ''' <param name="doc">当前Revit文档</param>
    ''' <param name="zjk">总截宽</param>
    ''' <param name="jg1">截高1</param>
    ''' <param name="jk1">截宽1</param>
    ''' <param name="jk2">截宽2</param>
    ''' <returns>外角下沉后浇带族类型</returns>
    ''' <remarks></remarks>
    Public Shared Function NewHjdType8(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer,
                                       ByVal jk1 As Integer, ByVal jk2 As Integer,
                                       ByVal txg As Integer, ByVal pd As Double,
                                       ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol

        ' This method matches NewHjdType7 step for step but targets the outer-corner sunken
        ' family.
        Dim fmy As Family = GetFamily(doc, "外角下沉后浇带")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmy)
        Dim jg1Str As String = jg1

        If jg1 < 0 Then jg1Str = "h/" & -jg1

        If symbols.Count = 0 Then
            Dim _familyDoc As Document = doc.EditFamily(fmy)
            If Not _familyDoc Is Nothing Then
                Dim _familyManager As FamilyManager = _familyDoc.FamilyManager
                Dim tFam As New Transaction(_familyDoc, "Everything")
                tFam.Start()
                Dim _type As FamilyType = _familyManager.NewType("HJD")
                tFam.Commit()
                Dim loadopt As New MeFamilyLoadOptions()
                fmy = _familyDoc.LoadFamily(doc, loadopt)
            End If
            _familyDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fmy)
        End If
        Dim symbol1 As FamilySymbol = Nothing
        Dim symbol2 As FamilySymbol = Nothing
        ' The "WJHJD" stem separates outer-corner types from inner-corner types that have
        ' identical dimensions.
        Dim typeName As String = "WJHJD" & "*" & zjk & "*" & jg1Str & "*" & jk1 & "*" & jk2 & "*" & txg & "*" & pd
        Select Case hjdLx
            Case 0
                typeName = "L-" & typeName
            Case 1
                typeName = "B-" & typeName
            Case 2
                typeName = "Q-" & typeName
            Case 3
                typeName = "DB-" & typeName
            Case 4
                typeName = "JCL-" & typeName
        End Select
        symbol2 = symbols.Item(0)
        For Each symbol As FamilySymbol In symbols
            If symbol.Name = typeName Then
                Dim propertyEntity = GetPropertyEntity(symbol)
                If propertyEntity Is Nothing Then
                    If bLBQHJD = True Then
                        AddProperty(symbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        AddProperty(symbol, GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    SetProperValue(symbol, doc, "截面类型", "外角下沉")
                End If
                symbol1 = symbol
            End If
        Next
        ' A positive height turns into feet text, and a negative one keeps its "h/n" form.
        If jg1 > 0 Then jg1Str = jg1 / 304.8

        If symbol1 Is Nothing Then
            symbol1 = TryCast(symbol2.Duplicate(typeName), FamilySymbol)
            Dim Entity = GetPropertyEntity(symbol1)
            If Not Entity Is Nothing Then
                ClearProperty(symbol1)
            End If
            If bLBQHJD = True Then
                AddProperty(symbol1, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                AddProperty(symbol1, GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            ' The section type recorded on new types is the outer-corner sunken shape.
            SetProperValue(symbol1, doc, "截面类型", "外角下沉")
        End If

        ' Lengths are written in feet and the slope in radians, as in the other sunken shapes.
        Call GetElemParameter(symbol1, "总截宽").Set(zjk / 304.8)
        Call GetElemParameter(symbol1, "截高1_描述").Set(jg1Str)
        Call GetElemParameter(symbol1, "截宽1").Set(jk1 / 304.8)
        Call GetElemParameter(symbol1, "截宽2").Set(jk2 / 304.8)
        Call GetElemParameter(symbol1, "梯形高").Set(txg / 304.8)
        Call GetElemParameter(symbol1, "坡度").Set(pd / 180 * Math.PI)

        Return symbol1

    End Function


    ''' <summary>
    ''' 根据矩形后浇带族参数创建后浇带族实例参数
	''' prefixName为LB表示梁板墙后浇带,为DB表示底板后浇带
    ''' </summary>
    ''' <param name="doc">当前Revit文档</param>
    ''' <param name="width">底宽度</param>
    ''' <param name="prefixName">类型标识</param>
    ''' <returns>矩形后浇带族类型</returns>
    ''' <remarks></remarks>
    Public Shared Function NewHjdType1(ByVal doc As Document, ByVal width As Integer, ByVal prefixName As String) As FamilySymbol
        ' The rectangular family is treated the same way, except the category comes from a text
        ' prefix instead of a Boolean.
        Dim fmy As Family = GetFamily(doc, "CX后浇带_矩形")
        Dim symbols As List(Of Element) = RevitVersionClass.GetFamilySymbols(fmy)
        ' With zero types, a template type is added and the family is reloaded, just as in the
        ' shaped variants.
        If symbols.Count = 0 Then
            Dim _familyDoc As Document = doc.EditFamily(fmy)
            If Not _familyDoc Is Nothing Then
                Dim _familyManager As FamilyManager = _familyDoc.FamilyManager
                Dim tFam As New Transaction(_familyDoc, "Everything")
                tFam.Start()
                Dim _type As FamilyType = _familyManager.NewType("HJD")
                tFam.Commit()
                Dim loadopt As New MeFamilyLoadOptions()
                fmy = _familyDoc.LoadFamily(doc, loadopt)
            End If
            _familyDoc.Close(False)
            symbols = RevitVersionClass.GetFamilySymbols(fmy)
        End If
        Dim symbol1 As FamilySymbol = Nothing
        Dim symbol2 As FamilySymbol = Nothing
        ' Example: prefixName "LB" and width 800 give "LBHJD-800"; there is no separator between
        ' the prefix and "HJD".
        Dim typeName As String = prefixName & "HJD" & "-" & width
        symbol2 = symbols.Item(0)
        For Each symbol As FamilySymbol In symbols
            If symbol.Name = typeName Then
                Dim propertyEntity = GetPropertyEntity(symbol)
                If propertyEntity Is Nothing Then
                    ' A prefix other than "LB" or "DB" attaches no entity and sets no section
                    ' type.
                    If prefixName = "LB" Then
                        AddProperty(symbol, GetEntity("梁板墙后浇带", doc, Nothing, ""))
                        SetProperValue(symbol, doc, "截面类型", "矩形")
                    ElseIf prefixName = "DB" Then
                        AddProperty(symbol, GetEntity("底板后浇带", doc, Nothing, ""))
                        SetProperValue(symbol, doc, "截面类型", "矩形")
                    End If
                End If
                ' A matching type is returned at once, and its width parameter is not rewritten.
                ' The width encoded in the name is what identifies it.
                Return symbol
            End If
        Next
        ' Only a newly duplicated type gets its width set from the argument.
        symbol1 = TryCast(symbol2.Duplicate(typeName), FamilySymbol)
        ' When the family has no such parameter, this is Nothing and the width step is skipped.
        Dim p1 As Parameter = GetElemParameter(symbol1, "底宽度")
        If Not p1 Is Nothing Then
            Dim dblWidth As Double = width / 304.8
            p1.Set(dblWidth)
        End If
        ' Any entity copied from the template is removed, so only the one chosen by the prefix is
        ' attached.
        Dim Entity = GetPropertyEntity(symbol1)
        If Not Entity Is Nothing Then
            ClearProperty(symbol1)
        End If
        If prefixName = "LB" Then
            AddProperty(symbol1, GetEntity("梁板墙后浇带", doc, Nothing, ""))
            SetProperValue(symbol1, doc, "截面类型", "矩形")
        ElseIf prefixName = "DB" Then
            AddProperty(symbol1, GetEntity("底板后浇带", doc, Nothing, ""))
            SetProperValue(symbol1, doc, "截面类型", "矩形")
        End If
        ' The returned type is the new duplicate; an existing match was already returned inside
        ' the loop.
        Return symbol1

    End Function


End Class
