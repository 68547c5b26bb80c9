' Creates or reuses Revit family types for beam, column and road-foundation sections, sized from
' the dimensions passed in. The rectangular beam, round column, rectangular column and foundation
' methods share one flow. Each finds the family by name and, if it has no type, gives it one by
' editing and reloading it. It then indexes the family's symbols by name and either reuses a
' matching type or duplicates the first one, sets its size parameters and clears stored property
' data when present. The custom-section column method instead builds a whole extruded column
' family from a curve loop and a structural column template, then loads it into the project under
' a fixed prefix joined to the type name. Each method returns Nothing when it cannot produce a
' type.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports CadLib
Imports System.IO
Imports RevitLibIxreVik.RevitVersionClass
Imports System.Reflection

Partial Public Class GeometryClass


    ''' <summary>
    ''' 创建梁类型：矩形截面
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="TypeName">类型名称</param>
    ''' <remarks></remarks>
    Public Shared Function NewBeamType(ByVal doc As Document, ByVal familyName As String, TypeName As String, B As Double, H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol

        Dim familyList As List(Of Element)
        Dim pe As Entity

        '从文件中找符合条件的族：CX型钢梁
        Dim biProject As Family = GetFamily(doc, familyName)

        ' GetFamilySymbols supplies the family's types; an empty result means there is no type to
        ' duplicate, which the block below handles.
        familyList = GetFamilySymbols(biProject)

        ' A family with no types is opened for editing and given one type named TypeName (with "1"
        ' appended when the suffix flag is set), then reloaded into the project, so the later
        ' steps have a template type.
        If (familyList.Count = 0) Then
            Dim famDoc As Document = doc.EditFamily(biProject)

            If Not famDoc Is Nothing Then
                Dim familyMgr As FamilyManager = famDoc.FamilyManager
                Dim ItemName As String = TypeName
                If bAddSuffix Then
                    ItemName = ItemName & "1"
                End If
                ' Family documents can only be changed inside a transaction, so the new type is
                ' created between Start and Commit.
                Dim t1 As New Transaction(famDoc, "Everything")
                t1.Start()
                Dim newType As FamilyType = familyMgr.NewType(ItemName)
                t1.Commit()
                Dim familyOption As New MeFamilyLoadOptions()
                ' LoadFamily returns the reloaded family as it exists in the project, and
                ' biProject is replaced with it so the symbol list is read again from that copy.
                biProject = famDoc.LoadFamily(doc, familyOption)
            End If

            famDoc.Close(False)
            familyList = GetFamilySymbols(biProject)
        End If

        '名称重复
        Dim Uniquelist As New Collection

        ' Symbols are keyed by name in a VB Collection, whose string keys are compared without
        ' regard to case; only the first symbol of any name is kept.
        For Each ck As FamilySymbol In familyList
            If Uniquelist.Contains(ck.Name) = False Then
                Call Uniquelist.Add(ck, ck.Name, Nothing, Nothing)
            End If
        Next

        pe = Nothing

        Dim beamtype As FamilySymbol = Nothing

        ' Dimensions become whole millimetres. The 0.0001 offset keeps floating error and exact
        ' halves from rounding down under CInt's banker's rounding: 299.99996 becomes 300, and
        ' 250.5 becomes 251 rather than 250.
        Dim Bin = CInt(Unit.CovertToMilliMeters(B) + 0.0001)
        Dim Hin = CInt(Unit.CovertToMilliMeters(H) + 0.0001)

        ' The size tag has the form (BxH) in millimetres, so TypeName "KL" with 300 and 600 gives
        ' the target name "KL(300x600)".
        Dim strB As String = "(" & CType(Bin, String) & "x" & CType(Hin, String) & ")"
        Dim NewName As String = TypeName & strB

        If bAddSuffix Then
            ' With the suffix flag, ElementTypeDuplicate receives the name index, the base name, a
            ' start index of 1 and the size tag, and beamtype is passed in; if beamtype is still
            ' Nothing afterwards, the method returns Nothing below.
            Call ElementTypeDuplicate(Uniquelist, Nothing, beamtype, TypeName, 1, strB)
        Else
            If Uniquelist.Contains(NewName) Then
                beamtype = Uniquelist.Item(NewName)
            Else
                ' Item(1) is the first symbol added, since Collection indexes start at 1; its
                ' duplicate takes the new name.
                beamtype = CType(Uniquelist.Item(1), ElementType).Duplicate(NewName)
            End If
        End If


        If beamtype Is Nothing Then
            Return Nothing
        End If

        ' b and h are written from the rounded millimetre values divided by 304.8, which gives
        ' feet, Revit's internal length unit; 300 mm becomes about 0.984 ft. A reused type is
        ' resized here as well, not only a new one.
        GetElemParameter(beamtype, "b").Set(Bin / 304.8)
        GetElemParameter(beamtype, "h").Set(Hin / 304.8)

        ' Only a type for which GetPropertyEntity finds an Entity is passed to ClearProperty;
        ' other types are left as they are.
        pe = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(beamtype)
        If Not pe Is Nothing Then
            RevitLibIxreVik.RevitDBOClass.ClearProperty(beamtype)
        End If
        Return beamtype
    End Function

    ''' <summary>
    ''' Follows the same flow as NewBeamType, except that the target name also ends with "-" and
    ''' wallName, e.g. "KL(300x600)-W1". A type already carrying that exact name is returned at
    ''' once, without its b and h being reset.
    ''' </summary>
    Public Shared Function NewBeamTypeAddWallName(ByVal doc As Document, ByVal familyName As String, wallName As String, TypeName As String, B As Double, H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol

        Dim familyList As List(Of Element)
        Dim pe As Entity

        '从文件中找符合条件的族：CX型钢梁
        Dim biProject As Family = GetFamily(doc, familyName)

        familyList = GetFamilySymbols(biProject)

        ' As in NewBeamType, a family with no types gets a first type through edit and reload, so
        ' there is a template to duplicate.
        If (familyList.Count = 0) Then
            Dim famDoc As Document = doc.EditFamily(biProject)

            If Not famDoc Is Nothing Then
                Dim familyMgr As FamilyManager = famDoc.FamilyManager
                Dim ItemName As String = TypeName
                If bAddSuffix Then
                    ItemName = ItemName & "1"
                End If
                Dim t1 As New Transaction(famDoc, "Everything")
                t1.Start()
                Dim newType As FamilyType = familyMgr.NewType(ItemName)
                t1.Commit()
                Dim familyOption As New MeFamilyLoadOptions()
                biProject = famDoc.LoadFamily(doc, familyOption)
            End If

            famDoc.Close(False)
            familyList = GetFamilySymbols(biProject)
        End If

        '名称重复
        Dim Uniquelist As New Collection

        For Each ck As FamilySymbol In familyList
            If Uniquelist.Contains(ck.Name) = False Then
                Call Uniquelist.Add(ck, ck.Name, Nothing, Nothing)
            End If
        Next

        pe = Nothing

        Dim beamtype As FamilySymbol = Nothing

        Dim Bin = CInt(Unit.CovertToMilliMeters(B) + 0.0001)
        Dim Hin = CInt(Unit.CovertToMilliMeters(H) + 0.0001)

        Dim strB As String = "(" & CType(Bin, String) & "x" & CType(Hin, String) & ")"
        Dim NewName As String = TypeName & strB & "-" & wallName

        If bAddSuffix Then
            ' In the suffix branch wallName is not part of what is passed on; only TypeName and
            ' the size tag are.
            Call ElementTypeDuplicate(Uniquelist, Nothing, beamtype, TypeName, 1, strB)
        Else
            If Uniquelist.Contains(NewName) Then
                beamtype = Uniquelist.Item(NewName)
                Return beamtype
            Else
                beamtype = CType(Uniquelist.Item(1), ElementType).Duplicate(NewName)
            End If
        End If


        If beamtype Is Nothing Then
            Return Nothing
        End If

        ' Reached only for a freshly duplicated or suffix-branch type, so sizes are written only
        ' on types this call produced.
        GetElemParameter(beamtype, "b").Set(Bin / 304.8)
        GetElemParameter(beamtype, "h").Set(Hin / 304.8)

        pe = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(beamtype)
        If Not pe Is Nothing Then
            RevitLibIxreVik.RevitDBOClass.ClearProperty(beamtype)
        End If
        Return beamtype
    End Function

    ''' <summary>
    ''' 新建或更新柱截面：圆形截面
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="typeName">类型名称</param>
    ''' <remarks></remarks>
    Public Shared Function NewColumnType_R(ByVal doc As Document, ByVal familyName As String, typeName As String, R As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol
        ' A Nothing name, or one that is empty after trimming, yields Nothing before any family
        ' lookup.
        If typeName Is Nothing Then
            Return Nothing
        End If

        typeName = Trim(typeName)
        If typeName.Length = 0 Then
            Return Nothing
        End If

        Dim familyList As List(Of Element)
        Dim pe As Entity

        '从文件中找符合条件的族：Concrete-Round-Column
        Dim biProject As Family = GetFamily(doc, familyName)

        familyList = GetFamilySymbols(biProject)

        ' A family with no types is given one through edit and reload, as in the beam methods.
        If (familyList.Count = 0) Then
            Dim famDoc As Document = doc.EditFamily(biProject)

            If Not famDoc Is Nothing Then
                Dim familyMgr As FamilyManager = famDoc.FamilyManager
                Dim ItemName As String = typeName
                If bAddSuffix Then
                    ItemName = ItemName & "1"
                End If
                Dim t1 As New Transaction(famDoc, "Everything")
                t1.Start()
                Dim newType As FamilyType = familyMgr.NewType(ItemName)
                t1.Commit()
                Dim familyOption As New MeFamilyLoadOptions()
                biProject = famDoc.LoadFamily(doc, familyOption)
            End If

            famDoc.Close(False)
            familyList = GetFamilySymbols(biProject)
        End If

        '名称重复
        Dim Uniquelist As New Collection

        For Each ck As FamilySymbol In familyList
            If Uniquelist.Contains(ck.Name) = False Then
                If Uniquelist.Contains(ck.Name) = False Then
                    Call Uniquelist.Add(ck, ck.Name, Nothing, Nothing)
                End If
            End If
        Next

        pe = Nothing

        Dim coltype As FamilySymbol = Nothing
        If bAddSuffix Then
            Call ElementTypeDuplicate(Uniquelist, Nothing, coltype, typeName, 1, "")
        Else
            ' An existing type with the trimmed name is returned unchanged; only a duplicated or
            ' suffix-branch type gets its size set.
            If Uniquelist.Contains(typeName) Then
                coltype = Uniquelist.Item(typeName)
                Return coltype
            Else
                coltype = CType(Uniquelist.Item(1), ElementType).Duplicate(typeName)
            End If
        End If

        If coltype Is Nothing Then
            Return Nothing
        End If

        Dim para As Parameter

        ' The family's b parameter receives the diameter, R * 2, in whatever units R arrives in,
        ' with no millimetre rounding as in the beam methods. If the family has no b parameter,
        ' the size stays as duplicated.
        para = GetElemParameter(coltype, "b")
        If Not para Is Nothing Then
            para.Set(R * 2)
        End If

        pe = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(coltype)
        If Not pe Is Nothing Then
            RevitLibIxreVik.RevitDBOClass.ClearProperty(coltype)
        End If
        Return coltype
    End Function


    ''' <summary>
    ''' 新建或更新柱截面：矩形截面
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="typeName">类型名称</param>
    ''' <remarks></remarks>
    Public Shared Function NewColumnType_JX(ByVal doc As Document, ByVal familyName As String, typeName As String, B As Double, H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol
        ' Nothing or blank names return Nothing, as in the round column method.
        If typeName Is Nothing Then
            Return Nothing
        End If

        typeName = Trim(typeName)
        If typeName.Length = 0 Then
            Return Nothing
        End If

        Dim familyList As List(Of Element)
        Dim pe As Entity

        '从文件中找符合条件的族：C_Rectangle
        Dim biProject As Family = GetFamily(doc, familyName)

        '根据用户输入的柱称理论截面类型新建
        familyList = GetFamilySymbols(biProject)

        If (familyList.Count = 0) Then
            Dim famDoc As Document = doc.EditFamily(biProject)

            If Not famDoc Is Nothing Then
                Dim familyMgr As FamilyManager = famDoc.FamilyManager
                Dim ItemName As String = typeName
                If bAddSuffix Then
                    ItemName = ItemName & "1"
                End If

                Dim t1 As New Transaction(famDoc, "Everything")
                t1.Start()

                Dim newType As FamilyType = familyMgr.NewType(ItemName)

                t1.Commit()

                Dim familyOption As New MeFamilyLoadOptions()
                biProject = famDoc.LoadFamily(doc, familyOption)
            End If

            famDoc.Close(False)
            familyList = GetFamilySymbols(biProject)
        End If

        '名称重复
        Dim Uniquelist As New Collection

        For Each ck As FamilySymbol In familyList

            If Uniquelist.Contains(ck.Name) = False Then
                If Uniquelist.Contains(ck.Name) = False Then
                    Call Uniquelist.Add(ck, ck.Name, Nothing, Nothing)
                End If
            End If
        Next

        pe = Nothing

        Dim coltype As FamilySymbol = Nothing
        If bAddSuffix Then
            Call ElementTypeDuplicate(Uniquelist, Nothing, coltype, typeName, 1, "")
        Else
            ' Unlike the round column method, an existing type of this name is not returned early,
            ' so its b and h are overwritten with the passed values on every call.
            If Uniquelist.Contains(typeName) Then
                coltype = Uniquelist.Item(typeName)
            Else
                coltype = CType(Uniquelist.Item(1), ElementType).Duplicate(typeName)
            End If
        End If


        If coltype Is Nothing Then
            Return Nothing

        End If

        Dim para As Parameter

        '宽度赋值
        para = GetElemParameter(coltype, "b")
        If Not para Is Nothing Then
            para.Set(B)

        End If

        ' B and H are set exactly as given, without millimetre rounding; a parameter the family
        ' lacks is skipped.
        para = GetElemParameter(coltype, "h")
        If Not para Is Nothing Then
            para.Set(H)

        End If

        pe = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(coltype)
        If Not pe Is Nothing Then
            RevitLibIxreVik.RevitDBOClass.ClearProperty(coltype)
        End If
        Return coltype
    End Function


    ''' <summary>
    ''' 新建或更新柱截面：异形截面
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <remarks></remarks>
    Public Shared Function NewColumnType_YX(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, curveArray As CurveArray, typeName As String, Optional bInStart As Boolean = False) As FamilySymbol
        ' bTransaction marks that this method must open its own transaction on doc. It is set only
        ' when Revit reports version 2014 and the caller did not ask for the save-and-load path,
        ' which is then forced on.
        Dim bTransaction As Boolean = False

        If bInStart = False Then
            If CInt(doc.Application.VersionNumber) = 2014 Then
                bInStart = True
                bTransaction = True
            End If
        End If

        Try
            Dim familyName As String = "CX异形柱"
            Dim family As Family = Nothing
            ' Families are matched by the full name prefix_typeName. For example, typeName Z1
            ' looks for the fixed prefix followed by "_Z1", and a match skips creation so its
            ' first type is returned.
            Dim familyList As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Family)).ToElements()
            For Each ele As Element In familyList
                If ele.Name.Equals(familyName & "_" & typeName) Then
                    family = ele
                    Exit For
                End If
            Next

            ' The empty first branch sends an existing family straight to the symbol lookup at the
            ' end.
            If Not family Is Nothing Then
            ElseIf family Is Nothing Then
                Dim f_doc As Autodesk.Revit.DB.Document

                Try
                    ' The template is read from an RFT folder beside the executing assembly, in a
                    ' subfolder named by the Revit version number. If it cannot be opened, a
                    ' dialog shows that folder and Nothing is returned.
                    f_doc = app.NewFamilyDocument(System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "\公制结构柱.rft")
                Catch ex As Exception
                    TaskDialog.Show("提示", System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFT\" & doc.Application.VersionNumber & "中未找到‘公制结构柱.rft’文件 ")
                    Return Nothing
                End Try

                Dim tran As New Autodesk.Revit.DB.Transaction(f_doc, "Everything")
                tran.Start()

                f_doc.OwnerFamily.get_Parameter(BuiltInParameter.FAMILY_STRUCTURAL_MATERIAL_TYPE).Set(StructuralMaterialType.Concrete)
                Dim levelList As IList(Of Element) = New FilteredElementCollector(f_doc).OfClass(GetType(Autodesk.Revit.DB.Level)).ToElements()

                ' The first two levels collected in the template serve as bottom and top. The
                ' extrusion height is their elevation difference, so levels at 0 and 10 ft give a
                ' 10 ft extrusion, sketched on a plane at the bottom level.
                Dim strLevel As Autodesk.Revit.DB.Level = levelList(0)
                Dim endLevel As Autodesk.Revit.DB.Level = levelList(1)

                Dim pln2 As SketchPlane = SketchPlane.Create(f_doc, GetLevelPlaneReference(strLevel))

                Dim array As CurveArrArray
                array = New CurveArrArray

                ' curveArray is the only profile loop of the extrusion, and NewExtrusion with True
                ' makes it solid.
                array.Append(curveArray)
                Dim extrusionHeight As Double = endLevel.Elevation - strLevel.Elevation
                Dim extrusion As Extrusion = f_doc.FamilyCreate.NewExtrusion(True, array, pln2, extrusionHeight)
                Dim nT As FamilyType = f_doc.FamilyManager.NewType(typeName)
                ' Faces come from GetUFaceFromInstance. With no face, or no section view for the
                ' alignment, the transaction is rolled back, the family document closed and
                ' Nothing returned.
                Dim faceList As List(Of PlanarFace) = GetUFaceFromInstance(f_doc, app, extrusion)
                If faceList Is Nothing OrElse faceList.Count = 0 Then
                    tran.RollBack()
                    f_doc.Close(False)
                    Return Nothing
                End If

                Dim face As PlanarFace = faceList(0)
                Dim viewList As IList(Of Element) = New FilteredElementCollector(f_doc).OfClass(GetType(ViewSection)).ToElements()
                If viewList Is Nothing OrElse viewList.Count = 0 Then
                    tran.RollBack()
                    f_doc.Close(False)
                    Return Nothing
                End If


                Dim view3 As ViewSection = viewList(0)
                ' The first returned face is aligned to the top level's plane in the first section
                ' view, tying that face of the extrusion to the top level.
                f_doc.FamilyCreate.NewAlignment(view3, GetLevelPlaneReference(endLevel), face.Reference)

                tran.Commit()

                ' The family is loaded one of two ways. Either it is saved as an .rfa named
                ' prefix_typeName and that file is loaded, or it is loaded straight from the open
                ' family document and then renamed. Both leave it with the name the lookup above
                ' searches for, so a later call reuses it.
                If bInStart Then
                    Dim t1 As Transaction = Nothing
                    Dim folderName As String
                    Dim fileName As String
                    Dim saveAsOptions As SaveAsOptions

                    If bTransaction Then
                        ' The project transaction exists only in the version-2014 case set up at
                        ' the start.
                        t1 = New Transaction(doc, "Everything")
                        t1.Start()
                    End If

                    '导入模型文件
                    folderName = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber
                    ' The file is written to an RFA folder beside the assembly, per Revit version,
                    ' overwriting any earlier file. LoadFamily fills family with the loaded
                    ' family, and the file is deleted afterwards.
                    fileName = folderName & "\" & familyName & "_" & typeName & ".rfa"
                    saveAsOptions = New SaveAsOptions
                    saveAsOptions.OverwriteExistingFile = True
                    f_doc.SaveAs(fileName, saveAsOptions)
                    f_doc.Close(False)
                    doc.LoadFamily(fileName, family)
                    File.Delete(fileName)

                    If bTransaction Then
                        t1.Commit()
                    End If
                Else
                    Dim familyOption As New MeFamilyLoadOptions()
                    ' The family loaded from the open document is renamed in a project transaction
                    ' so it matches the lookup name.
                    family = f_doc.LoadFamily(doc, familyOption)


                    Dim t2 As New Autodesk.Revit.DB.Transaction(doc, "Everything")
                    t2.Start()
                    family.Name = familyName & "_" & typeName
                    t2.Commit()


                    f_doc.Close(False)
                End If

            End If

            ' The first symbol of the found or loaded family is returned; a family without symbols
            ' yields Nothing.
            Dim typeList As List(Of Element) = GetFamilySymbols(family)
            If typeList.Count = 0 Then
                Return Nothing
            End If

            Dim symbol As FamilySymbol = CType(typeList(0), FamilySymbol)
            Return symbol

        Catch ex As Exception
            ' Any exception during lookup, creation or loading makes the method return Nothing.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 新建截面类型：道路基础--矩形截面
    ''' </summary>
    ''' <param name="doc">项目文档</param>
    ''' <param name="familyName">族名称</param>
    ''' <param name="typeName">类型名称</param>
    ''' <remarks></remarks>
    Public Shared Function NewDLJCType_JX(ByVal doc As Document, ByVal familyName As String, typeName As String, B As Double, H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol
        Dim familyList As List(Of Element)
        Dim pe As Entity

        '从文件中找符合条件的族：公制常规模型
        Dim baseModel As Family = GetFamily(doc, familyName)

        familyList = GetFamilySymbols(baseModel)

        ' A family with no types is given one through edit and reload, the same as in the beam and
        ' column methods.
        If (familyList.Count = 0) Then
            Dim famDoc As Document = doc.EditFamily(baseModel)

            If Not famDoc Is Nothing Then
                Dim familyMgr As FamilyManager = famDoc.FamilyManager
                Dim ItemName As String = typeName
                If bAddSuffix Then
                    ItemName = ItemName & "1"
                End If
                Dim t1 As New Transaction(famDoc, "Everything")
                t1.Start()
                Dim newType As FamilyType = familyMgr.NewType(ItemName)
                t1.Commit()
                Dim familyOption As New MeFamilyLoadOptions()
                baseModel = famDoc.LoadFamily(doc, familyOption)
            End If
            famDoc.Close(False)
            familyList = GetFamilySymbols(baseModel)
        End If

        Dim Uniquelist As New Collection

        For Each ck As FamilySymbol In familyList
            If Uniquelist.Contains(ck.Name) = False Then
                Call Uniquelist.Add(ck, ck.Name, Nothing, Nothing)
            End If
        Next

        pe = Nothing

        Dim fidtype As FamilySymbol = Nothing
        If bAddSuffix Then
            Call ElementTypeDuplicate(Uniquelist, Nothing, fidtype, typeName, 1, "")
        Else
            ' An existing type of this name is returned unchanged. typeName is used as given,
            ' without the trimming or empty check of the column methods.
            If Uniquelist.Contains(typeName) Then
                fidtype = Uniquelist.Item(typeName)
                Return fidtype
            Else
                fidtype = CType(Uniquelist.Item(1), ElementType).Duplicate(typeName)
            End If
        End If


        If fidtype Is Nothing Then
            Return Nothing
        End If

        Dim para As Parameter

        ' The family's width and length parameters, looked up by their Chinese names, take B and H
        ' as passed; any the family lacks are skipped.
        para = GetElemParameter(fidtype, "宽度")
        If Not para Is Nothing Then
            para.Set(B)
        End If

        para = GetElemParameter(fidtype, "长度")
        If Not para Is Nothing Then
            para.Set(H)
        End If

        ' Only a type for which GetPropertyEntity finds an Entity is passed to ClearProperty.
        pe = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(fidtype)
        If Not pe Is Nothing Then
            RevitLibIxreVik.RevitDBOClass.ClearProperty(fidtype)
        End If
        Return fidtype
    End Function

End Class
