' Gets a project family type for a beam decoration, a scaffold or one of five post-pour strip
' section families, creating it when needed. Each method first looks up a fixed family with
' GetFamily. If that family has no types, it opens the family for editing, adds one type in a
' family-document transaction, loads the family back into doc and re-reads its types. It then
' builds a type name from the requested sizes, reuses a type with that name or duplicates an
' existing one under it, and writes lengths converted from millimetres to feet and angles from
' degrees to radians. Finally it clears or attaches the RevitDBOClass property entity on the type.
Imports System.Math

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.ExtensibleStorage

Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.DB.Architecture

Imports GraphicsMathLib.Unit
Imports GraphicsMathLib.BasicFunction
Imports CadLib.BasicDrawing
Imports CadLib.CadClass

Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitElevationFunctionClass

Imports RevitDevHelper.Commands

Imports Forms = System.Windows.Forms

Partial Public Class GeometryClass

    ''' <summary>
    ''' Returns a decoration type whose name ends in a "(BxH)" millimetre label, with its "b" and
    ''' "h" parameters set to those rounded sizes. On a new or renamed copy, any property entity
    ''' copied along with the type is removed, so the result carries no attached properties.
    ''' </summary>
    Public Shared Function NewDecorateBeamType(ByVal doc As Document, ByVal TypeName As String, ByVal B As Double, ByVal H As Double, Optional ByVal bAddSuffix As Boolean = True) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "CX梁装饰")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        ' A family with no types cannot be duplicated from, so one type is added inside the family
        ' document and the family is reloaded. When bAddSuffix is set, the seed type is named
        ' TypeName followed by "1".
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim NewFamType As String = TypeName
                If bAddSuffix Then NewFamType = NewFamType & "1"
                ' NewType changes the family document, so it must run inside a transaction on
                ' FamDoc, not on doc.
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType(NewFamType)
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                ' LoadFamily returns the Family as it now exists in the project, and the symbol
                ' list is read again from it so the new seed type is seen.
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            ' The family document is closed without saving; its change already reached the project
            ' through LoadFamily.
            FamDoc.Close(False)
        End If
        ' Types are keyed by name, so lookups by name below need no loop. If two types share a
        ' name, only the first is kept.
        Dim Results As New Collection
        For Each elem As FamilySymbol In FamSymbols
            If Not Results.Contains(elem.Name) Then Results.Add(elem, elem.Name)
        Next
        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        ' The implicit conversion to Integer rounds to the nearest whole number, with halves going
        ' to the even one. The added 0.0001 makes exact halves round up. For example, 250.5
        ' becomes 251 and not 250.
        Dim B1 As Integer = CovertToMilliMeters(B) + 0.0001
        Dim H1 As Integer = CovertToMilliMeters(H) + 0.0001
        ' For example, B1 = 300 and H1 = 600 give the label "(300x600)".
        Dim LabelName As String = "(" & B1 & "x" & H1 & ")"
        Dim sFrmTypeName As String = TypeName & LabelName
        ' With the suffix, the lookup or copy is left to ElementTypeDuplicate, which is given the
        ' name stem and label. NewSymbol is checked for Nothing afterwards.
        If bAddSuffix Then
            ElementTypeDuplicate(Results, Nothing, NewSymbol, TypeName, 1, LabelName)
        Else
            ' A type with the exact name is returned as it is, so its b and h values and its
            ' properties are not rewritten.
            If Results.Contains(sFrmTypeName) Then
                NewSymbol = Results(sFrmTypeName)
                Return NewSymbol
            End If
            ' Collection indexes start at 1, so this is the first kept type, which serves as the
            ' template for the copy.
            NewSymbol = Results(1)
            NewSymbol = NewSymbol.Duplicate(sFrmTypeName)
        End If
        ' A failed lookup or copy ends here before any parameter is touched.
        If NewSymbol Is Nothing Then Return Nothing
        ' The rounded millimetre values are divided by 304.8 into Revit's internal feet, so the
        ' parameters match the label exactly. For example, 300 becomes about 0.984 ft.
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(NewSymbol, "b").Set(B1 / 304.8)
        RevitLibIxreVik.RevitVersionClass.GetElemParameter(NewSymbol, "h").Set(H1 / 304.8)
        '得到构建类型上的属性
        GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
        '删除构件类型上挂接的属性信息
        If Not GjType Is Nothing Then RevitDBOClass.ClearProperty(NewSymbol)
        Return NewSymbol
    End Function

    ''' <summary>
    ''' Returns a scaffold type based on the name "JSJ", with no size parameters. The same seed-type
    ''' path as above applies when the family is empty.
    ''' </summary>
    Public Shared Function NewDecorateJsjType(ByVal doc As Document) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "CX脚手架")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("JSJ")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        Dim Results As New Collection
        For Each elem As FamilySymbol In FamSymbols
            If Not Results.Contains(elem.Name) Then Results.Add(elem, elem.Name)
        Next

        Dim NewSymbol As FamilySymbol = Nothing
        Dim sFrmTypeName As String = "JSJ"
        ' An empty label is passed, so only the stem "JSJ" and index 1 reach ElementTypeDuplicate.
        ' The result's property entity is then cleared when present.
        ElementTypeDuplicate(Results, Nothing, NewSymbol, sFrmTypeName, 1, "")
        Dim GjType As Entity = RevitDBOClass.GetPropertyEntity(NewSymbol)
        If Not GjType Is Nothing Then RevitDBOClass.ClearProperty(NewSymbol)
        Return NewSymbol
    End Function
    ''' <summary>
    ''' Returns the post-pour strip type named "HJD-" plus the width in millimetres, creating it by
    ''' duplication if needed. For example, width 800 gives "HJD-800".
    ''' </summary>
    Public Shared Function NewHjdType(ByVal doc As Document, ByVal width As Integer) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "CX后浇带")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("HJD")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        Dim PreSymbol As FamilySymbol = Nothing
        Dim NewFamTypeName As String = "HJD-" & width
        ' The first type becomes the template for the copy. This relies on the family having at
        ' least one type, which the seeding block above ensures when it succeeds.
        PreSymbol = FamSymbols(0)
        ' An existing type with the name is returned at once, without writing its width again or
        ' touching its properties.
        For Each elem As FamilySymbol In FamSymbols
            If elem.Name = NewFamTypeName Then
                NewSymbol = elem
                Return NewSymbol
            End If
        Next
        ' TryCast gives Nothing if the copy is not a FamilySymbol.
        NewSymbol = TryCast(PreSymbol.Duplicate(NewFamTypeName), FamilySymbol)
        Dim Param As Parameter = GetElemParameter(NewSymbol, "宽度")
        If Not Param Is Nothing Then
            ' Millimetres to feet. For example, 800 / 304.8 = 2.625 ft. The width is only written
            ' when the family has a "宽度" parameter.
            Dim newxh As Double = width / 304.8
            Param.Set(newxh)
        End If
        '得到构建类型上的属性
        GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
        If Not GjType Is Nothing Then
            '删除构件类型上挂接的属性信息
            RevitDBOClass.ClearProperty(NewSymbol)
        End If
        Return NewSymbol
    End Function

    ''' <summary>
    ''' Returns a rectangular post-pour strip type named by its total width and kind. It makes sure
    ''' the type carries a property entity and a "矩形" section-type value, and always writes "总截宽".
    ''' </summary>
    Public Shared Function NewHjdType1(ByVal doc As Document, ByVal zjk As Integer, ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "矩形后浇带")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("HJD")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        Dim PreSymbol As FamilySymbol = Nothing
        Dim NewFamTypeName As String = "HJD*" & zjk
        ' hjdLx picks the name prefix: 0 gives "L-", 1 gives "B-", 2 gives "Q-", 3 gives "DB-" and
        ' 4 gives "JCL-". Any other value leaves no prefix. For example, zjk = 800 and hjdLx = 1
        ' give "B-HJD*800".
        Select Case hjdLx
            Case 0
                NewFamTypeName = "L-" & NewFamTypeName
            Case 1
                NewFamTypeName = "B-" & NewFamTypeName
            Case 2
                NewFamTypeName = "Q-" & NewFamTypeName
            Case 3
                NewFamTypeName = "DB-" & NewFamTypeName
            Case 4
                NewFamTypeName = "JCL-" & NewFamTypeName
        End Select
        PreSymbol = FamSymbols(0)
        ' A matching type keeps any property entity it already has. Only a type lacking one gets
        ' the entity chosen by bLBQHJD and the section type.
        For Each elem As FamilySymbol In FamSymbols
            If elem.Name = NewFamTypeName Then
                GjType = RevitDBOClass.GetPropertyEntity(elem)
                If GjType Is Nothing Then
                    If bLBQHJD Then
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    RevitDBOClass.SetProperValue(elem, doc, "截面类型", "矩形")
                End If
                NewSymbol = elem
            End If
        Next
        ' A new copy first loses the entity it inherited from the template, then gets the one
        ' chosen by bLBQHJD. This way the copy never keeps the template's properties.
        If NewSymbol Is Nothing Then
            NewSymbol = TryCast(PreSymbol.Duplicate(NewFamTypeName), FamilySymbol)
            GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
            If Not GjType Is Nothing Then
                RevitDBOClass.ClearProperty(NewSymbol)
            End If
            If bLBQHJD Then
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            RevitDBOClass.SetProperValue(NewSymbol, doc, "截面类型", "矩形")
        End If
        ' Written on both reused and new types, so a reused type always ends with this width. For
        ' example, 800 becomes 2.625 ft.
        GetElemParameter(NewSymbol, "总截宽").Set(zjk / 304.8)
        Return NewSymbol
    End Function

    ''' <summary>
    ''' Works like NewHjdType1 for the sunken rectangular family. Every dimension is part of the
    ''' type name, so each set of sizes gets its own type, and all five parameters are written on
    ''' every call.
    ''' </summary>
    Public Shared Function NewHjdType2(ByVal doc As Document, ByVal zjk As Integer, ByVal jk1 As Integer, ByVal jk2 As Integer, ByVal txg As Integer,
                                       ByVal pd As Double, ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "矩形下沉后浇带")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("HJD")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        Dim PreSymbol As FamilySymbol = Nothing
        ' For example, zjk = 800, jk1 = 300, jk2 = 200, txg = 100, pd = 45 and hjdLx = 3 give
        ' "DB-HJD*800*300*200*100*45". The Double pd appears in its default string form.
        Dim NewFamTypeName As String = "HJD*" & zjk & "*" & jk1 & "*" & jk2 & "*" & txg & "*" & pd
        Select Case hjdLx
            Case 0
                NewFamTypeName = "L-" & NewFamTypeName
            Case 1
                NewFamTypeName = "B-" & NewFamTypeName
            Case 2
                NewFamTypeName = "Q-" & NewFamTypeName
            Case 3
                NewFamTypeName = "DB-" & NewFamTypeName
            Case 4
                NewFamTypeName = "JCL-" & NewFamTypeName
        End Select
        PreSymbol = FamSymbols(0)
        For Each elem As FamilySymbol In FamSymbols
            If elem.Name = NewFamTypeName Then
                GjType = RevitDBOClass.GetPropertyEntity(elem)
                If GjType Is Nothing Then
                    If bLBQHJD Then
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    RevitDBOClass.SetProperValue(elem, doc, "截面类型", "矩形下沉")
                End If
                NewSymbol = elem
            End If
        Next
        If NewSymbol Is Nothing Then
            NewSymbol = TryCast(PreSymbol.Duplicate(NewFamTypeName), FamilySymbol)
            GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
            If Not GjType Is Nothing Then
                RevitDBOClass.ClearProperty(NewSymbol)
            End If
            If bLBQHJD Then
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            RevitDBOClass.SetProperValue(NewSymbol, doc, "截面类型", "矩形下沉")
        End If
        GetElemParameter(NewSymbol, "总截宽").Set(zjk / 304.8)
        GetElemParameter(NewSymbol, "截宽1").Set(jk1 / 304.8)
        GetElemParameter(NewSymbol, "截宽2").Set(jk2 / 304.8)
        GetElemParameter(NewSymbol, "梯形高").Set(txg / 304.8)
        ' The slope is given in degrees and stored in radians. For example, 45 / 180 * π ≈ 0.785.
        GetElemParameter(NewSymbol, "坡度").Set(pd / 180 * Math.PI)
        Return NewSymbol
    End Function
    ''' <summary>
    ''' Works like NewHjdType1 for the stepped family, adding a step height that is either a
    ''' millimetre length or, when negative, a fraction of h.
    ''' </summary>
    Public Shared Function NewHjdType3(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer, ByVal jk1 As Integer, ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "阶梯形后浇带")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("HJD")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        ' A negative jg1 encodes "h/n", so jg1 = -2 gives "h/2". Zero or positive values keep
        ' their plain millimetre digits at this point.
        Dim jg1Desp As String = jg1
        If jg1 < 0 Then jg1Desp = "h/" & (-jg1)

        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        Dim PreSymbol As FamilySymbol = Nothing
        ' For example, zk = 800, jg1 = -2, jk1 = 300 and hjdLx = 0 give "L-HJD*800*h/2*300".
        Dim NewFamTypeName As String = "HJD*" & zjk & "*" & jg1Desp & "*" & jk1
        Select Case hjdLx
            Case 0
                NewFamTypeName = "L-" & NewFamTypeName
            Case 1
                NewFamTypeName = "B-" & NewFamTypeName
            Case 2
                NewFamTypeName = "Q-" & NewFamTypeName
            Case 3
                NewFamTypeName = "DB-" & NewFamTypeName
            Case 4
                NewFamTypeName = "JCL-" & NewFamTypeName
        End Select
        PreSymbol = FamSymbols(0)
        For Each elem As FamilySymbol In FamSymbols
            If elem.Name = NewFamTypeName Then
                GjType = RevitDBOClass.GetPropertyEntity(elem)
                If GjType Is Nothing Then
                    If bLBQHJD Then
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    RevitDBOClass.SetProperValue(elem, doc, "截面类型", "阶梯形")
                End If
                NewSymbol = elem
            End If
        Next
        ' Only after the name and the lookup are done is a positive height turned into feet text.
        ' The name therefore keeps the millimetre value. For example, 200 becomes
        ' "0.656167979002625". Zero stays "0" and negative values stay "h/n".
        If jg1 > 0 Then jg1Desp = jg1 / 304.8
        If NewSymbol Is Nothing Then
            NewSymbol = TryCast(PreSymbol.Duplicate(NewFamTypeName), FamilySymbol)
            GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
            If Not GjType Is Nothing Then
                RevitDBOClass.ClearProperty(NewSymbol)
            End If
            If bLBQHJD Then
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            RevitDBOClass.SetProperValue(NewSymbol, doc, "截面类型", "阶梯形")
        End If
        GetElemParameter(NewSymbol, "总截宽").Set(zjk / 304.8)
        ' jg1Desp is a String, so this parameter receives text: either the feet value or the "h/n"
        ' form.
        GetElemParameter(NewSymbol, "截高1_描述").Set(jg1Desp)
        GetElemParameter(NewSymbol, "截宽1").Set(jk1 / 304.8)
        Return NewSymbol
    End Function
    ''' <summary>
    ''' Works like NewHjdType3 for the stepped sunken family, also writing the two widths, the
    ''' trapezoid height and the slope.
    ''' </summary>
    Public Shared Function NewHjdType4(ByVal doc As Document, ByVal zjk As Integer, ByVal jg1 As Integer, ByVal jk1 As Integer, ByVal jk2 As Integer, ByVal jk3 As Integer,
                                       ByVal txg As Integer, ByVal pd As Double, ByVal bLBQHJD As Boolean, ByVal hjdLx As Integer) As FamilySymbol
        Dim Fam As Family = GetFamily(doc, "阶梯下沉后浇带")
        Dim FamSymbols As List(Of Element) = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
        If FamSymbols.Count = 0 Then
            Dim FamDoc As Document = doc.EditFamily(Fam)
            If Not FamDoc Is Nothing Then
                Dim familyManager As FamilyManager = FamDoc.FamilyManager
                Dim tFam As New Transaction(FamDoc, "Everything")
                tFam.Start()
                Dim typ = familyManager.NewType("HJD")
                tFam.Commit()
                '将族载入到项目中来
                Dim opt As New MeFamilyLoadOptions
                Fam = FamDoc.LoadFamily(doc, opt)
                FamSymbols = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(Fam)
            End If
            FamDoc.Close(False)
        End If
        Dim jg1Desp As String = jg1
        If jg1 < 0 Then jg1Desp = "h/" & (-jg1)
        Dim GjType As Entity = Nothing
        Dim NewSymbol As FamilySymbol = Nothing
        Dim PreSymbol As FamilySymbol = Nothing
        ' The name is built from zjk, the height text, jk1, jk2, txg and pd in that order, for
        ' example "HJD*800*h/2*300*200*100*45" before the prefix is added.
        Dim NewFamTypeName As String = "HJD*" & zjk & "*" & jg1Desp & "*" & jk1 & "*" & jk2 & "*" & txg & "*" & pd
        Select Case hjdLx
            Case 0
                NewFamTypeName = "L-" & NewFamTypeName
            Case 1
                NewFamTypeName = "B-" & NewFamTypeName
            Case 2
                NewFamTypeName = "Q-" & NewFamTypeName
            Case 3
                NewFamTypeName = "DB-" & NewFamTypeName
            Case 4
                NewFamTypeName = "JCL-" & NewFamTypeName
        End Select
        PreSymbol = FamSymbols(0)
        For Each elem As FamilySymbol In FamSymbols
            If elem.Name = NewFamTypeName Then
                GjType = RevitDBOClass.GetPropertyEntity(elem)
                If GjType Is Nothing Then
                    If bLBQHJD Then
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
                    Else
                        RevitDBOClass.AddProperty(elem, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
                    End If
                    RevitDBOClass.SetProperValue(elem, doc, "截面类型", "阶梯下沉")
                End If
                NewSymbol = elem
            End If
        Next
        ' As in NewHjdType3, this conversion must follow the name and the lookup so the type name
        ' keeps the millimetre or "h/n" form.
        If jg1 > 0 Then jg1Desp = jg1 / 304.8
        If NewSymbol Is Nothing Then
            NewSymbol = TryCast(PreSymbol.Duplicate(NewFamTypeName), FamilySymbol)
            GjType = RevitDBOClass.GetPropertyEntity(NewSymbol)
            If Not GjType Is Nothing Then
                RevitDBOClass.ClearProperty(NewSymbol)
            End If
            If bLBQHJD Then
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("梁板墙后浇带", doc, Nothing, ""))
            Else
                RevitDBOClass.AddProperty(NewSymbol, RevitDBOClass.GetEntity("底板后浇带", doc, Nothing, ""))
            End If
            RevitDBOClass.SetProperValue(NewSymbol, doc, "截面类型", "阶梯下沉")
        End If
        GetElemParameter(NewSymbol, "总截宽").Set(zjk / 304.8)
        GetElemParameter(NewSymbol, "截高1_描述").Set(jg1Desp)
        GetElemParameter(NewSymbol, "截宽1").Set(jk1 / 304.8)
        GetElemParameter(NewSymbol, "截宽2").Set(jk2 / 304.8)
        GetElemParameter(NewSymbol, "梯形高").Set(txg / 304.8)
        ' The degrees-to-radians conversion is the same as in NewHjdType2, and the lengths use the
        ' same divide-by-304.8 rule.
        GetElemParameter(NewSymbol, "坡度").Set(pd / 180 * Math.PI)
        Return NewSymbol
    End Function

End Class
