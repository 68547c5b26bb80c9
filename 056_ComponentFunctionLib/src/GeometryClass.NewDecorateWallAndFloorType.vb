' Creates or reuses Revit types for footing families, decorative and finish walls, floors,
' ceilings and filled regions. Most methods follow one pattern. They collect existing types of one
' system family into a VB Collection keyed by name, then get a type by name, duplicate a base type
' or call ElementTypeDuplicate. They then overwrite its compound structure with a single
' structural layer of the requested width and clear any property entity read through
' RevitDBOClass. Every method that calls Duplicate, SetCompoundStructure or
' FillPatternElement.Create must run inside a transaction opened by the caller on doc.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports GeometryObjects = Autodesk.Revit.DB
Imports DBMaterial = Autodesk.Revit.DB.Material
Imports DBLine = Autodesk.Revit.DB.Line
Imports DBPoint = Autodesk.Revit.DB.XYZ
Imports DBTransaction = Autodesk.Revit.DB.Transaction
Imports DBColor = Autodesk.Revit.DB.Color
Imports ElementConversionFunction = RevitCXConversionLib.ElementConversionFunction
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports CXSolidClass
Imports RevitLibIxreVik
Imports Document = Autodesk.Revit.DB.Document

Imports Application = Autodesk.Revit.ApplicationServices.Application

