' Gathers the model instances of a Revit document grouped by their type id, narrows those types to
' pipe, duct, conduit, cable tray, wire, fabrication part and most family-symbol types, and
' assigns a type name, group and speciality to one element. GetAZAllElements chains the collection
' pass (GetAllElement) with the type filter (GetAZAllElementTypeId). GetElemInfoById reads the
' stored type and profession properties first. When either is missing, it matches the text
' "FamilyName,ElemName" against the KeyWord rules of the classification keys, tried in ascending
' OrderId. Every method reads the document and key list passed to the constructor.
Imports Autodesk.Revit.DB
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.BLL
Imports ProjectXmlAndImge
Imports RevitLib
Imports DataExchange
Imports NPOI.SS.UserModel

Imports NPOI.HSSF.UserModel

Imports NPOI.XSSF.UserModel
Imports AZCommInit

''' <summary>
''' Holds one document and one key list for its whole life. Each collector runs against mDoc and
''' each keyword search reads ClassificationKeyList, so both come only from the constructor.
''' </summary>
Public Class MateClassification
    Dim mDoc As Document
    ''' <summary>
    ''' Each key carries a KeyWord rule plus the Name, GroupName and Speciality that are copied onto
    ''' an element it matches; keys are tried in ascending OrderId.
    ''' </summary>
    Private ClassificationKeyList As List(Of ClassificationKey)
    Sub New(doc As Document, list As List(Of ClassificationKey))
        mDoc = doc
        ClassificationKeyList = list
    End Sub
    ''' <summary>
    ''' Returns every non-type element that points at a type. Unlike GetAllElement, it applies no
    ''' category or class-name check.
    ''' </summary>
    Function GetAllElementList() As List(Of Element)

        Dim collector2 As New FilteredElementCollector(mDoc)
        ' Passing True inverts the filter, so the collector yields instances and not element
        ' types.
        collector2.WherePasses(New ElementIsElementTypeFilter(True))
        Dim eleList As IList(Of Element) = collector2.ToElements()
        Dim typeList As New List(Of Element)
        For Each ele As Element In eleList
            Dim etypeId As ElementId = ele.GetTypeId()
            ' ElementId(-1) is the invalid id, so elements that have no type are dropped here.
            If etypeId Is Nothing OrElse etypeId = New ElementId(-1) Then
                Continue For
            End If
            typeList.Add(ele)
        Next
        Return typeList
    End Function
    ''' <summary>
    ''' Builds a dictionary from type id to its instances in two passes. The first pass keeps
    ''' model-category instances whose ClassName property is empty. The second adds every wire with
    ''' a valid type, whatever its category or class name. Example: wire W1 with an empty class name
    ''' lands under type T in the first pass and is not added again. Wire W2, whose class name is
    ''' set, was skipped there, so the second pass adds it under T.
    ''' </summary>
    Public Function GetAllElement() As Dictionary(Of ElementId, List(Of Element))
        Dim typeDic As New Dictionary(Of ElementId, List(Of Element))
        ' The first pass's ids: a wire that it already took is not added again below.
        Dim firstPassIds As New HashSet(Of Integer)
        Dim collector2 As New FilteredElementCollector(mDoc)
        collector2.WherePasses(New ElementIsElementTypeFilter(True))
        Dim eleList As IList(Of Element) = collector2.ToElements()
        For Each ele As Element In eleList
            Dim typeId As ElementId = ele.GetTypeId()
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                Continue For
            End If
            ' Only elements in a model category get past this test; elements with no category are
            ' skipped too.
            If ele.Category Is Nothing OrElse ele.Category.CategoryType <> CategoryType.Model OrElse ele.Category.CategoryType = CategoryType.AnalyticalModel Then
                Continue For
            End If
            ' An element that already has a ClassName value is left out, so this pass keeps only
            ' elements still waiting for a class.
            Dim pValue = RevitDBOClass.GetProperValue(ele, ele.Document, ProjectHeler.ClassName)
            If Not String.IsNullOrEmpty(pValue) Then
                Continue For
            End If
            ' Recorded by integer id so the wire pass can tell whether a wire was already placed
            ' by this loop.
            firstPassIds.Add(ele.Id.IntegerValue)
            Dim typeEleList As List(Of Element)
            If typeDic.ContainsKey(typeId) Then
                typeEleList = typeDic.Item(typeId)
                typeEleList.Add(ele)
            Else
                typeEleList = New List(Of Element)
                typeEleList.Add(ele)
                typeDic.Add(typeId, typeEleList)
            End If
        Next

        Dim eleList2 As New List(Of Element)
        ' Wires are collected here with no category or class-name test, so they bypass both
        ' filters of the first pass.
        Dim wireList = New FilteredElementCollector(mDoc).OfClass(GetType(Electrical.Wire)).ToElements
        eleList2.AddRange(wireList)
        For Each ele As Element In eleList2
            Dim typeId As ElementId = ele.GetTypeId()
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                Continue For
            End If

            If typeDic.ContainsKey(typeId) Then
                Dim typeEleList = typeDic.Item(typeId)
                If Not firstPassIds.Contains(ele.Id.IntegerValue) Then
                    typeEleList.Add(ele)
                End If
            Else
                ' A wire whose type is not yet a key cannot be in firstPassIds, because every
                ' first-pass element's type is already a key. It therefore starts the list without
                ' the duplicate check.
                Dim typeEleList = New List(Of Element)
                typeEleList.Add(ele)
                typeDic.Add(typeId, typeEleList)
            End If
        Next
        Return typeDic
    End Function
    ''' <summary>
    ''' Runs the same two passes as GetAllElement but stores ElementIds instead of elements. A
    ''' change to the filtering in one method has to be made in the other for their results to
    ''' agree.
    ''' </summary>
    Function GetAllElementId() As Dictionary(Of ElementId, List(Of ElementId))
        Dim typeDic As New Dictionary(Of ElementId, List(Of ElementId))
        Dim firstPassIds As New HashSet(Of Integer)
        Dim collector2 As New FilteredElementCollector(mDoc)
        collector2.WherePasses(New ElementIsElementTypeFilter(True))
        Dim eleList As IList(Of Element) = collector2.ToElements()
        For Each ele As Element In eleList
            Dim typeId As ElementId = ele.GetTypeId()
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                Continue For
            End If
            If ele.Category Is Nothing OrElse ele.Category.CategoryType <> CategoryType.Model OrElse ele.Category.CategoryType = CategoryType.AnalyticalModel Then
                Continue For
            End If
            Dim pValue = RevitDBOClass.GetProperValue(ele, ele.Document, ProjectHeler.ClassName)
            If Not String.IsNullOrEmpty(pValue) Then
                Continue For
            End If
            firstPassIds.Add(ele.Id.IntegerValue)
            Dim typeEleList As List(Of ElementId)
            If typeDic.ContainsKey(typeId) Then
                typeEleList = typeDic.Item(typeId)
                typeEleList.Add(ele.Id)
            Else
                typeEleList = New List(Of ElementId)
                typeEleList.Add(ele.Id)
                typeDic.Add(typeId, typeEleList)
            End If
        Next

        Dim eleList2 As New List(Of Element)
        Dim wireList = New FilteredElementCollector(mDoc).OfClass(GetType(Electrical.Wire)).ToElements
        eleList2.AddRange(wireList)
        For Each ele As Element In eleList2
            Dim typeId As ElementId = ele.GetTypeId()
            If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                Continue For
            End If

            If typeDic.ContainsKey(typeId) Then
                Dim typeEleList = typeDic.Item(typeId)
                If Not firstPassIds.Contains(ele.Id.IntegerValue) Then typeEleList.Add(ele.Id)
            Else
                Dim typeEleList = New List(Of ElementId)
                typeEleList.Add(ele.Id)
                typeDic.Add(typeId, typeEleList)
            End If
        Next
        Return typeDic
    End Function
    ''' <summary>
    ''' Takes the instance dictionary, asks GetAZAllElementTypeId which of its type keys belong to
    ''' the wanted classes, and concatenates the instance lists of those types. Instances of any
    ''' other type are dropped. An empty dictionary gives an empty key list, which comes back as an
    ''' empty result.
    ''' </summary>
    Public Function GetAZAllElements() As List(Of Element)
        Dim typeDic = GetAllElement()
        Dim typeIdList = GetAZAllElementTypeId(typeDic.Keys.ToList)
        Dim eleList As New List(Of Element)
        For Each entry As KeyValuePair(Of ElementId, List(Of Element)) In typeDic
            If typeIdList.Contains(entry.Key) Then
                eleList.AddRange(entry.Value)
            End If
        Next
        Return eleList
    End Function

    ''' <summary>
    ''' 获取安装专业的族类型id集合
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAZAllElementTypeId(actualIds As List(Of ElementId)) As List(Of ElementId)
        ' Returns those ids in actualIds that are pipe, flex pipe, conduit, wire, fabrication
        ' part, duct, flex duct or cable tray types, plus family symbols. Family symbols whose ids
        ' are gathered into negativeFilteredTypeIds are removed. Each class is a separate
        ' collector appended to this list, so one id can be appended more than once until the
        ' final Distinct.
        Dim typeIdLis = New List(Of ElementId)
        ' Filled from the whole document rather than from actualIds. It can therefore hold ids
        ' outside actualIds; Excluding just passes every element not in it.
        Dim negativeFilteredTypeIds = New List(Of ElementId)()
        ' Restricting the collector to actualIds limits the result to types that have instances.
        ' The Revit API rejects an empty id collection here, so none gives an empty list.
        If actualIds.Count = 0 Then Return typeIdLis
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
       .OfClass(GetType(Plumbing.PipeType)) _
       .WhereElementIsElementType() _
       .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
        .OfClass(GetType(Electrical.ConduitType)) _
        .WhereElementIsElementType() _
        .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
           .OfClass(GetType(Plumbing.FlexPipeType)) _
           .WhereElementIsElementType() _
           .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
           .OfClass(GetType(Electrical.WireType)) _
           .WhereElementIsElementType() _
           .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
           .OfClass(GetType(FabricationPartType)) _
           .WhereElementIsElementType() _
           .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
        .OfClass(GetType(FamilyInstance)) _
        .OfCategory(BuiltInCategory.OST_GenericAnnotation) _
        .WhereElementIsElementType() _
        .ToElementIds().ToList())
        ' Generic annotation symbols added here are not in the exclusion list, so the
        ' family-symbol collector further down appends them again. Distinct at the end leaves one
        ' entry each.
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
        .OfClass(GetType(FamilySymbol)) _
        .OfCategory(BuiltInCategory.OST_GenericAnnotation) _
        .WhereElementIsElementType() _
        .ToElementIds().ToList())
        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
        .OfClass(GetType(Opening)) _
        .WhereElementIsElementType() _
        .ToElementIds().ToList())

        ' From here on, family types are gathered by the categories to be removed from the
        ' family-symbol result below. These include analytical connections, floors, masses, grids,
        ' levels, links, title blocks, annotation and detail symbols, generic models, curtain
        ' panels, duct and pipe accessories, electrical and lighting items. Example: a
        ' pipe-accessory family symbol in actualIds is dropped, while a plumbing-fixture symbol is
        ' kept.
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
           .OfClass(GetType(FamilySymbol)) _
           .OfCategory(BuiltInCategory.OST_AnalyticalPipeConnections) _
           .WhereElementIsElementType() _
           .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
          .OfClass(GetType(FamilyInstance)) _
          .OfCategory(BuiltInCategory.OST_AnalyticalPipeConnections) _
          .WhereElementIsElementType() _
          .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
        .OfClass(GetType(FamilyInstance)) _
        .OfCategory(BuiltInCategory.OST_AnalyticalWireConnections) _
        .WhereElementIsElementType() _
        .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilyInstance)) _
      .OfCategory(BuiltInCategory.OST_AnalyticalDuctConnections) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
     .OfClass(GetType(FamilySymbol)) _
     .OfCategory(BuiltInCategory.OST_AnalyticalDuctConnections) _
     .WhereElementIsElementType() _
     .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
   .OfClass(GetType(FamilyInstance)) _
   .OfCategory(BuiltInCategory.OST_AnalyticalConduitConnections) _
   .WhereElementIsElementType() _
   .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
 .OfClass(GetType(FamilySymbol)) _
 .OfCategory(BuiltInCategory.OST_AnalyticalConduitConnections) _
 .WhereElementIsElementType() _
 .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilyInstance)) _