Partial Public Class GeometryClass
    ''' <summary>
    ''' Builds or reuses a family named "CX异形独基_" plus typeName and returns its first symbol, or
    ''' Nothing on any failure. A new family comes from the template under the assembly folder's
    ''' RFT\&lt;version&gt; directory, with an extrusion of curveArray, a type called typeName and a
    ''' thickness dimension labelled with a new parameter. When bInStart is True, the family is
    ''' loaded by saving it as an .rfa file; otherwise fmdoc.LoadFamily is used. On version 2014, a
    ''' call with bInStart False is switched to the file route and opens its own transaction on doc
    ''' around the load.
    ''' </summary>
    Public Shared Function NewDLJCType_YX(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal curveArray As Autodesk.Revit.DB.CurveArray, ByVal typeName As String, Optional ByVal bInStart As Boolean = False) As FamilySymbol
        Dim MmodifyState As Boolean = False    '已经是修改状态
        If bInStart = False Then    '不在启动事物的时候调用
            If doc.Application.VersionNumber = 2014 Then  '2014-修改状态
                bInStart = True
                MmodifyState = True
            End If
        End If

        Try
            ' The profile used for the extrusion is the result of GeometryMath.CurveArrVerticalToZ
            ' with 0, not the caller's curveArray itself.
            Dim newArray = GeometryMath.CurveArrVerticalToZ(curveArray, 0)

            Dim newFamilyName As String = "CX" & "异形独基"
            Dim pfamily As Family = Nothing
            Dim pFIL As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Family)).ToElements
            ' The lookup compares the full combined name, so a second call with the same typeName
            ' finds the family loaded by the first call and skips creation.
            For Each pE As Element In pFIL
                If pE.Name.Equals(newFamilyName & "_" & typeName) Then
                    pfamily = CType(pE, Family)
                    Exit For
                End If
            Next
            ' A family found by name is reused unchanged. Only the ElseIf branch builds and loads
            ' a new one, and both paths end at the symbol lookup below.
            If pfamily IsNot Nothing Then
            ElseIf pfamily Is Nothing Then

                Dim fmdoc As Document = Nothing
                Try
                    ' The template path depends on the running Revit version number, so every
                    ' supported version needs its own RFT subfolder. If the file cannot be opened,
                    ' the dialog shows that folder and the method returns Nothing before any
                    ' transaction starts.
                    fmdoc = app.NewFamilyDocument(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFT\" & doc.Application.VersionNumber & "\公制结构基础.rft")
                Catch ex As Exception
                    TaskDialog.Show("提示", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFT\" & doc.Application.VersionNumber & "中未找到‘公制结构基础.rft’文件 ")
                    Return Nothing
                End Try

                ' All family-document edits up to the commit below happen in this one transaction
                ' on fmdoc, not on the project document.
                Dim TransNewType As DBTransaction = New DBTransaction(fmdoc, "Everything") '4）族文件，执行创建一个柱体
                TransNewType.Start()
                fmdoc.OwnerFamily.Parameter(BuiltInParameter.FAMILY_ALWAYS_VERTICAL).Set(2)

                Dim pListLevel2 As IList(Of Element) = New FilteredElementCollector(fmdoc).OfClass(GetType(Level)).ToElements
                ' The first Level returned by the collector is used as the base. Its plane is both
                ' the sketch plane of the extrusion and the first reference of the dimension.
                Dim pIBaseLevel As Level = CType(pListLevel2(0), Level)
                Dim Psketch = SketchPlane.Create(fmdoc, RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(pIBaseLevel))
                Dim fp As CurveArrArray = New CurveArrArray()
                fp.Append(newArray)
                Dim height As Double = 1.4763779527559056
                '//创建柱体
                Dim pExtrusion As Extrusion = fmdoc.FamilyCreate.NewExtrusion(True, fp, Psketch, height)
                Dim pFamilyType = fmdoc.FamilyManager.NewType(typeName)
                Dim pNewPara As FamilyParameter = RevitLibIxreVik.RevitVersionClass.AddParameter("厚度", fmdoc)

                ' Only the first planar face returned by GetUFaceFromInstance is used as the
                ' second dimension reference. An empty or Nothing result ends the method with
                ' Nothing.
                Dim pListf As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(fmdoc, app, pExtrusion)
                If pListf Is Nothing OrElse pListf.Count = 0 Then Return Nothing
                Dim pFace As PlanarFace = pListf(0)
                '创建标注
                Dim collector As IList(Of Element) = New FilteredElementCollector(fmdoc).OfClass(GetType(ViewSection)).ToElements
                If collector Is Nothing OrElse collector.Count = 0 Then Return Nothing
                Dim plansection As ViewSection = CType(collector(0), ViewSection)
                ' The dimension line runs vertically at x = 10 from z = 0 to the extrusion height.
                ' It is drawn in the first ViewSection found in the family document.
                Dim dimLine As DBLine = CreateLine(New XYZ(10, 0, 0), New XYZ(10, 0, 1.4763779527559056))
                Dim refarr As ReferenceArray = New ReferenceArray
                refarr.Append(RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(pIBaseLevel))
                refarr.Append(pFace.Reference)
                Dim pDimen As Dimension = fmdoc.FamilyCreate.NewDimension(plansection, dimLine, refarr)
                ' Labelling the dimension with the "厚度" parameter ties the distance between the
                ' level plane and the chosen face to that parameter.
                pDimen.FamilyLabel = pNewPara

                ' Sets the extrusion end to the negative of the height used to create it. The
                ' extrusion therefore lies on the opposite side of the sketch plane from where
                ' NewExtrusion placed it.
                pExtrusion.Parameter(BuiltInParameter.EXTRUSION_END_PARAM).Set(-1.4763779527559056)


                TransNewType.Commit()

                ' This branch loads through a saved file, so the loaded family takes its name from
                ' the file name. That name is built to equal the name searched for above.
                If bInStart Then
                    Dim tn As DBTransaction = Nothing
                    If MmodifyState Then
                        tn = New DBTransaction(doc, "Everything")
                        tn.Start()
                    End If

                    ' The file goes into the RFA\<version> folder next to the assembly and
                    ' overwrites any earlier file of the same name. It is deleted again right
                    ' after loading.
                    Dim addString As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFA\" & doc.Application.VersionNumber & "\" & newFamilyName & "_" & typeName & ".rfa"
                    Dim opt As SaveAsOptions = New SaveAsOptions()
                    opt.OverwriteExistingFile = True
                    fmdoc.SaveAs(addString, opt)
                    fmdoc.Close(False)
                    ' LoadFamily fills pfamily through its ByRef argument, which the symbol lookup
                    ' after the If block depends on.
                    doc.LoadFamily(addString, pfamily)
                    System.IO.File.Delete(addString)

                    If MmodifyState Then
                        tn.Commit()
                    End If
                Else
                    ' This branch loads the family document straight into doc with
                    ' MeFamilyLoadOptions. It then needs an explicit rename, because the loaded
                    ' family keeps the template-based name.
                    Dim fmfo As MeFamilyLoadOptions = New MeFamilyLoadOptions()
                    pfamily = fmdoc.LoadFamily(doc, fmfo)
                    '修改名称为项目中唯一名称
                    Dim renameTrans As DBTransaction = New DBTransaction(doc, "Everything")
                    renameTrans.Start()
                    pfamily.Name = newFamilyName & "_" & typeName
                    renameTrans.Commit()
                    fmdoc.Close(False)
                End If

            End If

            ' The first symbol of the family is returned. A family without symbols gives Nothing
            ' rather than an exception.
            Dim pFamilySymbolList = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(pfamily)
            If pFamilySymbolList.Count = 0 Then Return Nothing
            Dim pNewfamilySymbol As FamilySymbol = CType(pFamilySymbolList(0), FamilySymbol)
            Return pNewfamilySymbol

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 新建装饰墙体类型
    ''' </summary>
    Public Shared Function NewDecorateWallType(ByVal doc As Document, ByVal TypeName As String, Optional ByVal bAddSuffix As Boolean = True) As WallType
        ' 40 / 304.8 turns 40 millimetres into Revit's internal feet, about 0.1312. NewWallType
        ' receives this fixed width.
        Dim th As Double = 40 / 304.8
        Return NewWallType(doc, TypeName, th, bAddSuffix)
    End Function

    ''' <summary>
    ''' 新建装饰墙体类型，按照宽度新建
    ''' </summary>
    Public Shared Function NewDecorateWallTypeByWidth(ByVal doc As Document, ByVal TypeName As String, ByVal width As Double, Optional ByVal bAddSuffix As Boolean = True) As WallType
        ' The width is passed through unchanged, so callers must give it in internal feet, the
        ' same unit as the 40 / 304.8 used by NewDecorateWallType.
        Return NewWallType(doc, TypeName, width, bAddSuffix)

    End Function

    ''' <summary>
    ''' 其他功能——面层墙体类型
    ''' </summary>
    Public Shared Function NewWMQJType(ByVal doc As Document) As WallType
        ' Builds a "WMQJ" wall type from the basic-wall types in doc. Its structure is replaced by
        ' one structural layer of width 0.01312, the same fixed value on every call.
        Dim pNewWallType As WallType = Nothing
        Dim tWallType As WallType = Nothing
        Dim TypeName = "WMQJ"
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        For Each tE As Element In Fcr1.ToElements()
            If tE.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "基本墙" Then
                ' The Collection is keyed by type name, so only the first type with a given name
                ' is kept. VB Collection key lookups ignore case.
                If Not typecoll.Contains(tE.Name) Then typecoll.Add(tE, tE.Name)
            End If
        Next
        ' ElementTypeDuplicate gets the candidate types and the name "WMQJ". tWallType is then
        ' read as the resulting type, so this method fails if tWallType is still Nothing.
        Call ElementTypeDuplicate(typecoll, Nothing, tWallType, TypeName)
        pNewWallType = tWallType
        Dim compoundStructure_Renamed As CompoundStructure = pNewWallType.GetCompoundStructure()
        Dim layers As IList(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)
        Dim layer0 As CompoundStructureLayer = New CompoundStructureLayer()
        layer0.Width = 0.01312
        layer0.Function = GeometryObjects.MaterialFunctionAssignment.Structure
        layers.Add(layer0)
        ' SetLayers discards all existing layers. StructuralMaterialIndex 0 then points at the
        ' single layer just added.
        compoundStructure_Renamed.SetLayers(layers)
        compoundStructure_Renamed.StructuralMaterialIndex = 0
        pNewWallType.SetCompoundStructure(compoundStructure_Renamed)

        '如果已有属性，清除
        Dim pEntity As Entity = RevitDBOClass.GetPropertyEntity(pNewWallType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(pNewWallType)
        End If

        Return pNewWallType
    End Function

    ''' <summary>
    ''' 其他功能——面层墙体类型，按照宽度新建
    ''' </summary>
    Public Shared Function NewWMQJType(ByVal doc As Document, ByVal width As Double) As WallType
        ' Same as the overload without width, except that the single layer takes the caller's
        ' width in internal feet.
        Dim pNewWallType As WallType = Nothing
        Dim tWallType As WallType = Nothing
        Dim TypeName = "WMQJ"
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        For Each tE As Element In Fcr1.ToElements()
            If tE.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "基本墙" Then
                If Not typecoll.Contains(tE.Name) Then typecoll.Add(tE, tE.Name)
            End If
        Next
        Call ElementTypeDuplicate(typecoll, Nothing, tWallType, TypeName)
        pNewWallType = tWallType
        Dim compoundStructure_Renamed As CompoundStructure = pNewWallType.GetCompoundStructure()
        Dim layers As IList(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)
        Dim layer0 As CompoundStructureLayer = New CompoundStructureLayer()
        layer0.Width = width
        layer0.Function = GeometryObjects.MaterialFunctionAssignment.Structure
        layers.Add(layer0)
        compoundStructure_Renamed.SetLayers(layers)
        compoundStructure_Renamed.StructuralMaterialIndex = 0
        pNewWallType.SetCompoundStructure(compoundStructure_Renamed)

        '如果已有属性，清除
        Dim pEntity As Entity = RevitDBOClass.GetPropertyEntity(pNewWallType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(pNewWallType)
        End If

        Return pNewWallType
    End Function

    ''' <summary>
    '''获取或新建楼板-宽度
    ''' </summary>
    Public Shared Function NewFloorType(ByVal doc As Document, ByVal width As Double, ByVal TypeName As String, Optional ByVal bAddSuffix As Boolean = True) As FloorType
        ' Only types whose family parameter is "楼板" are candidates, both for a name match and as
        ' the base to duplicate.
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FloorType))
        For Each tFT As FloorType In Fcr1.ToElements()
            If tFT.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "楼板" Then
                If Not typecoll.Contains(tFT.Name) Then typecoll.Add(tFT, tFT.Name)
            End If
        Next

        Dim pEntity As Entity = Nothing
        Dim pNewType As FloorType = Nothing
        Try
            ' With bAddSuffix True, naming is left to ElementTypeDuplicate. Otherwise TypeName is
            ' used exactly, and an existing type of that name is reused.
            If bAddSuffix Then
                Call ElementTypeDuplicate(typecoll, Nothing, pNewType, TypeName)
            Else
                If typecoll.Contains(TypeName) Then
                    pNewType = typecoll(TypeName)
                    ' An existing type is returned at once. Its layers are not reset to width and
                    ' its property entity is not cleared.
                    Return pNewType
                Else
                    ' Collection indexes start at 1, so this is the first "楼板" type collected. If
                    ' none exists, the lookup throws and the catch returns Nothing.
                    Dim baseType As FloorType = CType(typecoll(1), FloorType)
                    pNewType = baseType.Duplicate(TypeName)
                End If

            End If

            Dim compoundStructure_Renamed As CompoundStructure = pNewType.GetCompoundStructure()
            Dim layers As IList(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)
            Dim layer0 As CompoundStructureLayer = New CompoundStructureLayer()
            layer0.Width = width
            layer0.Function = GeometryObjects.MaterialFunctionAssignment.Structure
            layers.Add(layer0)
            compoundStructure_Renamed.SetLayers(layers)
            compoundStructure_Renamed.StructuralMaterialIndex = 0
            pNewType.SetCompoundStructure(compoundStructure_Renamed)

        Catch ex As Exception
            ' Any failure in duplication or in replacing the structure gives Nothing. The property
            ' clearing below runs only on success.
            Return Nothing
        End Try
        '如果已有属性，清除
        pEntity = RevitDBOClass.GetPropertyEntity(pNewType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(pNewType)
        End If

        Return pNewType
    End Function

    ''' <summary>
    ''' 获取或新建天花板类型
    ''' </summary>
    Public Shared Function NewCeilingType(ByVal doc As Document, ByVal TypeName As String, Optional ByVal bAddSuffix As Boolean = True) As CeilingType
        ' Same lookup and duplication rules as NewFloorType, using "基本天花板" types. The compound
        ' structure is left as duplicated, with no width change.
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(CeilingType))
        For Each tFT As CeilingType In Fcr1.ToElements()
            If tFT.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "基本天花板" Then
                If Not typecoll.Contains(tFT.Name) Then typecoll.Add(tFT, tFT.Name)
            End If
        Next

        Dim pEntity As Entity = Nothing
        Dim pNewType As CeilingType = Nothing
        Try
            If bAddSuffix Then
                Call ElementTypeDuplicate(typecoll, Nothing, pNewType, TypeName)
            Else
                If typecoll.Contains(TypeName) Then
                    pNewType = typecoll(TypeName)
                    ' An existing ceiling type is returned without clearing its property entity.
                    Return pNewType
                Else
                    Dim baseType As CeilingType = CType(typecoll(1), CeilingType)
                    pNewType = baseType.Duplicate(TypeName)
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        '如果已有属性，清除
        pEntity = RevitDBOClass.GetPropertyEntity(pNewType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(pNewType)
        End If

        Return pNewType
    End Function

    ''' <summary>
    ''' Unlike NewFloorType, this has no Try block, so failures propagate to the caller. The base
    ''' type comes from the caller, not from the collected floor types. An existing type named
    ''' TypeName is reused, but its layers are still overwritten with width.
    ''' </summary>
    Public Shared Function NewFloorTypeByName(ByVal doc As Document, ByVal width As Double, ByVal TypeName As String, ByVal type As ElementType, ByVal zsName As String) As FloorType
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FloorType))
        For Each tFT As FloorType In Fcr1.ToElements()
            If tFT.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "楼板" Then
                If Not typecoll.Contains(tFT.Name) Then typecoll.Add(tFT, tFT.Name)
            End If
        Next

        Dim pEntity As Entity = Nothing
        Dim pNewType As FloorType = Nothing
        If typecoll.Contains(TypeName) Then
            pNewType = typecoll(TypeName)
        Else
            ' Duplicate returns an ElementType, which is assigned to a FloorType variable. A
            ' caller passing a type that is not a floor type would make this assignment fail.
            pNewType = type.Duplicate(TypeName)
        End If
        Dim compoundStructure_Renamed As CompoundStructure = pNewType.GetCompoundStructure()
        Dim layers As IList(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)
        Dim layer0 As CompoundStructureLayer = New CompoundStructureLayer()
        layer0.Width = width
        layer0.Function = GeometryObjects.MaterialFunctionAssignment.Structure
        layers.Add(layer0)
        compoundStructure_Renamed.SetLayers(layers)
        compoundStructure_Renamed.StructuralMaterialIndex = 0
        pNewType.SetCompoundStructure(compoundStructure_Renamed)

        '如果已有属性，清除
        pEntity = RevitDBOClass.GetPropertyEntity(pNewType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(pNewType)
        End If

        ' After the old property entity is cleared, only the three listed zsName values attach a
        ' new entity of that same name. Any other value leaves the type with none.
        If zsName = "天棚" Then
            pEntity = RevitDBOClass.GetEntity("天棚", doc, Nothing)
            Call RevitDBOClass.AddProperty(pNewType, pEntity)
        ElseIf zsName = "楼地面" Then
            pEntity = RevitDBOClass.GetEntity("楼地面", doc, Nothing)
            Call RevitDBOClass.AddProperty(pNewType, pEntity)
        ElseIf zsName = "现浇板" Then
            pEntity = RevitDBOClass.GetEntity("现浇板", doc, Nothing)
            Call RevitDBOClass.AddProperty(pNewType, pEntity)
        End If

        Return pNewType
    End Function

    ''' <summary>
    '''  1）自动新建符合要求的填充类型，
    ''' </summary>
    Public Shared Function NewFilledRegion(ByVal doc As Document, ByVal TypeName As String, Optional ByVal bAddSuffix As Boolean = True) As FilledRegionType
        ' Collects "填充区域" filled-region types and every fill pattern whose name contains "建筑面积".
        ' It then gets or duplicates a type and points it at a newly created model fill pattern
        ' with a name not yet used.
        Dim typecoll As Collection = New Collection()
        Dim Fcr1 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FilledRegionType))
        For Each tFT As FilledRegionType In Fcr1.ToElements()
            If tFT.get_Parameter(BuiltInParameter.ELEM_FAMILY_PARAM).AsString() = "填充区域" Then
                If Not typecoll.Contains(tFT.Name) Then typecoll.Add(tFT, tFT.Name)
            End If
        Next

        Dim Fcr2 As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement))
        Dim FPE As FillPatternElement = Nothing

        Dim KMillPatternColl As Collection = New Collection
        For Each tFPE As FillPatternElement In Fcr2.ToElements
            ' The name filter uses Contains, so any pattern whose name includes "建筑面积" anywhere
            ' blocks that exact name in the loop below.
            If tFPE.Name.Contains("建筑面积") AndAlso Not KMillPatternColl.Contains(tFPE.Name) Then KMillPatternColl.Add(tFPE, tFPE.Name)
        Next

        Dim pEntity As Entity = Nothing
        Dim newFilledRegionType As FilledRegionType = Nothing
        Try
            If bAddSuffix Then
                Call ElementTypeDuplicate(typecoll, Nothing, newFilledRegionType, TypeName)
            Else
                If typecoll.Contains(TypeName) Then
                    newFilledRegionType = typecoll(TypeName)
                    ' An existing type with this exact name is returned as is. No new pattern is
                    ' created, and its background, pattern, colour and line weight are not reset.
                    Return newFilledRegionType
                Else
                    Dim baseType As FilledRegionType = CType(typecoll(1), FilledRegionType)
                    newFilledRegionType = baseType.Duplicate(TypeName)
                End If
            End If
            Dim FP As FillPattern = Nothing
            Dim tFillPreId As FillPatternElement = Nothing
            Dim pp = 0
            ' Tries "建筑面积", then "建筑面积1", "建筑面积2" and so on, stopping at the first name not
            ' collected. For example, if "建筑面积" and "建筑面积1" exist, pp goes 0, 1, 2, and the
            ' pattern "建筑面积2" is created.
            While True
                Dim NNName = "建筑面积"
                If pp <> 0 Then
                    NNName &= pp
                End If
                If KMillPatternColl.Contains(NNName) Then

                    pp += 1
                Else
                    FP = New FillPattern(NNName, FillPatternTarget.Model, FillPatternHostOrientation.ToView, 0.785398163397448, 32.808399, 32.808399)

                    ' A new FillPatternElement is created on each call that reaches this point,
                    ' even when an earlier call already made an identical pattern.
                    tFillPreId = FillPatternElement.Create(doc, FP)
                    Exit While
                End If
            End While

            ' The background is set to False, and the type's fill pattern is then switched to the
            ' pattern just created, through version-dependent helpers.
            Call RevitLibIxreVik.RevitVersionClass.FilledRegionTypeBackground(newFilledRegionType, False)
            Call RevitLibIxreVik.RevitVersionClass.FilledRegionTypeFillPatternId(newFilledRegionType, tFillPreId.Id)

            Dim pColor As DBColor = New DBColor(CByte(255), CByte(1), CByte(1))
            Dim fColor = RevitVersionClass.GetFilledRegionTypeColor(newFilledRegionType)
            ' The colour is compared channel by channel and written only if it differs from (255,
            ' 1, 1). The same applies to line weight 7 on the next line.
            If Not (fColor.Red = pColor.Red AndAlso fColor.Green = pColor.Green AndAlso fColor.Blue = pColor.Blue) Then
                Call RevitLibIxreVik.RevitVersionClass.FilledRegionTypeColor(newFilledRegionType, pColor)
            End If

            If Not newFilledRegionType.LineWeight = 7 Then newFilledRegionType.LineWeight = 7

        Catch ex As Exception
            ' Any failure, including an empty type collection when TypeName is new, returns
            ' Nothing. A fill pattern created before the failure stays in the document.
            Return Nothing
        End Try
        '如果已有属性，清除
        pEntity = RevitDBOClass.GetPropertyEntity(newFilledRegionType)
        If pEntity IsNot Nothing Then
            Call RevitLibIxreVik.RevitDBOClass.ClearProperty(newFilledRegionType)
        End If

        Return newFilledRegionType
    End Function

End Class