.OfCategory(BuiltInCategory.OST_AreaNoneDisplayRegions) _
.WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilySymbol)) _
    .OfCategory(BuiltInCategory.OST_AnalyticalConduitConnections) _
    .WhereElementIsElementType() _
    .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
       .OfClass(GetType(FamilySymbol)) _
       .OfCategory(BuiltInCategory.OST_AreaSeparationLineStyles) _
       .WhereElementIsElementType() _
       .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
       .OfClass(GetType(FamilySymbol)) _
       .OfCategory(BuiltInCategory.OST_DimInspect) _
       .WhereElementIsElementType() _
       .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilyInstance)) _
      .OfCategory(BuiltInCategory.OST_PipeCurves) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilySymbol)) _
      .OfCategory(BuiltInCategory.OST_PipeCurves) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilyInstance)) _
      .OfCategory(BuiltInCategory.OST_Floors) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilySymbol)) _
      .OfCategory(BuiltInCategory.OST_Floors) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilyInstance)) _
      .OfCategory(BuiltInCategory.OST_Mass) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilySymbol)) _
    .OfCategory(BuiltInCategory.OST_Mass) _
    .WhereElementIsElementType() _
    .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
     .OfClass(GetType(FamilyInstance)) _
     .OfCategory(BuiltInCategory.OST_Grid) _
     .WhereElementIsElementType() _
     .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilySymbol)) _
    .OfCategory(BuiltInCategory.OST_Grid) _
    .WhereElementIsElementType() _
    .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
     .OfClass(GetType(FamilySymbol)) _
     .OfCategory(BuiltInCategory.OST_Levels) _
     .WhereElementIsElementType() _
     .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
  .OfClass(GetType(FamilySymbol)) _
  .OfCategory(BuiltInCategory.OST_RvtLinks) _
  .WhereElementIsElementType() _
 .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilySymbol)) _
    .OfCategory(BuiltInCategory.OST_TitleBlocks) _
    .WhereElementIsElementType() _
    .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
      .OfClass(GetType(FamilyInstance)) _
      .OfCategory(BuiltInCategory.OST_AnnotationSymbols) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
          .OfClass(GetType(FamilySymbol)) _
          .OfCategory(BuiltInCategory.OST_AnnotationSymbols) _
          .WhereElementIsElementType() _
          .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilyInstance)) _
    .OfCategory(BuiltInCategory.OST_DetailComponents) _
    .WhereElementIsElementType() _
    .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
          .OfClass(GetType(FamilySymbol)) _
          .OfCategory(BuiltInCategory.OST_DetailComponents) _
          .WhereElementIsElementType() _
          .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
          .OfClass(GetType(FamilySymbol)) _
          .OfCategory(BuiltInCategory.OST_GenericModel) _
          .WhereElementIsElementType() _
          .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
          .OfClass(GetType(FamilySymbol)) _
          .OfCategory(BuiltInCategory.OST_CurtainWallPanels) _
          .WhereElementIsElementType() _
          .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
    .OfClass(GetType(FamilyInstance)) _
    .OfCategory(BuiltInCategory.OST_DuctAccessory) _
    .WhereElementIsElementType() _
   .ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
 .OfClass(GetType(FamilySymbol)) _
 .OfCategory(BuiltInCategory.OST_DuctAccessory) _
 .WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilyInstance)) _
.OfCategory(BuiltInCategory.OST_PipeAccessory) _
.WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilySymbol)) _
.OfCategory(BuiltInCategory.OST_PipeAccessory) _
.WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilySymbol)) _
.OfCategory(BuiltInCategory.OST_LightingFixtureSource) _
.WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilySymbol)) _
.OfCategory(BuiltInCategory.OST_ElectricalEquipment) _
.WhereElementIsElementType() _
.ToElementIds().ToList())

        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
.OfClass(GetType(FamilyInstance)) _
.OfCategory(BuiltInCategory.OST_ElectricalEquipment) _
.WhereElementIsElementType() _
.ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
         .OfClass(GetType(FamilySymbol)) _
         .OfCategory(BuiltInCategory.OST_ElectricalFixtures) _
         .WhereElementIsElementType() _
       .ToElementIds().ToList())
        negativeFilteredTypeIds.AddRange(New FilteredElementCollector(mDoc) _
   .OfClass(GetType(FamilySymbol)) _
   .OfCategory(BuiltInCategory.OST_LightingFixtures) _
   .WhereElementIsElementType() _
  .ToElementIds().ToList())

        ' Excluding is called only with a non-empty collection, since the Revit API rejects an
        ' empty exclusion set. With nothing to exclude, every family symbol in actualIds is taken.
        If negativeFilteredTypeIds.Count > 0 Then
            typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
           .OfClass(GetType(FamilySymbol)) _
           .Excluding(negativeFilteredTypeIds) _
           .WhereElementIsElementType() _
           .ToElementIds().ToList())
        Else
            typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
            .OfClass(GetType(FamilySymbol)) _
            .WhereElementIsElementType() _
            .ToElementIds().ToList())
        End If


        If negativeFilteredTypeIds.Count > 0 Then
            typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
             .OfClass(GetType(FamilyInstance)) _
             .Excluding(negativeFilteredTypeIds) _
             .WhereElementIsElementType() _
                  .ToElementIds().ToList())
        Else
            typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
            .OfClass(GetType(FamilyInstance)) _
            .WhereElementIsElementType() _
            .ToElementIds().ToList())
        End If


        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
        .OfClass(GetType(Mechanical.DuctType)) _
        .WhereElementIsElementType() _
   .ToElementIds().ToList())

        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
       .OfClass(GetType(Mechanical.FlexDuctType)) _
       .WhereElementIsElementType() _
       .ToElementIds().ToList())

        typeIdLis.AddRange(New FilteredElementCollector(mDoc, actualIds) _
      .OfClass(GetType(Electrical.CableTrayType)) _
      .WhereElementIsElementType() _
      .ToElementIds().ToList())
        ' ElementId compares by value, so repeated ids collapse to their first occurrence, and the
        ' order of first appearance is kept.
        Return typeIdLis.Distinct().ToList()
    End Function

    ''' <summary>
    ''' Fills a classification record for one element. A stored type-name property wins; otherwise
    ''' keyword matching runs; a record left without a speciality gets the fixed non-installation
    ''' label. elemId must name an element of mDoc, since its Name is read at once.
    ''' </summary>
    Public Function GetElemInfoById(elemId As ElementId) As ElemInfo
        Dim azElem As New ElemInfo
        Dim azElement = mDoc.GetElement(elemId)
        azElem.PathName = mDoc.PathName
        azElem.ElemName = azElement.Name
        ' Without a family-name parameter, FamilyName is "". A type "Standard" then yields the
        ' match text ",Standard" instead of, say, "Elbow,Standard".
        Dim familyNameParam = azElement.Parameter(BuiltInParameter.ELEM_FAMILY_PARAM)
        If (familyNameParam Is Nothing) Then
            azElem.FamilyName = ""
        Else
            azElem.FamilyName = (familyNameParam.AsString)
        End If
        azElem.ElemId = elemId
        Dim pValue = CommInit.PropertyOperate.GetPropertyValue(azElement, ProjectHeler.TypeName)
        Dim pValue1 = CommInit.PropertyOperate.GetPropertyValue(azElement, ProjectHeler.ProfessionName)
        ' The profession value is copied only together with a non-empty type-name value. With an
        ' empty type name and a set profession, SpecialityName stays empty before matching.
        If Not String.IsNullOrEmpty(pValue) Then
            azElem.AlreadyClass = pValue
            azElem.SpecialityName = pValue1
            azElem.TypeName = pValue
        End If
        ' Matching runs when either stored value is missing. Example: type-name property "X" with
        ' an empty profession gives TypeName "X" and an empty SpecialityName, so MateKeyName
        ' searches only keys named "X".
        If String.IsNullOrEmpty(pValue) OrElse String.IsNullOrEmpty(pValue1) Then
            SetElemInfoByClassAndGroupName(azElem, azElement)
        End If
        Debug.Write(azElem.SpecialityName)
        ' This runs after matching, so a record whose matched key has an empty Speciality also
        ' gets this label, replacing the name found above.
        If String.IsNullOrEmpty(azElem.SpecialityName) Then
            azElem.TypeName = "非安装专业"
        End If
        Return azElem
    End Function

    ''' <summary>
    ''' Duct types get fixed names and return without any key lookup. Every other element, including
    ''' family symbols and instances, goes through MateKeyName. Because GetType is compared exactly,
    ''' a subclass of FamilySymbol does not count as FamilySymbol here.
    ''' </summary>
    Private Sub SetElemInfoByClassAndGroupName(ByRef eleInfo As ElemInfo, elem As Element)
        Dim keyName = String.Format("{0},{1}", eleInfo.FamilyName, eleInfo.ElemName)
        Dim objectType As Type = elem.GetType()
        If objectType = GetType(FamilySymbol) OrElse objectType = GetType(FamilyInstance) Then
            Select Case (elem.Category.Id.IntegerValue)
                Case BuiltInCategory.OST_ConduitFitting
                Case BuiltInCategory.OST_PipeAccessory
                Case BuiltInCategory.OST_PipeFitting
                Case BuiltInCategory.OST_Sprinklers
                Case BuiltInCategory.OST_Site
                Case BuiltInCategory.OST_CommunicationDevices, BuiltInCategory.OST_TelephoneDevices
                Case BuiltInCategory.OST_LightingDevices, BuiltInCategory.OST_DataDevices, BuiltInCategory.OST_LightingFixtures
                Case BuiltInCategory.OST_ElectricalFixtures, BuiltInCategory.OST_ElectricalEquipment
                Case BuiltInCategory.OST_PlumbingFixtures
                Case BuiltInCategory.OST_DuctAccessory, BuiltInCategory.OST_DuctTerminal
                Case BuiltInCategory.OST_Furniture
                Case BuiltInCategory.OST_FireAlarmDevices
                Case BuiltInCategory.OST_SpecialityEquipment, BuiltInCategory.OST_MechanicalEquipment
            End Select
        ElseIf objectType = GetType(Mechanical.DuctType) Then
            ' Fixed values: the duct type name and the HVAC speciality. Keyword rules never apply
            ' to duct types.
            eleInfo.TypeName = "风管"
            eleInfo.SpecialityName = "暖通"
            Return
        End If
        ' Assigning the result back through the ByRef parameter lets the caller see the updated
        ' record, whether ElemInfo is a class or a structure.
        eleInfo = MateKeyName(eleInfo)
    End Sub
    ''' <summary>
    ''' Picks the key subset from the fields already filled. A known type name limits the search to
    ''' keys with that Name. A known speciality limits it to keys with that Speciality. With neither
    ''' known, the whole list is searched.
    ''' </summary>
    Private Function MateKeyName(eleInfo As ElemInfo) As ElemInfo
        Dim resultEleInfo = eleInfo
        If Not String.IsNullOrEmpty(eleInfo.TypeName) AndAlso String.IsNullOrEmpty(eleInfo.SpecialityName) Then
            resultEleInfo = ClassNameAndSpecialityNameIsNull(eleInfo)
            ' When the Name-restricted search left the speciality empty, the whole list is
            ' searched next. A match there may replace the stored type name with another key's
            ' Name.
            If String.IsNullOrEmpty(eleInfo.SpecialityName) Then
                resultEleInfo = ClassNameIsNullAndSpecialityNameIsNull(eleInfo)
            End If
        ElseIf Not String.IsNullOrEmpty(eleInfo.SpecialityName) AndAlso String.IsNullOrEmpty(eleInfo.TypeName) Then
            resultEleInfo = SpecialityNameAndClassNameIsNull(eleInfo)
        Else
            resultEleInfo = ClassNameIsNullAndSpecialityNameIsNull(eleInfo)
        End If
        Return resultEleInfo
    End Function

    ''' <summary>
    ''' Searches the full key list. A match overwrites TypeName, GroupName and SpecialityName; with
    ''' no match the record comes back unchanged.
    ''' </summary>
    Private Function ClassNameIsNullAndSpecialityNameIsNull(eleInfo As ElemInfo) As ElemInfo
        Dim resultEleInfo = eleInfo
        Dim keyName = String.Format("{0},{1}", eleInfo.FamilyName, eleInfo.ElemName)
        Dim classKey As ClassificationKey = ElemMateKey(keyName)
        If classKey IsNot Nothing Then
            eleInfo.TypeName = classKey.Name
            eleInfo.GroupName = classKey.GroupName
            eleInfo.SpecialityName = classKey.Speciality
        End If
        resultEleInfo = eleInfo
        Return resultEleInfo
    End Function

    Private Function ClassNameAndSpecialityNameIsNull(eleInfo As ElemInfo) As ElemInfo
        Dim resultEleInfo = eleInfo
        If Not String.IsNullOrEmpty(eleInfo.TypeName) Then
            ' Only keys whose Name equals the stored type name are candidates. When there are
            ' none, the record is returned as is, which leaves MateKeyName to fall back to the
            ' full list.
            Dim clKeyList = ClassificationKeyList.Where(Function(x) x.Name = eleInfo.TypeName).ToList()
            If clKeyList.Count = 0 Then
                Return resultEleInfo
            End If
            Dim keyName = String.Format("{0},{1}", eleInfo.FamilyName, eleInfo.ElemName)
            Dim classKey As ClassificationKey = ElemMateKey(keyName, clKeyList)
            If classKey IsNot Nothing Then
                eleInfo.TypeName = classKey.Name
                eleInfo.GroupName = classKey.GroupName
                eleInfo.SpecialityName = classKey.Speciality
            End If
            resultEleInfo = eleInfo
        End If
        Return resultEleInfo
    End Function

    Private Function SpecialityNameAndClassNameIsNull(eleInfo As ElemInfo) As ElemInfo
        Dim resultEleInfo = eleInfo
        If Not String.IsNullOrEmpty(eleInfo.SpecialityName) Then
            ' Restricted to keys of the stored speciality, so a match only reassigns
            ' SpecialityName to the same value while filling TypeName and GroupName.
            Dim clKeyList = ClassificationKeyList.Where(Function(x) x.Speciality = eleInfo.SpecialityName).ToList()
            If clKeyList.Count = 0 Then
                Return resultEleInfo
            End If
            Dim keyName = String.Format("{0},{1}", eleInfo.FamilyName, eleInfo.ElemName)
            Dim classKey As ClassificationKey = ElemMateKey(keyName, clKeyList)
            If classKey IsNot Nothing Then
                eleInfo.TypeName = classKey.Name
                eleInfo.GroupName = classKey.GroupName
                eleInfo.SpecialityName = classKey.Speciality
            End If
            resultEleInfo = eleInfo
        End If
        Return resultEleInfo
    End Function
    ''' <summary>
    ''' Returns the first key, in ascending OrderId, whose KeyWord matches keyName, or Nothing when
    ''' none does. OrderBy is stable, so keys with equal OrderId are tried in list order, and the
    ''' lower OrderId wins when two keys match.
    ''' </summary>
    Private Function ElemMateKey(keyName As String) As ClassificationKey
        Dim clKey As ClassificationKey = Nothing
        For Each item As ClassificationKey In ClassificationKeyList.OrderBy(Function(x) x.OrderId)
            If MateKey(keyName, item.KeyWord) Then
                clKey = item
                Exit For
            End If
        Next
        Return clKey
    End Function
    ''' <summary>
    ''' Same first-match search, but over a subset the caller has already narrowed by Name or
    ''' Speciality.
    ''' </summary>
    Private Function ElemMateKey(keyName As String, clasList As List(Of ClassificationKey)) As ClassificationKey
        Dim clKey As ClassificationKey = Nothing
        For Each item As ClassificationKey In clasList.OrderBy(Function(x) x.OrderId)
            If MateKey(keyName, item.KeyWord) Then
                clKey = item
                Exit For
            End If
        Next
        Return clKey
    End Function
    ''' <summary>
    ''' KeyWord grammar: commas separate parts, any one of which may match. Within a part, "|"
    ''' separates alternatives and ";" joins pieces that must all appear. Every test is a plain
    ''' substring search in the "FamilyName,ElemName" text. The key must not be Nothing, since Split
    ''' is called on it.
    ''' </summary>
    Private Function MateKey(str As String, key As String) As Boolean
        Dim isMate As Boolean = False
        Dim keyStrs = key.Split(",")
        For Each itemKey As String In keyStrs
            ' Blank parts, such as the gap in "A,,B", are skipped rather than counted as matches.
            If String.IsNullOrWhiteSpace(itemKey) Then
                Continue For
            End If
            ' The branch tests the whole key, not this part. Once any part contains "|", every
            ' part goes through MateKeyOr, which also handles ";" and plain pieces. Example:
            ' "A;B,C" has no "|", so "C" reaches MateKeyAnd, which splits it to just "C" and does
            ' a plain substring test.
            If key.IndexOf("|") > -1 Then
                isMate = MateKeyOr(str, itemKey)
            ElseIf key.IndexOf(";") > -1 Then
                isMate = MateKeyAnd(str, itemKey)
            Else
                isMate = str.Contains(itemKey)
            End If
            If isMate Then
                Exit For
            End If
        Next
        Return isMate
    End Function

    ''' <summary>
    ''' True only if every ";" piece occurs in str; it stops at the first missing piece. Example:
    ''' "Elbow;Steel" against "Pipe Elbow,Steel" finds both and is True; against "Pipe Elbow,Copper"
    ''' it misses "Steel" and is False. An empty piece, as in "A;", occurs in any string.
    ''' </summary>
    Private Function MateKeyAnd(str As String, andKey As String) As Boolean
        Dim result As Boolean = False
        Dim andKeyArr = andKey.Split(";")
        For Each key As String In andKeyArr
            result = str.Contains(key)
            If Not result Then
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' ";" binds tighter than "|": "A;B|C" matches when str holds both A and B, or holds C. An
    ''' empty piece, as from "A|", matches every string, because Contains("") is True.
    ''' </summary>
    Private Function MateKeyOr(str As String, orKey As String) As Boolean
        Dim isMate As Boolean = False
        If orKey.IndexOf(";") > -1 Then
            Dim orKeyArr = orKey.Split("|")
            For Each key As String In orKeyArr
                If key.IndexOf(";") > -1 Then
                    isMate = MateKeyAnd(str, key)
                Else
                    isMate = str.Contains(key)
                End If
                If isMate Then
                    Exit For
                End If
            Next
        Else
            ' Without ";" each alternative is a plain substring test, and the first hit ends the
            ' loop.
            Dim orKeyArr = orKey.Split("|")
            For Each key As String In orKeyArr
                isMate = str.Contains(key)
                If isMate Then
                    Exit For
                End If
            Next
        End If


        Return isMate
    End Function
End Class
