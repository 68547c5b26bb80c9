' Matches model elements in the active Revit view to the marks that label them, then changes each
' matched element to a type named after its mark; TargetType decides whether columns, walls, beams
' or doors and windows are handled. Analyse first collects the marks: tags, annotation symbols,
' text notes, marked lines, and CAD text and curves from DWG layers. It then links each mark to
' one element, either directly through a tag, by following a chain of leader lines, or by picking
' the nearest suitably aligned element. Each link becomes an ElementReplaceItem, and
' _listHandledIds records every claimed element so that later searches exclude it, which makes the
' order of the passes significant. ExecuteReplace then creates any missing types in one
' transaction and reassigns the element types in a second.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports RevitDevHelper
Imports RevitDevHelper.GeometryHelper
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports DevExpress.XtraEditors
Imports RevitGeometryLib

''' <summary>
''' All analysis state belongs to one instance, and the lists are only appended to. Use a fresh
''' instance for each analysis run.
''' </summary>
Public Class ElementReplaceBLL

    Private doc As Document

    ''' <summary>
    ''' Groups of marked element ids. In ReadData the first element of each group decides whether
    ''' the whole group is read as annotation symbols, text notes, tags or lines.
    ''' </summary>
    Private dicMarkTag As Dictionary(Of Integer, IEnumerable(Of ElementId))

    Private _targetType As TargetType = TargetType.柱

    ''' <summary>
    ''' When 0, generated names are the mark token plus a space and the element's current type name;
    ''' any other value gives the bare mark token.
    ''' </summary>
    Private _nameReplaceType As Byte = 0

    Private _listElementIds As New List(Of ElementId)

    ''' <summary>
    ''' Ids the user picked. When this list is non-empty, ListRealResult keeps only the result items
    ''' and element ids found in it.
    ''' </summary>
    Private _listSelectedIds As New List(Of ElementId)

    ''' <summary>
    ''' Marked detail or model lines. Only these lines count as leader lines when a text note or
    ''' annotation is linked through lines.
    ''' </summary>
    Private lineList As New List(Of CurveElement)

    Private _annotationList As New List(Of AnnotationSymbol)

    Private _tagList As New List(Of IndependentTag)

    Private _textNoteList As New List(Of TextNote)

    Private _cadTextList As New List(Of CADTextData)

    ''' <summary>
    ''' Curves read from the DWG layers. They are the leader-line candidates for CAD text.
    ''' </summary>
    Private _cadCurveList As New List(Of Curve)

    Private _listResult As New List(Of ElementReplaceItem)

    ''' <summary>
    ''' Cache behind ListRealResult. It is built on first read, or supplied by the second
    ''' constructor.
    ''' </summary>
    Private _listRealResult As List(Of ElementReplaceItem) = Nothing

    ''' <summary>
    ''' Model elements already assigned to a result item. The geometric searches turn it into an
    ''' ExclusionFilter, so each element is claimed at most once, and whichever source claims it
    ''' first wins.
    ''' </summary>
    Private _listHandledIds As New List(Of ElementId)

    Private frmWaiting As New WaitingForm()

    Public ReadOnly Property TargetType As TargetType
        Get
            Return _targetType
        End Get
    End Property

    Public ReadOnly Property ListElementIds As List(Of ElementId)
        Get
            Return _listElementIds
        End Get
    End Property

    Public ReadOnly Property ListSelectedIds As List(Of ElementId)
        Get
            Return _listSelectedIds
        End Get
    End Property

    Public ReadOnly Property AnnotationList As List(Of AnnotationSymbol)
        Get
            Return _annotationList
        End Get
    End Property

    Public ReadOnly Property TagList As List(Of IndependentTag)
        Get
            Return _tagList
        End Get
    End Property

    Public ReadOnly Property TextNoteList As List(Of TextNote)
        Get
            Return _textNoteList
        End Get
    End Property

    Public Property CadTextList As List(Of CADTextData)
        Set(value As List(Of CADTextData))
            _cadTextList = value
        End Set
        Get
            Return _cadTextList
        End Get
    End Property

    Public ReadOnly Property ListResultItems As List(Of ElementReplaceItem)
        Get
            Return _listResult
        End Get
    End Property

    ''' <summary>
    ''' The first read fixes the result. Later changes to ListSelectedIds or _listResult are not
    ''' reflected, so read this only after Analyse has run and the selection is set.
    ''' </summary>
    Public ReadOnly Property ListRealResult As List(Of ElementReplaceItem)
        Get
            If _listRealResult IsNot Nothing Then
                Return _listRealResult
            End If

            ' With no selection the cache refers to the same list object as _listResult, not to a
            ' copy.
            If ListSelectedIds.Count = 0 Then
                _listRealResult = _listResult
            Else
                _listRealResult = New List(Of ElementReplaceItem)
                For Each eItem In _listResult
                    ' Ids are compared by IntegerValue. An item whose elements include none of the
                    ' selected ids is dropped entirely.
                    Dim list1 = eItem.ListElemIds.Where(Function(e) _listSelectedIds.Exists(Function(s) s.IntegerValue = e.IntegerValue)).ToList()
                    If list1 IsNot Nothing AndAlso list1.Count > 0 Then
                        ' The new item keeps the mark id and both names but carries only the
                        ' selected subset of element ids.
                        Dim newReplaceItem As New ElementReplaceItem(eItem.Id, eItem.Name, eItem.OriginName, list1)
                        _listRealResult.Add(newReplaceItem)
                    End If
                Next
            End If
            Return _listRealResult
        End Get
    End Property

    Public ReadOnly Property ListHandledIds As List(Of ElementId)
        Get
            Return _listHandledIds
        End Get
    End Property

    ''' <summary>
    ''' Constructor used for analysis. dicMark supplies the marked groups, and nameReplaceType
    ''' chooses how names are built.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal dicMark As Dictionary(Of Integer, IEnumerable(Of ElementId)), targetType As TargetType, ByVal nameReplaceType As Byte)
        Me.doc = doc
        Me.dicMarkTag = dicMark
        _targetType = targetType
        _nameReplaceType = nameReplaceType
    End Sub

    ''' <summary>
    ''' Constructor used to execute a prepared list. ListRealResult returns listItem directly,
    ''' without any selection filtering.
    ''' </summary>
    Public Sub New(ByVal doc As Document, targetType As TargetType, ByVal listItem As List(Of ElementReplaceItem))
        Me.doc = doc
        _targetType = targetType
        _listRealResult = listItem
    End Sub

    ''' <summary>
    ''' Constructor for the type and level queries. It has no marks and no results.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal targetType As TargetType)
        Me.doc = doc
        _targetType = targetType
    End Sub

    ''' <summary>
    ''' The steps must run in this order: FilterElements, then ReadData fills the mark lists, then
    ''' AnalyseData links the marks. The lists are never cleared, so a second call adds to what the
    ''' first one collected. The result is sorted by the generated name.
    ''' </summary>
    Public Function Analyse() As List(Of ElementReplaceItem)
        FilterElements()
        ReadData()
        AnalyseData()
        _listResult = _listResult.OrderBy(Function(r) r.Name).ToList()
        Return _listResult
    End Function

    ''' <summary>
    ''' Runs two transactions. The first makes sure a type with each target name exists. The second,
    ''' which starts only after the first has committed, moves the elements onto those types. An
    ''' exception is rethrown unchanged, and the waiting form is closed either way.
    ''' </summary>
    Public Function ExecuteReplace()
        Try
            frmWaiting.Show(Nothing)
            frmWaiting.SetProgress(5)
            Using ts As Transaction = New Transaction(doc)
                ts.Start("duplicate element type")
                ' The type collector is rebuilt for every item. That way a type duplicated for an
                ' earlier item is found for a later item with the same name, instead of being
                ' duplicated again under a name that already exists (which Revit rejects).
                For Each eItem In ListRealResult
                    ' Beams get the size-checking duplicate path, which may rename the item.
                    ' Columns, walls and doors or windows only look up or duplicate the type.
                    If _targetType = TargetType.梁 Then
                        Dim allBeamTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
                        DuplicateBeamSymbol(eItem, allBeamTypes)
                    ElseIf _targetType = TargetType.柱 Then
                        Dim allPoleTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElements()
                        DuplicateSymbol(eItem, allPoleTypes)
                    ElseIf _targetType = TargetType.墙 Then
                        Dim allWallTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(WallType)).OfCategory(BuiltInCategory.OST_Walls).ToElements()
                        DuplicateSymbol(eItem, allWallTypes)
                    ElseIf _targetType = TargetType.门窗 Then
                        Dim allDoorWinTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows})).ToElements()
                        DuplicateSymbol(eItem, allDoorWinTypes)
                    End If
                Next
                ts.Commit()
            End Using

            frmWaiting.SetProgress(10)
            ' The types are collected again in this transaction so that the newly committed
            ' duplicates are among the candidates that ReplaceElementType searches.
            Using ts As Transaction = New Transaction(doc)
                ts.Start("change element type")
                If _targetType = TargetType.梁 Then
                    Dim allBeamTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
                    ReplaceElementType(ListRealResult, allBeamTypes)
                ElseIf _targetType = TargetType.柱 Then
                    Dim allPoleTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElements()
                    ReplaceElementType(ListRealResult, allPoleTypes)
                ElseIf _targetType = TargetType.墙 Then
                    Dim allWallTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(WallType)).OfCategory(BuiltInCategory.OST_Walls).ToElements()
                    ReplaceElementType(ListRealResult, allWallTypes)
                ElseIf _targetType = TargetType.门窗 Then
                    Dim allDoorWinTypes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows})).ToElements()
                    ReplaceElementType(ListRealResult, allDoorWinTypes)
                End If
                ts.Commit()
            End Using
        Catch ex As Exception
            Throw
        Finally
            frmWaiting.Close()
        End Try
    End Function

    ''' <summary>
    ''' The first element of the item stands for the whole group. A type matches when its name
    ''' equals the item name ignoring case and it belongs to the same family as that element's
    ''' current type. If none exists, the current type is duplicated under the item name and its
    ''' property entity is copied over.
    ''' </summary>
    Private Sub DuplicateSymbol(replaceItem As ElementReplaceItem, Symbols As IList(Of Element))
        Dim elemFirst = doc.GetElement(replaceItem.ListElemIds(0))
        Dim systemElemType As ElementType = CType(doc.GetElement(elemFirst.GetTypeId()), ElementType)
        ' The lambda is typed as ElementType, so the elements in Symbols are handled as
        ' ElementType (both FamilySymbol and WallType are ElementTypes).
        Dim findElem As Element = Symbols.FirstOrDefault(Function(e As ElementType) e.Name.ToUpper().Equals(replaceItem.Name.ToUpper()) AndAlso e.FamilyName.Equals(systemElemType.FamilyName))
        If findElem Is Nothing Then
            findElem = systemElemType.Duplicate(replaceItem.Name)
            CopyExtensionEntity(systemElemType, findElem)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same name-and-family lookup as the duplication step, then changes every element id
    ''' of an item to the found type in a single ChangeTypeId call. The waiting form is given the
    ''' item count and 90, then advanced once per item.
    ''' </summary>
    Private Sub ReplaceElementType(listItem As List(Of ElementReplaceItem), symbols As IList(Of Element))
        frmWaiting.AutoProgressSet(listItem.Count, 90)
        For Each replaceItem In listItem
            Dim elemFirst = doc.GetElement(replaceItem.ListElemIds(0))
            Dim systemElemType As ElementType = CType(doc.GetElement(elemFirst.GetTypeId()), ElementType)
            Dim findElem As Element = symbols.FirstOrDefault(Function(e As ElementType) e.Name.ToUpper().Equals(replaceItem.Name.ToUpper()) AndAlso e.FamilyName.Equals(systemElemType.FamilyName))
            Element.ChangeTypeId(doc, replaceItem.ListElemIds, findElem.Id)
            frmWaiting.AutoProgress()
        Next
    End Sub

    ''' <summary>
    ''' If no type with this name exists in the beam's family, the current symbol is duplicated. If
    ''' one exists but its b/h size differs, the item is renamed with a numeric suffix and the
    ''' lookup is retried. Example: "KL1 300x600" exists with another size, so the item becomes "KL1
    ''' 300x600-1"; if that also differs it becomes "KL1 300x600-2". The recursion stops at a free
    ''' name or at a type of equal size. Renaming changes replaceItem.Name itself, so the later
    ''' ReplaceElementType looks for the suffixed name.
    ''' </summary>
    Private Sub DuplicateBeamSymbol(replaceItem As ElementReplaceItem, beamSymbols As IList(Of Element), Optional afterIndex As Int16 = 0)
        Dim sameBeam = CType(doc.GetElement(replaceItem.ListElemIds(0)), FamilyInstance)
        Dim findElem As Element = beamSymbols.FirstOrDefault(Function(e As FamilySymbol) e.Name.ToUpper().Equals(replaceItem.Name.ToUpper()) AndAlso e.FamilyName.Equals(sameBeam.Symbol.FamilyName))
        If findElem Is Nothing Then
            findElem = sameBeam.Symbol.Duplicate(replaceItem.Name)
            CopyExtensionEntity(sameBeam.Symbol, findElem)
        Else
            Dim checkSymbol = CType(doc.GetElement(replaceItem.ListElemIds(0)), FamilyInstance).Symbol
            Dim isEqual = BeamSymbolSizeEqual(checkSymbol, CType(findElem, FamilySymbol))
            If Not isEqual Then
                If afterIndex = 0 Then
                    afterIndex += 1
                    replaceItem.Name = replaceItem.Name & "-" & afterIndex.ToString()
                Else
                    ' Removes the previous index from the end of the name before the next index is
                    ' appended, which turns "-1" into "-2".
                    Dim oriName = replaceItem.Name.TrimEnd(afterIndex.ToString())
                    afterIndex += 1
                    replaceItem.Name = oriName & afterIndex.ToString()
                End If
                Call DuplicateBeamSymbol(replaceItem, beamSymbols, afterIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The property entity is read from the source type through RevitDBOClass and attached to the
    ''' new type. Nothing is copied when the source has none, and the return value of AddProperty is
    ''' not used.
    ''' </summary>
    Private Sub CopyExtensionEntity(originElem As Element, targetElem As Element)
        Dim propEntity = RevitDBOClass.GetPropertyEntity(originElem)
        If Not propEntity Is Nothing Then
            Dim ret = RevitDBOClass.AddProperty(targetElem, propEntity)
        End If
    End Sub

    ''' <summary>
    ''' Compares the sizes of two symbols. The first symbol's width is taken from "b" and, if that
    ''' fails, from "B"; either may equal the second symbol's "b" or "B". The heights are compared
    ''' the same way with "h" and "H". Only exact double equality counts, and a missing or
    ''' non-positive value on the first symbol does not match. Example: first b=1.0, H=2.0 against
    ''' second B=1.0, h=2.0 gives True.
    ''' </summary>
    Private Function BeamSymbolSizeEqual(firstSymbol As FamilySymbol, secondSymbol As FamilySymbol) As Boolean
        Dim firstBParam = firstSymbol.LookupParameter("b")
        Dim firstCapBParam = firstSymbol.LookupParameter("B")
        Dim firstHParam = firstSymbol.LookupParameter("h")
        Dim firstCapHParam = firstSymbol.LookupParameter("H")
        Dim secdBParam = secondSymbol.LookupParameter("b")
        Dim secdCapBParam = secondSymbol.LookupParameter("B")
        Dim secdHParam = secondSymbol.LookupParameter("h")
        Dim secdCapHParam = secondSymbol.LookupParameter("H")
        ' The first symbol's "B" is tried only when this whole condition fails. Once "b" matches,
        ' a height mismatch returns False without falling back to "B".
        If firstBParam IsNot Nothing AndAlso firstBParam.AsDouble() > 0 AndAlso ((secdBParam IsNot Nothing AndAlso firstBParam.AsDouble() = secdBParam.AsDouble()) OrElse (secdCapBParam IsNot Nothing AndAlso firstBParam.AsDouble() = secdCapBParam.AsDouble())) Then
            If firstHParam IsNot Nothing AndAlso firstHParam.AsDouble() > 0 AndAlso ((secdHParam IsNot Nothing AndAlso firstHParam.AsDouble() = secdHParam.AsDouble()) OrElse (secdCapHParam IsNot Nothing AndAlso firstHParam.AsDouble() = secdCapHParam.AsDouble())) Then
                Return True
            ElseIf firstCapHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() > 0 AndAlso ((secdHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() = secdHParam.AsDouble()) OrElse (secdCapHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() = secdCapHParam.AsDouble())) Then
                Return True
            End If
        ElseIf firstCapBParam IsNot Nothing AndAlso firstCapBParam.AsDouble() > 0 AndAlso ((secdBParam IsNot Nothing AndAlso firstCapBParam.AsDouble() = secdBParam.AsDouble()) OrElse (secdCapBParam IsNot Nothing AndAlso firstCapBParam.AsDouble() = secdCapBParam.AsDouble())) Then
            If firstHParam IsNot Nothing AndAlso firstHParam.AsDouble() > 0 AndAlso ((secdHParam IsNot Nothing AndAlso firstHParam.AsDouble() = secdHParam.AsDouble()) OrElse (secdCapHParam IsNot Nothing AndAlso firstHParam.AsDouble() = secdCapHParam.AsDouble())) Then
                Return True
            ElseIf firstCapHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() > 0 AndAlso ((secdHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() = secdHParam.AsDouble()) OrElse (secdCapHParam IsNot Nothing AndAlso firstCapHParam.AsDouble() = secdCapHParam.AsDouble())) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Collects all instances of the target kind that are visible in the active view. Columns
    ''' include both structural and architectural categories, and doors and windows are gathered
    ''' together.
    ''' </summary>
    Private Sub FilterElements()
        If _targetType = TargetType.柱 Then
            Dim poles As ICollection(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElementIds()
            _listElementIds.AddRange(poles)
        ElseIf _targetType = TargetType.墙 Then
            Dim walls As ICollection(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Wall)).ToElementIds()
            _listElementIds.AddRange(walls)
        ElseIf _targetType = TargetType.梁 Then
            Dim beams As ICollection(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElementIds()
            _listElementIds.AddRange(beams)
        ElseIf _targetType = TargetType.门窗 Then
            Dim drwins As ICollection(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows})).ToElementIds()
            _listElementIds.AddRange(drwins)
        End If
    End Sub

    ''' <summary>
    ''' Sorts each marked group into the list for its kind, judged by the group's first element.
    ''' Each group must therefore be non-empty and hold one kind only, because the casts apply to
    ''' every member. Groups of any other kind are ignored.
    ''' </summary>
    Private Sub ReadData()
        For Each markItem As KeyValuePair(Of Integer, IEnumerable(Of ElementId)) In dicMarkTag
            Dim elemFirst = doc.GetElement(markItem.Value(0))
            If TypeOf elemFirst Is AnnotationSymbol Then
                For Each elemId As ElementId In markItem.Value
                    Dim elem = doc.GetElement(elemId)
                    _annotationList.Add(CType(elem, AnnotationSymbol))
                Next
            ElseIf TypeOf elemFirst Is TextNote Then
                For Each elemId As ElementId In markItem.Value
                    Dim elem As Element = doc.GetElement(elemId)
                    _textNoteList.Add(CType(elem, TextNote))
                Next
            ElseIf TypeOf elemFirst Is IndependentTag Then
                For Each elemId As ElementId In markItem.Value
                    Dim elem As Element = doc.GetElement(elemId)
                    _tagList.Add(CType(elem, IndependentTag))
                Next
            ElseIf TypeOf elemFirst Is CurveElement Then
                For Each elemId As ElementId In markItem.Value
                    Dim elem As Element = doc.GetElement(elemId)
                    lineList.Add(CType(elem, CurveElement))
                Next
            End If
        Next
        ' Each layer key in ZFCol is looked up in AllLayerCol. Its CADTextData entries go to the
        ' CAD text list and its Curve entries to the CAD curve list, and both lists are later used
        ' by GetLinkElement for CAD text. These entries are appended to any CAD text already set
        ' through the property.
        If RevitDwgClass.ZFCol IsNot Nothing AndAlso RevitDwgClass.ZFCol.Count > 0 Then
            If RevitDwgClass.AllLayerCol IsNot Nothing AndAlso RevitDwgClass.AllLayerCol.Count > 0 Then
                For Each layer In RevitDwgClass.ZFCol
                    If RevitDwgClass.AllLayerCol.contains(layer) Then
                        Dim dwgLayer = RevitDwgClass.AllLayerCol(layer)
                        If dwgLayer IsNot Nothing Then
                            For Each eachData In dwgLayer
                                If TypeOf eachData Is CADTextData Then
                                    _cadTextList.Add(CType(eachData, CADTextData))
                                ElseIf TypeOf eachData Is Curve Then
                                    _cadCurveList.Add(CType(eachData, Curve))
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order is deliberate. Tags come first because they name their element directly;
    ''' annotations, text notes and CAD text follow using geometry. Each claimed element is excluded
    ''' from the later searches, so earlier sources take precedence.
    ''' </summary>
    Private Sub AnalyseData()
        AnalyseTag(_tagList)
        AnalyseAnnotation(_annotationList)
        AnalyseTextNote(_textNoteList)
        AnalyseCadText(_cadTextList)
        AnlyseSecondTime()
        If _targetType = TargetType.梁 Then
            ' The loop bound is evaluated once, so items that FindPointSide adds during the loop
            ' are not visited here. They are followed by the recursion inside FindSameNameBeam
            ' instead.
            For i As Integer = 0 To _listResult.Count - 1 Step 1
                Dim eachItem = _listResult(i)
                Dim beamElem = doc.GetElement(eachItem.ListElemIds(0))
                ' For a beam run, the first element of each item seeds the search for collinear
                ' neighbour beams with matching or differing sizes.
                FindSameNameBeam(beamElem, eachItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks whose own id does not yet appear as a result Id are analysed again. By now more
    ''' elements are excluded, so a geometric search can settle on a different, unclaimed element.
    ''' CAD text is not repeated, because its items carry id -1 and cannot be told apart.
    ''' </summary>
    Private Sub AnlyseSecondTime()
        Dim lastTags = _tagList.Where(Function(l) Not _listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue))?.ToList()
        Dim lastAnnotations = _annotationList.Where(Function(l) Not _listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue))?.ToList()
        Dim lastTextNotes = _textNoteList.Where(Function(l) Not _listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue))?.ToList()
        If lastTags IsNot Nothing AndAlso lastTags.Count > 0 Then
            AnalyseTag(lastTags)
        End If

        If lastAnnotations IsNot Nothing AndAlso lastAnnotations.Count > 0 Then
            AnalyseAnnotation(lastAnnotations)
        End If

        If lastTextNotes IsNot Nothing AndAlso lastTextNotes.Count > 0 Then
            AnalyseTextNote(lastTextNotes)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on TargetType. The beam branch is written inline and follows the same pattern as
    ''' the column, wall and door/window helpers.
    ''' </summary>
    Private Sub AnalyseTag(list As List(Of IndependentTag))
        If _targetType = TargetType.柱 Then
            AnalyseTagPole(list)
        ElseIf _targetType = TargetType.墙 Then
            AnalyseTagWall(list)
        ElseIf _targetType = TargetType.梁 Then
            For Each tag In list
                ' The letter test ignores case. The tagged element is then fetched through
                ' RevitVersionClass.TaggedLoaclElementid.
                If tag.TagText.ToUpper().Contains("L") Then
                    Dim elem = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))
                    If TypeOf elem Is FamilyInstance AndAlso elem.Category.Id = Category.GetCategory(doc, BuiltInCategory.OST_StructuralFraming).Id Then
                        ' The item is built before the duplicate check and simply dropped when the
                        ' beam was already claimed by an earlier mark.
                        Dim replaceName As String = CreateBeamName(tag.TagText, CType(elem, FamilyInstance))
                        Dim newElemItem = New ElementReplaceItem(tag.Id, replaceName, CType(elem, FamilyInstance).Symbol.Name, elem.Id)
                        If _listHandledIds.Exists(Function(l) l.IntegerValue = elem.Id.IntegerValue) Then
                            Continue For
                        End If
                        _listResult.Add(newElemItem)
                        _listHandledIds.Add(elem.Id)
                    End If
                End If
            Next
        ElseIf _targetType = TargetType.门窗 Then
            AnalyseTagDoorWin(list)
        End If
    End Sub

    ''' <summary>
    ''' Tags whose text contains "Z" are linked to their tagged element when it is a column instance
    ''' (architectural or structural). Each new column is recorded in _listHandledIds so later marks
    ''' skip it.
    ''' </summary>
    Private Sub AnalyseTagPole(list As List(Of IndependentTag))
        Dim listCategory = {BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns}
        For Each tag In list
            If tag.TagText.ToUpper().Contains("Z") Then
                Dim elem = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))
                ' The category id's integer value is compared against the two BuiltInCategory
                ' values in the array.
                If TypeOf elem Is FamilyInstance AndAlso listCategory.Contains(elem.Category.Id.IntegerValue) Then
                    Dim replaceName As String = CreatePoleName(tag.TagText, CType(elem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(tag.Id, replaceName, CType(elem, FamilyInstance).Symbol.Name, elem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = elem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(elem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tags whose text contains "Q" are linked to a tagged Wall. The original name comes from the
    ''' wall's type, read null-safely.
    ''' </summary>
    Private Sub AnalyseTagWall(list As List(Of IndependentTag))
        Dim listCategory = {BuiltInCategory.OST_Walls}
        For Each tag In list
            If tag.TagText.ToUpper().Contains("Q") Then
                Dim elem = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))
                If TypeOf elem Is Wall Then
                    Dim replaceName As String = CreateWallName(tag.TagText, elem)
                    Dim newElemItem = New ElementReplaceItem(tag.Id, replaceName, doc.GetElement(elem.GetTypeId())?.Name, elem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = elem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(elem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tags whose text contains "C" or "M" are linked to a tagged door or window instance. Which of
    ''' the two letters appeared does not matter at this stage.
    ''' </summary>
    Private Sub AnalyseTagDoorWin(list As List(Of IndependentTag))
        Dim listCategory = {BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows}
        For Each tag In list
            If tag.TagText.ToUpper().Contains("C") OrElse tag.TagText.ToUpper().Contains("M") Then
                Dim elem = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))
                If TypeOf elem Is FamilyInstance AndAlso listCategory.Contains(elem.Category.Id.IntegerValue) Then
                    Dim replaceName As String = CreateDoorWinName(tag.TagText, CType(elem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(tag.Id, replaceName, CType(elem, FamilyInstance).Symbol.Name, elem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = elem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(elem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For annotation symbols, any string parameter containing the target letter counts as a mark
    ''' text. The symbol is then linked to an element geometrically through GetLinkElement.
    ''' </summary>
    Private Sub AnalyseAnnotation(list As List(Of AnnotationSymbol))
        If _targetType = TargetType.柱 Then
            AnalyseAnnotationPole(list)
        ElseIf _targetType = TargetType.墙 Then
            AnalyseAnnotationWall(list)
        ElseIf _targetType = TargetType.梁 Then
            For Each aota In list
                Dim aotaParams = aota.ParametersMap
                Dim listParams As New List(Of String)
                For Each eachP As Parameter In aotaParams
                    Dim strValue = eachP.AsString()
                    If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("L") Then
                        listParams.Add(strValue)
                    End If
                Next
                If listParams.Count > 0 Then
                    Dim linkElem = GetLinkElement(aota)
                    If linkElem IsNot Nothing Then
                        Dim nameStr = listParams.FirstOrDefault(Function(s) Regex.IsMatch(s, "[\u4e00-\u9fa5]") = False)
                        Dim StrExecute As String
                        If String.IsNullOrEmpty(nameStr) Then
                            StrExecute = CreateBeamName(listParams(0), CType(linkElem, FamilyInstance))
                        Else
                            StrExecute = CreateBeamName(nameStr, CType(linkElem, FamilyInstance))
                        End If
                        Dim newElemItem = New ElementReplaceItem(aota.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                        If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                            Continue For
                        End If
                        _listResult.Add(newElemItem)
                        _listHandledIds.Add(linkElem.Id)
                    End If
                End If
            Next
        ElseIf _targetType = TargetType.门窗 Then
            AnalyseAnnotationDoorWin(list)
        End If
    End Sub

    ''' <summary>
    ''' Works like the beam branch, but uses "Z" and column names.
    ''' </summary>
    Private Sub AnalyseAnnotationPole(list As List(Of AnnotationSymbol))
        For Each aota In list
            Dim aotaParams = aota.ParametersMap
            Dim listParams As New List(Of String)
            For Each eachP As Parameter In aotaParams
                Dim strValue = eachP.AsString()
                If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Z") Then
                    listParams.Add(strValue)
                End If
            Next
            If listParams.Count > 0 Then
                Dim linkElem = GetLinkElement(aota)
                If linkElem IsNot Nothing Then
                    Dim nameStr = listParams.FirstOrDefault(Function(s) Regex.IsMatch(s, "[\u4e00-\u9fa5]") = False)
                    Dim StrExecute As String
                    If String.IsNullOrEmpty(nameStr) Then
                        StrExecute = CreatePoleName(listParams(0), CType(linkElem, FamilyInstance))
                    Else
                        StrExecute = CreatePoleName(nameStr, CType(linkElem, FamilyInstance))
                    End If
                    Dim newElemItem = New ElementReplaceItem(aota.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like the beam branch, but uses "Q", and the name comes from the wall's type element.
    ''' </summary>
    Private Sub AnalyseAnnotationWall(list As List(Of AnnotationSymbol))
        For Each aota In list
            Dim aotaParams = aota.ParametersMap
            Dim listParams As New List(Of String)
            For Each eachP As Parameter In aotaParams
                Dim strValue = eachP.AsString()
                If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Q") Then
                    listParams.Add(strValue)
                End If
            Next
            If listParams.Count > 0 Then
                Dim linkElem = GetLinkElement(aota)
                If linkElem IsNot Nothing Then
                    Dim nameStr = listParams.FirstOrDefault(Function(s) Regex.IsMatch(s, "[\u4e00-\u9fa5]") = False)
                    Dim StrExecute As String
                    If String.IsNullOrEmpty(nameStr) Then
                        StrExecute = CreateWallName(listParams(0), linkElem)
                    Else
                        StrExecute = CreateWallName(nameStr, linkElem)
                    End If
                    Dim newElemItem = New ElementReplaceItem(aota.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like the beam branch, but accepts values containing "C" or "M" and builds door or
    ''' window names.
    ''' </summary>
    Private Sub AnalyseAnnotationDoorWin(list As List(Of AnnotationSymbol))
        For Each aota In list
            Dim aotaParams = aota.ParametersMap
            Dim listParams As New List(Of String)
            For Each eachP As Parameter In aotaParams
                Dim strValue = eachP.AsString()
                If Not String.IsNullOrEmpty(strValue) AndAlso (strValue.ToUpper().Contains("C") OrElse strValue.ToUpper().Contains("M")) Then
                    listParams.Add(strValue)
                End If
            Next
            If listParams.Count > 0 Then
                Dim linkElem = GetLinkElement(aota)
                If linkElem IsNot Nothing Then
                    Dim nameStr = listParams.FirstOrDefault(Function(s) Regex.IsMatch(s, "[\u4e00-\u9fa5]") = False)
                    Dim StrExecute As String
                    If String.IsNullOrEmpty(nameStr) Then
                        StrExecute = CreateDoorWinName(listParams(0), CType(linkElem, FamilyInstance))
                    Else
                        StrExecute = CreateDoorWinName(nameStr, CType(linkElem, FamilyInstance))
                    End If
                    Dim newElemItem = New ElementReplaceItem(aota.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For text notes the whole text is the mark, and it must contain the target letter. Linking
    ''' uses the TextNote overload of GetLinkElement.
    ''' </summary>
    Private Sub AnalyseTextNote(list As List(Of TextNote))
        If _targetType = TargetType.柱 Then
            AnalyseTextNotePole(list)
        ElseIf _targetType = TargetType.墙 Then
            AnalyseTextNoteWall(list)
        ElseIf _targetType = TargetType.梁 Then
            For Each textn In list
                Dim strValue = textn.Text
                If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("L") Then
                    Dim linkElem = GetLinkElement(textn)
                    If linkElem IsNot Nothing Then
                        Dim StrExecute = CreateBeamName(strValue, CType(linkElem, FamilyInstance))
                        Dim newElemItem = New ElementReplaceItem(textn.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                        If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                            Continue For
                        End If
                        _listResult.Add(newElemItem)
                        _listHandledIds.Add(linkElem.Id)
                    End If
                End If
            Next
        ElseIf _targetType = TargetType.门窗 Then
            AnalyseTextNoteDoorWin(list)
        End If
    End Sub

    ''' <summary>
    ''' A column text note contains "Z". Its full text is passed to CreatePoleName, which picks out
    ''' the token containing Z.
    ''' </summary>
    Private Sub AnalyseTextNotePole(list As List(Of TextNote))
        For Each textn In list
            Dim strValue = textn.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Z") Then
                Dim linkElem = GetLinkElement(textn)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreatePoleName(strValue, CType(linkElem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(textn.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A wall text note contains "Q". Its full text goes to CreateWallName, which uses the linked
    ''' wall's type name.
    ''' </summary>
    Private Sub AnalyseTextNoteWall(list As List(Of TextNote))
        For Each textn In list
            Dim strValue = textn.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Q") Then
                Dim linkElem = GetLinkElement(textn)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreateWallName(strValue, linkElem)
                    Dim newElemItem = New ElementReplaceItem(textn.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A door or window text note contains "C" or "M". Telling doors from windows happens later,
    ''' inside the without-line search.
    ''' </summary>
    Private Sub AnalyseTextNoteDoorWin(list As List(Of TextNote))
        For Each textn In list
            Dim strValue = textn.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso (strValue.ToUpper().Contains("C") OrElse strValue.ToUpper().Contains("M")) Then
                Dim linkElem = GetLinkElement(textn)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreateDoorWinName(strValue, CType(linkElem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(textn.Id, StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' CAD text has no Revit element, so its items get ElementId(-1) as their mark id. That also
    ''' keeps them out of the second pass.
    ''' </summary>
    Private Sub AnalyseCadText(list As List(Of CADTextData))
        If _targetType = TargetType.柱 Then
            AnalyseCadTextPole(list)
        ElseIf _targetType = TargetType.墙 Then
            AnalyseCadTextWall(list)
        ElseIf _targetType = TargetType.梁 Then
            For Each cadText In list
                Dim strValue = cadText.Text
                If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("L") Then
                    Dim linkElem = GetLinkElement(cadText)
                    If linkElem IsNot Nothing Then
                        Dim StrExecute = CreateBeamName(strValue, CType(linkElem, FamilyInstance))
                        Dim newElemItem = New ElementReplaceItem(New ElementId(-1), StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                        If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                            Continue For
                        End If
                        _listResult.Add(newElemItem)
                        _listHandledIds.Add(linkElem.Id)
                    End If
                End If
            Next
        ElseIf _targetType = TargetType.门窗 Then
            AnalyseCadTextDoorWin(list)
        End If
    End Sub

    ''' <summary>
    ''' Same as the beam branch for CAD text, with "Z" and column names.
    ''' </summary>
    Private Sub AnalyseCadTextPole(list As List(Of CADTextData))
        For Each cadText In list
            Dim strValue = cadText.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Z") Then
                Dim linkElem = GetLinkElement(cadText)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreatePoleName(strValue, CType(linkElem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(New ElementId(-1), StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the beam branch for CAD text, with "Q" and wall names.
    ''' </summary>
    Private Sub AnalyseCadTextWall(list As List(Of CADTextData))
        For Each cadText In list
            Dim strValue = cadText.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("Q") Then
                Dim linkElem = GetLinkElement(cadText)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreateWallName(strValue, linkElem)
                    Dim newElemItem = New ElementReplaceItem(New ElementId(-1), StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the beam branch for CAD text, accepting "C" or "M".
    ''' </summary>
    Private Sub AnalyseCadTextDoorWin(list As List(Of CADTextData))
        For Each cadText In list
            Dim strValue = cadText.Text
            If Not String.IsNullOrEmpty(strValue) AndAlso (strValue.ToUpper().Contains("C") OrElse strValue.ToUpper().Contains("M")) Then
                Dim linkElem = GetLinkElement(cadText)
                If linkElem IsNot Nothing Then
                    Dim StrExecute = CreateDoorWinName(strValue, CType(linkElem, FamilyInstance))
                    Dim newElemItem = New ElementReplaceItem(New ElementId(-1), StrExecute, doc.GetElement(linkElem.GetTypeId()).Name, linkElem.Id)
                    If _listHandledIds.Exists(Function(l) l.IntegerValue = linkElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    _listResult.Add(newElemItem)
                    _listHandledIds.Add(linkElem.Id)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the location and direction of an annotation instance or text note, builds a bounding
    ''' box around the text widened by 1 ft in plan, and queries the detail and model lines in the
    ''' active view that intersect it.
    ''' </summary>
    Private Function GetTextFirstLine(textElem As Element) As CurveElement
        Dim locPoint As XYZ
        Dim dirVector As XYZ
        If TypeOf textElem Is FamilyInstance Then
            Dim tempElem As FamilyInstance = textElem
            locPoint = (CType(tempElem.Location, LocationPoint)).Point
            dirVector = tempElem.HandOrientation
        ElseIf TypeOf textElem Is TextNote Then
            Dim tempElem As TextNote = textElem
            locPoint = tempElem.Coord
            dirVector = tempElem.BaseDirection
        Else
            Return Nothing
        End If

        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim centerTextPt As XYZ = (boxText.Min + boxText.Max) / 2
        Dim margin As XYZ = New XYZ(1, 1, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim lineList = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement)).WherePasses(setBoxTextFilter).Where(Function(e) TypeOf e Is DetailLine OrElse TypeOf e Is ModelLine)
    End Function

    ''' <summary>
    ''' Links a text note or annotation instance to a model element. Nearby marked lines roughly
    ''' parallel or perpendicular to the text are tried first as leaders. If one lies within 3 ft in
    ''' plan and the target is not doors or windows, the leader chain is followed; otherwise the
    ''' element nearest to the text is chosen. Annotation instances use their location point and
    ''' HandOrientation, text notes their Coord and BaseDirection. Any other element returns
    ''' Nothing.
    ''' </summary>
    Private Function GetLinkElement(cadText As Element) As Element
        Dim locPoint As XYZ
        Dim dirVector As XYZ
        If TypeOf cadText Is FamilyInstance Then
            Dim tempElem As FamilyInstance = cadText
            locPoint = (CType(tempElem.Location, LocationPoint)).Point
            dirVector = tempElem.HandOrientation
        ElseIf TypeOf cadText Is TextNote Then
            Dim tempElem As TextNote = cadText
            locPoint = tempElem.Coord
            dirVector = tempElem.BaseDirection
        Else
            Return Nothing
        End If
        Dim boxText = cadText.get_BoundingBox(doc.ActiveView)
        Dim centerTextPt As XYZ = (boxText.Min + boxText.Max) / 2
        ' The margin is in Revit internal units (feet): 1 ft around the text in plan, and 100 ft
        ' vertically so that lines at any elevation are included.
        Dim margin As XYZ = New XYZ(1, 1, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim nearLines = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement)).WherePasses(setBoxTextFilter).Where(Function(e) TypeOf e Is DetailLine OrElse TypeOf e Is ModelLine)

        Dim firstDtl As CurveElement = nearLines.Where(Function(dtl As CurveElement)
                                                           If lineList.Exists(Function(c) c.Id = dtl.Id) Then
                                                               Dim angleValue = (dtl.GeometryCurve.GetEndPoint(1) - dtl.GeometryCurve.GetEndPoint(0)).AngleTo(dirVector)
                                                               ' Keeps marked lines within 5° of parallel (under
                                                               ' π/36 or over 35π/36) or within 5° of perpendicular
                                                               ' (85° to 95°) to the text direction. A line at 88°
                                                               ' passes; one at 45° does not.
                                                               If angleValue < Math.PI / 36 OrElse angleValue > Math.PI * 35 / 36 OrElse (angleValue > Math.PI * 17 / 36 AndAlso angleValue < Math.PI * 19 / 36) Then
                                                                   Return True
                                                               End If
                                                           End If
                                                           Return False
                                                       End Function) _
            .OrderBy(Function(dtl As CurveElement) dtl.GeometryCurve.Distance(locPoint)) _
            .ThenBy(Function(dtl As CurveElement) dtl.GeometryCurve.Evaluate(0.5, True).DistanceTo(centerTextPt)) _
            .FirstOrDefault()

        If firstDtl IsNot Nothing Then
            Dim sDistance = Double.MaxValue
            sDistance = GetProjectDistance(firstDtl.GeometryCurve, locPoint)
            ' The distance is measured in plan through GetProjectDistance. When the leader chain
            ' finds nothing, the method falls through to return Nothing without trying the
            ' nearest-element search.
            If sDistance < 3 AndAlso Not _targetType = TargetType.门窗 Then
                Dim target As Element = GetLinkElementWithLine(firstDtl)
                If target IsNot Nothing Then
                    Return target
                End If
            Else
                Dim target As Element = GetLinkElementWithoutLine(cadText)
                Return target
            End If
        Else
            ' Only for columns: when no marked line qualifies, the nearest line of any angle in
            ' the box is tried as a leader. If that yields nothing, the code drops to the
            ' nearest-column search below.
            If _targetType = TargetType.柱 Then
                Dim poleLine = nearLines.OrderBy(Function(dtl As CurveElement) dtl.GeometryCurve.Distance(locPoint)).ThenBy(Function(dtl As CurveElement) dtl.GeometryCurve.Evaluate(0.5, True).DistanceTo(centerTextPt)).FirstOrDefault()
                If poleLine IsNot Nothing Then
                    Dim twoDtl As CurveElement = poleLine
                    Dim sDistance = Double.MaxValue
                    sDistance = GetProjectDistance(twoDtl.GeometryCurve, locPoint)
                    If sDistance < 3 Then
                        Dim target As Element = GetLinkElementWithLine(twoDtl)
                        If target IsNot Nothing Then
                            Return target
                        End If
                    Else
                        Dim target As Element = GetLinkElementWithoutLine(cadText)
                        Return target
                    End If
                End If
            End If
            Dim targetPole As Element = GetLinkElementWithoutLine(cadText)
            Return targetPole
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The CAD-text counterpart of the element overload. The text angle in degrees becomes a plan
    ''' unit vector; for example, 90° gives about (0, 1, 0). Leader candidates come from the whole
    ''' CAD curve list, filtered only by the 5° parallel or perpendicular test, so nearness is
    ''' decided solely by the ordering.
    ''' </summary>
    Private Function GetLinkElement(textElem As CADTextData) As Element
        Dim locPoint As XYZ
        Dim dirVector As XYZ
        locPoint = textElem.Point
        Dim radianValue = textElem.Angle / 180 * Math.PI
        dirVector = New XYZ(Math.Cos(radianValue), Math.Sin(radianValue), 0)

        Dim margin As XYZ = New XYZ(1, 1, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim outlineText As Outline = New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin)
        ' Expanding the box evenly on both sides leaves its centre unchanged, so this is the
        ' centre of the text box.
        Dim centerTextPt As XYZ = (outlineText.MinimumPoint + outlineText.MaximumPoint) / 2

        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim firstCurve As Curve = _cadCurveList.Where(Function(crv)
                                                          Dim angleValue = (crv.GetEndPoint(1) - crv.GetEndPoint(0)).AngleTo(dirVector)
                                                          If angleValue < Math.PI / 36 OrElse angleValue > Math.PI * 35 / 36 OrElse (angleValue > Math.PI * 17 / 36 AndAlso angleValue < Math.PI * 19 / 36) Then
                                                              Return True
                                                          Else
                                                              Return False
                                                          End If
                                                      End Function) _
            .OrderBy(Function(dtl) dtl.Distance(locPoint)) _
            .ThenBy(Function(dtl) dtl.Evaluate(0.5, True).DistanceTo(centerTextPt)) _
            .FirstOrDefault()

        If firstCurve IsNot Nothing Then
            Dim sDistance = Double.MaxValue
            sDistance = GetProjectDistance(firstCurve, locPoint)
            ' As for model text, a qualifying leader within 3 ft is followed unless the target is
            ' doors or windows, and a failed chain returns Nothing.
            If sDistance < 3 AndAlso Not _targetType = TargetType.门窗 Then
                Dim target As Element = GetLinkElementWithLine(firstCurve)
                If target IsNot Nothing Then
                    Return target
                End If
            Else
                Dim target As Element = GetLinkElementWithoutLine(textElem)
                Return target
            End If
        Else
            ' Same column-only fallback as the element overload, using the nearest CAD curve of
            ' any angle.
            If _targetType = TargetType.柱 Then
                Dim poleLine = _cadCurveList.OrderBy(Function(dtl) dtl.Distance(locPoint)).ThenBy(Function(dtl) dtl.Evaluate(0.5, True).DistanceTo(centerTextPt)).FirstOrDefault()
                If poleLine IsNot Nothing Then
                    Dim twoCurve As Curve = poleLine
                    Dim sDistance = Double.MaxValue
                    sDistance = GetProjectDistance(twoCurve, locPoint)
                    If sDistance < 3 Then
                        Dim target As Element = GetLinkElementWithLine(twoCurve)
                        If target IsNot Nothing Then
                            Return target
                        End If
                    Else
                        Dim target As Element = GetLinkElementWithoutLine(textElem)
                        Return target
                    End If
                End If
            End If
            Dim targetPole As Element = GetLinkElementWithoutLine(textElem)
            Return targetPole
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for the target element at a leader's end point inside a 0.05 ft box, excluding
    ''' elements already claimed. The end point is passed as both points of the search segment.
    ''' </summary>
    Private Function GetLeaderElement(leader As Leader) As Element
        Dim listHandledIds As New List(Of ElementId)
        listHandledIds.Add(New ElementId(-1))
        ' Revit's ExclusionFilter rejects an empty collection, so an invalid id (-1), which
        ' matches no element, is used until at least one element has been claimed.
        If _listHandledIds.Count > 0 Then
            listHandledIds = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds)
        Dim margin As XYZ = New XYZ(0.05, 0.05, 100)
        Dim leaderEndBoxFilter As New BoundingBoxIntersectsFilter(New Outline(leader.End - margin, leader.End + margin))
        If _targetType = TargetType.柱 Then
            Return GetLinkPoleWithLine(leader.End, leader.End, leaderEndBoxFilter, leaderEndBoxFilter, exFilter)
        ElseIf _targetType = TargetType.墙 Then
            Return GetLinkWallWithLine(leader.End, leader.End, leaderEndBoxFilter, leaderEndBoxFilter, exFilter)
        ElseIf _targetType = TargetType.梁 Then
            Return GetLinkBeamWithLine(leader.End, leader.End, leaderEndBoxFilter, leaderEndBoxFilter, exFilter)
        ElseIf _targetType = TargetType.门窗 Then

        End If
    End Function

    ''' <summary>
    ''' Distance in plan from a point to a bounded curve: both the curve's end points and the point
    ''' are dropped to Z = 0 first. Example: curve (0,0,10) to (10,0,10) and point (5,2,0) give 2.
    ''' </summary>
    Private Function GetProjectDistance(curveLine As Curve, oriPt As XYZ) As Double
        Dim sDistance = Double.MaxValue
        Dim pt0 = curveLine.GetEndPoint(0)
        Dim pt1 = curveLine.GetEndPoint(1)
        Dim proLine = Line.CreateBound(New XYZ(pt0.X, pt0.Y, 0), New XYZ(pt1.X, pt1.Y, 0))
        Dim projectPt As New XYZ(oriPt.X, oriPt.Y, 0)
        sDistance = proLine.Distance(projectPt)
        Return sDistance
    End Function

    ''' <summary>
    ''' Follows a chain of CAD curves from the curve nearest the text. Each step takes a curve that
    ''' touches the current one and turns 30° to 150°. Curves already in the chain are never
    ''' revisited. The last curve reached is taken as the end of the leader, and the target element
    ''' is searched for around its two end points.
    ''' </summary>
    Private Function GetLinkElementWithLine(line As Curve) As Element
        Dim nextLine = line
        Dim listHandledIds As New List(Of Curve)
        listHandledIds.Add(line)
        Do
            nextLine = GetNextLineFormLine(nextLine, listHandledIds)
            ' If no further segment is found, the chain ends. A chain of a single curve uses the
            ' starting curve itself.
            If nextLine Is Nothing OrElse nextLine = line Then
                nextLine = listHandledIds(listHandledIds.Count - 1)
                Exit Do
            End If
            listHandledIds.Add(nextLine)
        Loop
        ' The 0.05 ft boxes around both end points feed the wall and beam searches. The column
        ' search replaces them with wider boxes.
        Dim margin As XYZ = New XYZ(0.05, 0.05, 100)
        Dim startPt0 = nextLine.GetEndPoint(0)
        Dim startPt1 = nextLine.GetEndPoint(1)
        Dim leaderEndBoxFilter1 As New BoundingBoxIntersectsFilter(New Outline(startPt0 - margin, startPt0 + margin))
        Dim leaderEndBoxFilter2 As New BoundingBoxIntersectsFilter(New Outline(startPt1 - margin, startPt1 + margin))
        Dim listHandledIds2 As New List(Of ElementId)
        listHandledIds2.Add(New ElementId(-1))
        If _listHandledIds.Count > 0 Then
            listHandledIds2 = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds2)
        If _targetType = TargetType.柱 Then
            Return GetLinkPoleWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.墙 Then
            Return GetLinkWallWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.梁 Then
            Return GetLinkBeamWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.门窗 Then
        End If
    End Function

    ''' <summary>
    ''' A candidate touches when either of its end points lies within 0.05 ft of the current curve
    ''' anywhere along its length, not only at its ends. Straight continuations and reversals (under
    ''' 30° or over 150°) are rejected. The first match in list order is returned.
    ''' </summary>
    Private Function GetNextLineFormLine(line As Curve, listHandledIds As List(Of Curve)) As Curve
        For Each nextLine In _cadCurveList
            If Not listHandledIds.Contains(nextLine) Then
                Dim endPt0 = nextLine.GetEndPoint(0)
                Dim endPt1 = nextLine.GetEndPoint(1)
                If line.Distance(endPt0) < 0.05 OrElse line.Distance(endPt1) < 0.05 Then
                    Dim nextLineVect = endPt1 - endPt0
                    Dim lineVect = line.GetEndPoint(1) - line.GetEndPoint(0)
                    Dim degreeValue = nextLineVect.AngleTo(lineVect)
                    If degreeValue > Math.PI / 6 AndAlso degreeValue < Math.PI * 5 / 6 Then
                        Return nextLine
                    End If
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same chain walk as the CAD overload, but over the marked document lines, tracked by id.
    ''' Example: the text sits on a horizontal line whose end meets a vertical line; the vertical
    ''' line is added, and if nothing continues from it, its end points are used for the element
    ''' search.
    ''' </summary>
    Private Function GetLinkElementWithLine(line As CurveElement) As Element
        Dim nextLine = line
        Dim listHandledIds As New List(Of ElementId)
        listHandledIds.Add(line.Id)
        Do
            nextLine = GetNextLineFormLine(nextLine, listHandledIds)
            If nextLine Is Nothing OrElse nextLine.Id = line.Id Then
                nextLine = doc.GetElement(listHandledIds(listHandledIds.Count - 1))
                Exit Do
            End If
            listHandledIds.Add(nextLine.Id)
        Loop
        Dim margin As XYZ = New XYZ(0.05, 0.05, 100)
        Dim startPt0 = nextLine.GeometryCurve.GetEndPoint(0)
        Dim startPt1 = nextLine.GeometryCurve.GetEndPoint(1)
        Dim leaderEndBoxFilter1 As New BoundingBoxIntersectsFilter(New Outline(startPt0 - margin, startPt0 + margin))
        Dim leaderEndBoxFilter2 As New BoundingBoxIntersectsFilter(New Outline(startPt1 - margin, startPt1 + margin))
        Dim listHandledIds2 As New List(Of ElementId)
        listHandledIds2.Add(New ElementId(-1))
        If _listHandledIds.Count > 0 Then
            listHandledIds2 = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds2)
        If _targetType = TargetType.柱 Then
            Return GetLinkPoleWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.墙 Then
            Return GetLinkWallWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.梁 Then
            Return GetLinkBeamWithLine(startPt0, startPt1, leaderEndBoxFilter1, leaderEndBoxFilter2, exFilter)
        ElseIf _targetType = TargetType.门窗 Then
        End If
    End Function

    ''' <summary>
    ''' The boxes passed in are replaced by 1.5 ft boxes around each point. Among the unclaimed
    ''' columns in either box, it returns the one whose plan location is closest to the flattened
    ''' segment pt0–pt1, provided that distance is under 3 ft; otherwise it returns Nothing.
    ''' </summary>
    Private Function GetLinkPoleWithLine(pt0 As XYZ, pt1 As XYZ, pt0BoxFilter As BoundingBoxIntersectsFilter, pt1BoxFilter As BoundingBoxIntersectsFilter, exFilter As ExclusionFilter) As Element
        Dim invalidMargin As XYZ = New XYZ(1.5, 1.5, 100)
        pt0BoxFilter = New BoundingBoxIntersectsFilter(New Outline(pt0 - invalidMargin, pt0 + invalidMargin))
        pt1BoxFilter = New BoundingBoxIntersectsFilter(New Outline(pt1 - invalidMargin, pt1 + invalidMargin))
        Dim poleList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(New LogicalOrFilter(pt0BoxFilter, pt1BoxFilter)).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElements()
        If poleList IsNot Nothing Then
            Dim filterList As New List(Of FamilyInstance)()
            Dim ptA As XYZ = New XYZ(pt0.X, pt0.Y, 0)
            Dim ptB As XYZ = New XYZ(pt1.X, pt1.Y, 0)
            Dim nearDouble As Double = 3.0
            Dim nearPole As Element = Nothing
            For Each pole As FamilyInstance In poleList
                Dim poleLoc = CType(pole.Location, LocationPoint).Point
                Dim polePt As XYZ = New XYZ(poleLoc.X, poleLoc.Y, 0)
                Dim pTraget = Line.CreateBound(New XYZ(pt0.X, pt0.Y, 0), New XYZ(pt1.X, pt1.Y, 0))
                Dim disValue = pTraget.Distance(polePt)
                If disValue < nearDouble Then
                    nearPole = pole
                    nearDouble = disValue
                End If
            Next
            Return nearPole
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes unclaimed walls touching either end-point box whose location curve lies within 1 ft of
    ''' one of the points. It then keeps walls running 80° to 100° to the direction pt0→pt1, so a
    ''' leader ends square onto the wall, and whose plan line is within 1 ft. A result is returned
    ''' only when exactly one wall remains; ambiguity gives Nothing.
    ''' </summary>
    Private Function GetLinkWallWithLine(pt0 As XYZ, pt1 As XYZ, pt0BoxFilter As BoundingBoxIntersectsFilter, pt1BoxFilter As BoundingBoxIntersectsFilter, exFilter As ExclusionFilter) As Element
        Dim wallList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(New LogicalOrFilter(pt0BoxFilter, pt1BoxFilter)).WherePasses(exFilter).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).Where(Function(e)
                                                                                                                                                                                                                                          Return (Math.Min(CType(CType(e, Wall).Location, LocationCurve).Curve.Distance(pt0), CType(CType(e, Wall).Location, LocationCurve).Curve.Distance(pt1)) < 1)
                                                                                                                                                                                                                                      End Function)
        If wallList IsNot Nothing Then
            Dim filterList As New List(Of Wall)()
            Dim ptA As XYZ = New XYZ(pt0.X, pt0.Y, 0)
            Dim ptB As XYZ = New XYZ(pt1.X, pt1.Y, 0)
            For Each wall As Wall In wallList
                Dim wallCurve = CType(wall.Location, LocationCurve).Curve
                Dim wallVector = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)
                Dim wallTextVect = wallVector.AngleTo(pt1 - pt0)
                Dim wcPt0 = wallCurve.GetEndPoint(0)
                Dim wcPt1 = wallCurve.GetEndPoint(1)
                Dim matchWL = Line.CreateBound(New XYZ(wcPt0.X, wcPt0.Y, 0), New XYZ(wcPt1.X, wcPt1.Y, 0))
                If wallTextVect > Math.PI * 4 / 9 AndAlso wallTextVect < Math.PI * 5 / 9 Then
                    If Math.Min(matchWL.Distance(ptA), matchWL.Distance(ptB)) < 1 Then
                        filterList.Add(wall)
                    End If
                End If
            Next
            If filterList.Count = 1 Then
                Return filterList.FirstOrDefault()
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like the wall search for beams: the beam must run 80° to 100° to the leader's last
    ''' segment and lie within 1 ft of an end point in plan. More than one qualifying beam, or none,
    ''' gives Nothing.
    ''' </summary>
    Private Function GetLinkBeamWithLine(pt0 As XYZ, pt1 As XYZ, pt0BoxFilter As BoundingBoxIntersectsFilter, pt1BoxFilter As BoundingBoxIntersectsFilter, exFilter As ExclusionFilter) As Element
        Dim beamList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(New LogicalOrFilter(pt0BoxFilter, pt1BoxFilter)).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Where(Function(e)
                                                                                                                                                                                                                                                             Dim linkCurve = CType(CType(e, FamilyInstance).Location, LocationCurve).Curve
                                                                                                                                                                                                                                                             Dim projectPt0 = linkCurve.Project(pt0).XYZPoint
                                                                                                                                                                                                                                                             Dim projectPt1 = linkCurve.Project(pt1).XYZPoint
                                                                                                                                                                                                                                                             Return (Math.Min(linkCurve.Distance(projectPt0), linkCurve.Distance(projectPt1)) < 1)
                                                                                                                                                                                                                                                         End Function)
        If beamList IsNot Nothing Then
            Dim filterList As New List(Of FamilyInstance)()
            Dim ptA As XYZ = New XYZ(pt0.X, pt0.Y, 0)
            Dim ptB As XYZ = New XYZ(pt1.X, pt1.Y, 0)
            For Each beam As FamilyInstance In beamList
                Dim beamCurve = CType(beam.Location, LocationCurve).Curve
                Dim beamVector = beamCurve.GetEndPoint(1) - beamCurve.GetEndPoint(0)
                Dim beamTextVect = beamVector.AngleTo(pt1 - pt0)
                Dim beamPt0 = beamCurve.GetEndPoint(0)
                Dim beamPt1 = beamCurve.GetEndPoint(1)
                Dim matchBeamL = Line.CreateBound(New XYZ(beamPt0.X, beamPt0.Y, 0), New XYZ(beamPt1.X, beamPt1.Y, 0))
                If beamTextVect > Math.PI * 4 / 9 AndAlso beamTextVect < Math.PI * 5 / 9 Then
                    If Math.Min(matchBeamL.Distance(ptA), matchBeamL.Distance(ptB)) < 1 Then
                        filterList.Add(beam)
                    End If
                End If
            Next
            If filterList.Count = 1 Then
                Return filterList.FirstOrDefault()
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends CAD text to the nearest-element search for the current target kind, with claimed
    ''' elements excluded. The text angle is turned into the direction used by the wall, beam and
    ''' door or window searches.
    ''' </summary>
    Private Function GetLinkElementWithoutLine(textElem As CADTextData) As Element
        Dim locPoint As XYZ = textElem.Point
        Dim radianValue = textElem.Angle / 180 * Math.PI
        Dim dirVector As New XYZ(Math.Cos(radianValue), Math.Sin(radianValue), 0)
        Dim margin As New XYZ(2, 2, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim setBoxFilter As New BoundingBoxIntersectsFilter(New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin))
        Dim listHandledIds As New List(Of ElementId)
        listHandledIds.Add(New ElementId(-1))
        If _listHandledIds.Count > 0 Then
            listHandledIds = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds)
        If _targetType = TargetType.柱 Then
            Return GetLinkPoleWithoutLine(textElem, locPoint, exFilter)
        ElseIf _targetType = TargetType.墙 Then
            Return GetLinkWallWithoutLine(textElem, locPoint, dirVector, exFilter)
        ElseIf _targetType = TargetType.梁 Then
            Return GetLinkBeamWithoutLine(textElem, locPoint, dirVector, exFilter)
        ElseIf _targetType = TargetType.门窗 Then
            Return GetLinkDoorWinWithoutLine(textElem, locPoint, dirVector, exFilter)
        End If
    End Function

    ''' <summary>
    ''' Element counterpart: annotation instances supply HandOrientation and location point, text
    ''' notes supply BaseDirection and Coord. Any other element type returns Nothing.
    ''' </summary>
    Private Function GetLinkElementWithoutLine(textElem As Element) As Element
        Dim locPoint As XYZ
        Dim dirVector As XYZ
        If TypeOf textElem Is FamilyInstance Then
            Dim tempInstance As FamilyInstance = textElem
            dirVector = tempInstance.HandOrientation
            locPoint = (CType(tempInstance.Location, LocationPoint)).Point
        ElseIf TypeOf textElem Is TextNote Then
            Dim tempNote As TextNote = textElem
            dirVector = tempNote.BaseDirection
            locPoint = tempNote.Coord
        Else
            Return Nothing
        End If
        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(2, 2, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim listHandledIds As New List(Of ElementId)
        listHandledIds.Add(New ElementId(-1))
        If _listHandledIds.Count > 0 Then
            listHandledIds = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds)
        If _targetType = TargetType.柱 Then
            Return GetLinkPoleWithoutLine(textElem, locPoint, exFilter)
        ElseIf _targetType = TargetType.墙 Then
            Return GetLinkWallWithoutLine(textElem, locPoint, dirVector, exFilter)
        ElseIf _targetType = TargetType.梁 Then
            Return GetLinkBeamWithoutLine(textElem, locPoint, dirVector, exFilter)
        ElseIf _targetType = TargetType.门窗 Then
            Return GetLinkDoorWinWithoutLine(textElem, locPoint, dirVector, exFilter)
        End If
    End Function

    ''' <summary>
    ''' Collects unclaimed columns within 3 ft of the text's bounding box. Each column is scored by
    ''' the plan distance from its location to the nearest of three points: the text location, the
    ''' box minimum and the box maximum. The lowest score under 3 ft wins. Example: a column at
    ''' (10,10) and a text point at (11,10) score 1 unless a box corner is closer.
    ''' </summary>
    Private Function GetLinkPoleWithoutLine(textElem As Element, oriPt As XYZ, exFilter As ExclusionFilter) As Element
        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)

        Dim poleList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElements()
        Dim nearElem As Element = Nothing
        Dim nearDistance As Double = 3
        For Each elem In poleList
            Dim loc = CType(elem.Location, LocationPoint).Point
            Dim ptA As XYZ = New XYZ(loc.X, loc.Y, 0)
            Dim locCurve As XYZ = oriPt
            Dim ptB As XYZ = New XYZ(locCurve.X, locCurve.Y, 0)
            Dim ptBoxMin As XYZ = New XYZ(boxText.Min.X, boxText.Min.Y, 0)
            Dim ptBoxMax As XYZ = New XYZ(boxText.Max.X, boxText.Max.Y, 0)
            Dim minDis = Math.Min(ptA.DistanceTo(ptBoxMax), Math.Min(ptA.DistanceTo(ptB), ptA.DistanceTo(ptBoxMin)))
            If minDis < nearDistance Then
                nearDistance = minDis
                nearElem = elem
            End If
        Next
        Return nearElem
    End Function

    ''' <summary>
    ''' Takes unclaimed walls within 3 ft of the text box whose direction is within 5° of the text
    ''' direction, parallel or reversed. The winner is the wall whose bounded plan line comes
    ''' closest, under 2 ft, to the text location or either box corner.
    ''' </summary>
    Private Function GetLinkWallWithoutLine(textElem As Element, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element
        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim wallList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).ToElements()
        Dim nearWall As Element = Nothing
        Dim nearDistance As Double = 2
        For Each elem As Element In wallList
            Dim wallCurve = CType(elem.Location, LocationCurve).Curve
            Dim wallVector = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)
            Dim walTextVect = textDirection.AngleTo(wallVector)
            If walTextVect < Math.PI / 36 OrElse walTextVect > Math.PI * 35 / 36 Then
                Dim wstart = wallCurve.GetEndPoint(0)
                Dim [wend] = wallCurve.GetEndPoint(1)
                Dim matchWL = Line.CreateBound(New XYZ(wstart.X, wstart.Y, 0), New XYZ([wend].X, [wend].Y, 0))
                Dim ptBoxMin As XYZ = New XYZ(boxText.Min.X, boxText.Min.Y, 0)
                Dim ptBoxMax As XYZ = New XYZ(boxText.Max.X, boxText.Max.Y, 0)
                Dim ptOri As XYZ = oriPt
                Dim ptA As XYZ = New XYZ(ptOri.X, ptOri.Y, 0)
                Dim lDistance = Math.Min(matchWL.Distance(ptA), Math.Min(matchWL.Distance(ptBoxMin), matchWL.Distance(ptBoxMax)))
                If lDistance < nearDistance Then
                    nearDistance = lDistance
                    nearWall = elem
                End If
            End If
        Next

        Return nearWall
    End Function

    ''' <summary>
    ''' Same rule as the wall search, applied to straight beam location curves.
    ''' </summary>
    Private Function GetLinkBeamWithoutLine(textElem As Element, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element
        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim beamList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
        Dim nearBeam As Element = Nothing
        Dim nearDistance As Double = 2
        For Each elem As Element In beamList
            Dim beamCurve = CType(elem.Location, LocationCurve).Curve
            Dim beamVector = beamCurve.GetEndPoint(1) - beamCurve.GetEndPoint(0)
            Dim beamTextVect = textDirection.AngleTo(beamVector)
            If beamTextVect < Math.PI / 36 OrElse beamTextVect > Math.PI * 35 / 36 Then
                Dim bstart = beamCurve.GetEndPoint(0)
                Dim bend = beamCurve.GetEndPoint(1)
                Dim matchBL = Line.CreateBound(New XYZ(bstart.X, bstart.Y, 0), New XYZ(bend.X, bend.Y, 0))
                Dim ptBoxMin As XYZ = New XYZ(boxText.Min.X, boxText.Min.Y, 0)
                Dim ptBoxMax As XYZ = New XYZ(boxText.Max.X, boxText.Max.Y, 0)
                Dim ptOri As XYZ = oriPt
                Dim ptA As XYZ = New XYZ(ptOri.X, ptOri.Y, 0)
                Dim lDistance = Math.Min(matchBL.Distance(ptA), (Math.Min(matchBL.Distance(ptBoxMin), matchBL.Distance(ptBoxMax))))
                If lDistance < nearDistance Then
                    nearDistance = lDistance
                    nearBeam = elem
                End If
            End If
        Next

        Return nearBeam
    End Function

    ''' <summary>
    ''' Decides first whether the mark names a window or a door, then picks the instance of that
    ''' category whose hand orientation is within 5° of the text direction and whose infinite plan
    ''' line through its location passes nearest the text, under 3 ft.
    ''' </summary>
    Private Function GetLinkDoorWinWithoutLine(textElem As Element, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element
        Dim boxText = textElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim outlineText As New Outline(boxText.Min - margin, boxText.Max + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)
        Dim isWindow As Boolean = True
        If TypeOf textElem Is TextNote Then
            Dim textNote As TextNote = textElem
            Dim strValue = textNote.Text
            ' A window is marked by "C" without "MC" or "MLC". For example, "C1518" means a
            ' window, while "MC2" or "M1021" means a door.
            If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("C") AndAlso Not (strValue.ToUpper().Contains("MC") OrElse strValue.ToUpper().Contains("MLC")) Then
                isWindow = True
            Else
                isWindow = False
            End If
        Else
            ' For annotation instances, the first string parameter that qualifies decides. A
            ' window-style value sets window and any value containing "M" sets door. With no such
            ' value, the default of window stays.
            Dim paramList = textElem.ParametersMap
            For Each eachParam As Parameter In paramList
                Dim strValue = eachParam.AsString()
                If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("C") AndAlso Not (strValue.ToUpper().Contains("MC") OrElse strValue.ToUpper().Contains("MLC")) Then
                    isWindow = True
                    Exit For
                ElseIf Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("M") Then
                    isWindow = False
                    Exit For
                End If
            Next
        End If

        Dim drwinList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Windows, BuiltInCategory.OST_Doors})).ToElements()
        Dim nearDrWin As Element = Nothing
        Dim nearDistance As Double = 3
        For Each elem As Element In drwinList
            If isWindow AndAlso Not elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                Continue For
            ElseIf Not isWindow AndAlso Not elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                Continue For
            End If
            Dim famIns = CType(elem, FamilyInstance)
            Dim locFaci As XYZ = (CType(famIns.Location, LocationPoint)).Point
            Dim ptLoc As XYZ = New XYZ(locFaci.X, locFaci.Y, 0)
            Dim ptTextDirection = famIns.HandOrientation
            Dim curveL = Line.CreateUnbound(ptLoc, ptTextDirection)
            Dim valueVect = textDirection.AngleTo(ptTextDirection)
            If valueVect < Math.PI / 36 OrElse valueVect > Math.PI * 35 / 36 Then
                Dim ptBoxMin As XYZ = New XYZ(boxText.Min.X, boxText.Min.Y, 0)
                Dim ptBoxMax As XYZ = New XYZ(boxText.Max.X, boxText.Max.Y, 0)
                Dim ptOri As XYZ = oriPt
                Dim ptA0 As XYZ = New XYZ(ptOri.X, ptOri.Y, 0)
                Dim lDistance = Math.Min(curveL.Distance(ptA0), Math.Min(curveL.Distance(ptBoxMin), curveL.Distance(ptBoxMax)))
                If lDistance < nearDistance Then
                    nearDistance = lDistance
                    nearDrWin = elem
                End If
            End If
        Next

        Return nearDrWin
    End Function

    ''' <summary>
    ''' CAD version of the nearest-column search. The text box comes from GetCadTextBox, and its two
    ''' corners take the place of the element bounding box.
    ''' </summary>
    Private Function GetLinkPoleWithoutLine(textElem As CADTextData, oriPt As XYZ, exFilter As ExclusionFilter) As Element
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim outlineText As New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)

        Dim poleList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})).ToElements()
        Dim nearElem As Element = Nothing
        Dim nearDistance As Double = 3
        For Each elem In poleList
            Dim loc = CType(elem.Location, LocationPoint).Point
            Dim ptA As XYZ = New XYZ(loc.X, loc.Y, 0)
            Dim locCurve As XYZ = oriPt
            Dim ptB As XYZ = New XYZ(locCurve.X, locCurve.Y, 0)
            Dim ptBoxMin As XYZ = New XYZ(cadTextBox.Item1.X, cadTextBox.Item1.Y, 0)
            Dim ptBoxMax As XYZ = New XYZ(cadTextBox.Item2.X, cadTextBox.Item2.Y, 0)
            Dim minDis = Math.Min(ptA.DistanceTo(ptBoxMax), Math.Min(ptA.DistanceTo(ptB), ptA.DistanceTo(ptBoxMin)))
            If minDis < nearDistance Then
                nearDistance = minDis
                nearElem = elem
            End If
        Next
        Return nearElem
    End Function

    ''' <summary>
    ''' Among unclaimed walls near the CAD text and parallel to it within 5°, a wall qualifies when
    ''' its plan distance to the text is under 2 ft. The winner has the smallest sum of that
    ''' distance and the distance from the text box centre to the wall's bounding box centre
    ''' projected onto its location curve; the sum must also be under 10 ft. Example: 0.5 + 4.0 =
    ''' 4.5 beats 1.0 + 6.0 = 7.0.
    ''' </summary>
    Private Function GetLinkWallWithoutLine(textElem As CADTextData, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element

        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim outlineText As New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)

        Dim wallList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).ToElements()
        Dim nearWall As Element = Nothing
        Dim nearDistance = 2
        Dim cIntDistance As Double = 10
        For Each elem As Element In wallList
            Dim wallBox = elem.get_BoundingBox(doc.ActiveView)
            Dim wallCurve = CType(elem.Location, LocationCurve).Curve
            Dim wallVector = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)
            Dim walTextVect = textDirection.AngleTo(wallVector)
            If walTextVect < Math.PI / 36 OrElse walTextVect > Math.PI * 35 / 36 Then
                Dim wstart = wallCurve.GetEndPoint(0)
                Dim [wend] = wallCurve.GetEndPoint(1)
                Dim matchWL = Line.CreateBound(New XYZ(wstart.X, wstart.Y, 0), New XYZ([wend].X, [wend].Y, 0))
                Dim ptLT As XYZ = New XYZ(textElem.Point.X, textElem.Point.Y, 0)
                ' The text's Point and TopLeftPt are the two reference corners, whatever the local
                ' variable names say.
                Dim ptRB As XYZ = New XYZ(textElem.TopLeftPt.X, textElem.TopLeftPt.Y, 0)
                Dim ptOri As XYZ = oriPt
                Dim ptA As XYZ = New XYZ(ptOri.X, ptOri.Y, 0)
                Dim lDistance = Math.Min(matchWL.Distance(ptA), (Math.Min(matchWL.Distance(ptLT), matchWL.Distance(ptRB))))
                Dim centerOutPt As XYZ = (outlineText.MinimumPoint + outlineText.MaximumPoint) / 2
                Dim ptTextCenter As XYZ = New XYZ(centerOutPt.X, centerOutPt.Y, 0)
                Dim ptOriDirect As XYZ = wallCurve.Project((wallBox.Min + wallBox.Max) / 2).XYZPoint
                Dim ptWallLoc As XYZ = New XYZ(ptOriDirect.X, ptOriDirect.Y, 0)
                Dim longLength As Double = ptWallLoc.DistanceTo(ptTextCenter)
                If lDistance < nearDistance AndAlso (longLength + lDistance < cIntDistance) Then
                    cIntDistance = longLength + lDistance
                    nearWall = elem
                End If
            End If
        Next

        Return nearWall
    End Function

    ''' <summary>
    ''' Same scoring as the CAD wall search, applied to beams: a distance under 2 ft and the
    ''' smallest sum under 10 ft.
    ''' </summary>
    Private Function GetLinkBeamWithoutLine(textElem As CADTextData, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim outlineText As New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)

        Dim beamList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
        Dim nearBeam As Element = Nothing
        Dim nearDistance = 2
        Dim cIntDistance As Double = 10
        For Each elem As Element In beamList
            Dim beamBox = elem.get_BoundingBox(doc.ActiveView)
            Dim beamCurve = CType(elem.Location, LocationCurve).Curve
            Dim beamVector = beamCurve.GetEndPoint(1) - beamCurve.GetEndPoint(0)
            Dim beamTextVect = textDirection.AngleTo(beamVector)
            If beamTextVect < Math.PI / 36 OrElse beamTextVect > Math.PI * 35 / 36 Then
                Dim bstart = beamCurve.GetEndPoint(0)
                Dim bend = beamCurve.GetEndPoint(1)
                Dim matchBL = Line.CreateBound(New XYZ(bstart.X, bstart.Y, 0), New XYZ(bend.X, bend.Y, 0))
                Dim ptLT As XYZ = New XYZ(textElem.Point.X, textElem.Point.Y, 0)
                Dim ptRB As XYZ = New XYZ(textElem.TopLeftPt.X, textElem.TopLeftPt.Y, 0)
                Dim ptOri As XYZ = oriPt
                Dim ptA As XYZ = New XYZ(ptOri.X, ptOri.Y, 0)
                Dim lDistance = Math.Min(matchBL.Distance(ptA), (Math.Min(matchBL.Distance(ptLT), matchBL.Distance(ptRB))))
                Dim centerOutPt As XYZ = (outlineText.MinimumPoint + outlineText.MaximumPoint) / 2
                Dim ptTextCenter As XYZ = New XYZ(centerOutPt.X, centerOutPt.Y, 0)
                Dim ptOriDirect As XYZ = beamCurve.Project((beamBox.Min + beamBox.Max) / 2).XYZPoint
                Dim ptWallLoc As XYZ = New XYZ(ptOriDirect.X, ptOriDirect.Y, 0)
                Dim longLength As Double = ptWallLoc.DistanceTo(ptTextCenter)
                If lDistance < nearDistance AndAlso longLength + lDistance < cIntDistance Then
                    cIntDistance = longLength + lDistance
                    nearBeam = elem
                End If
            End If
        Next

        Return nearBeam
    End Function

    ''' <summary>
    ''' CAD door/window search. The window or door choice comes from the text alone. The line
    ''' distance is measured from the text centre and two corners, must be under 3 ft, and the
    ''' combined score must be under 6 ft.
    ''' </summary>
    Private Function GetLinkDoorWinWithoutLine(textElem As CADTextData, oriPt As XYZ, textDirection As XYZ, exFilter As ExclusionFilter) As Element
        Dim margin As XYZ = New XYZ(3, 3, 100)
        Dim cadTextBox = GetCadTextBox(textElem)
        Dim outlineText As New Outline(cadTextBox.Item1 - margin, cadTextBox.Item2 + margin)
        Dim setBoxTextFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineText)

        Dim isWindow As Boolean = True
        Dim strValue = textElem.Text
        If Not String.IsNullOrEmpty(strValue) AndAlso strValue.ToUpper().Contains("C") AndAlso Not (strValue.ToUpper().Contains("MC") OrElse strValue.ToUpper().Contains("MLC")) Then
            isWindow = True
        Else
            isWindow = False
        End If
        Dim drwinList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxTextFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Windows, BuiltInCategory.OST_Doors})).ToElements()
        Dim nearDrWin As Element = Nothing
        Dim nearDistance = 3
        Dim cIntDistance As Double = 6
        For Each elem As Element In drwinList
            If isWindow AndAlso Not elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                Continue For
            ElseIf Not isWindow AndAlso Not elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                Continue For
            End If
            Dim drWinLoc = CType(elem.Location, LocationPoint).Point
            Dim drwinBox = elem.get_BoundingBox(doc.ActiveView)
            Dim ptLoc As XYZ = New XYZ(drWinLoc.X, drWinLoc.Y, 0)
            Dim ptTextDirection = CType(elem, FamilyInstance).HandOrientation
            Dim curveL = Line.CreateUnbound(ptLoc, ptTextDirection)
            Dim valueVect = textDirection.AngleTo(ptTextDirection)
            If valueVect < Math.PI / 36 OrElse valueVect > Math.PI * 35 / 36 Then
                Dim ptLT As XYZ = New XYZ(textElem.Point.X, textElem.Point.Y, 0)
                Dim ptRB As XYZ = New XYZ(textElem.TopLeftPt.X, textElem.TopLeftPt.Y, 0)
                Dim centerOutPt As XYZ = (outlineText.MinimumPoint + outlineText.MaximumPoint) / 2
                Dim ptTextCenter As XYZ = New XYZ(centerOutPt.X, centerOutPt.Y, 0)
                Dim minL = Math.Min(curveL.Distance(ptTextCenter), Math.Min(curveL.Distance(ptLT), curveL.Distance(ptRB)))
                Dim ptOriDirect As XYZ = curveL.Project((drwinBox.Min + drwinBox.Max) / 2).XYZPoint
                Dim drwLoc As XYZ = New XYZ(ptOriDirect.X, ptOriDirect.Y, 0)
                Dim longLength As Double = drwLoc.DistanceTo(ptTextCenter)
                If minL < nearDistance AndAlso longLength + minL < cIntDistance Then
                    cIntDistance = longLength + minL
                    nearDrWin = elem
                End If
            End If
        Next

        Return nearDrWin
    End Function

    ''' <summary>
    ''' Builds the text's four corners from Point and TopLeftPt, each also shifted by Width along
    ''' the text direction. The axis-aligned box around them is returned and used as the minimum and
    ''' maximum corners. For rotated text the box is larger than the text itself.
    ''' </summary>
    Private Function GetCadTextBox(cadText As CADTextData) As (XYZ, XYZ)
        Dim radianValue = cadText.Angle / 180 * Math.PI
        Dim dirVector As New XYZ(Math.Cos(radianValue), Math.Sin(radianValue), 0)
        Dim ptList As New List(Of XYZ)
        ptList.Add(cadText.Point)
        ptList.Add(cadText.TopLeftPt)
        ptList.Add(cadText.Point + dirVector * cadText.Width)
        ptList.Add(cadText.TopLeftPt + dirVector * cadText.Width)

        Dim result = GeometryHelper.GetBoxFromPoints(ptList)
        Return result
    End Function

    ''' <summary>
    ''' Document-line version of the chain step. Only marked detail or model lines qualify. They are
    ''' queried inside the current line's box widened by 0.05 ft, and lines already in the chain are
    ''' excluded. The touch tolerance (0.05 ft) and the 30° to 150° angle window match the CAD
    ''' version.
    ''' </summary>
    Private Function GetNextLineFormLine(line As CurveElement, listHandledIds As List(Of ElementId)) As CurveElement
        Dim boxLine = line.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(0.05, 0.05, 100)
        Dim outlineLine As New Outline(boxLine.Min - margin, boxLine.Max + margin)
        Dim setBoxLineFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineLine)
        Dim exFilter As New ExclusionFilter(listHandledIds)
        Dim linkLineList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(setBoxLineFilter).WherePasses(exFilter).OfClass(GetType(CurveElement)).Where(Function(e)
                                                                                                                                                                           Return ((TypeOf e Is DetailLine OrElse TypeOf e Is ModelLine) AndAlso lineList.Exists(Function(l) l.Id = e.Id))
                                                                                                                                                                       End Function)
        If linkLineList IsNot Nothing AndAlso linkLineList.Count > 0 Then
            For Each linkLine As CurveElement In linkLineList
                Dim startPt0 = linkLine.GeometryCurve.GetEndPoint(0)
                Dim endPt1 = linkLine.GeometryCurve.GetEndPoint(1)
                If line.GeometryCurve.Distance(startPt0) < 0.05 OrElse line.GeometryCurve.Distance(endPt1) < 0.05 Then
                    Dim nextVect = endPt1 - startPt0
                    Dim sourceVect = line.GeometryCurve.GetEndPoint(1) - line.GeometryCurve.GetEndPoint(0)
                    Dim degreeValue = nextVect.AngleTo(sourceVect)
                    If degreeValue > Math.PI / 6 AndAlso degreeValue < Math.PI * 5 / 6 Then
                        Return linkLine
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Picks the first whitespace- or line-break-separated token containing "L", then appends the
    ''' symbol's b and h display strings when both exist. Each dimension comes from the lower-case
    ''' parameter first, then the upper-case one. Example: "KL2 foo" with b "300" and h "600" gives
    ''' "KL2 300x600".
    ''' </summary>
    Private Function CreateNameText(preName As String, elem As FamilyInstance) As String
        Dim sym = elem.Symbol
        Dim bParam = elem.Symbol.LookupParameter("b")
        Dim capBParam = elem.Symbol.LookupParameter("B")
        Dim hParam = elem.Symbol.LookupParameter("h")
        Dim capHParam = elem.Symbol.LookupParameter("H")
        Dim bValue As String = String.Empty
        Dim hValue As String = String.Empty
        If bParam IsNot Nothing AndAlso Not String.IsNullOrEmpty(bParam.AsValueString()) Then
            bValue = bParam.AsValueString()
        ElseIf capBParam IsNot Nothing AndAlso Not String.IsNullOrEmpty(capBParam.AsValueString()) Then
            bValue = capBParam.AsValueString()
        End If
        If hParam IsNot Nothing AndAlso Not String.IsNullOrEmpty(hParam.AsValueString()) Then
            hValue = hParam.AsValueString()
        ElseIf capHParam IsNot Nothing AndAlso Not String.IsNullOrEmpty(capHParam.AsValueString()) Then
            hValue = capHParam.AsValueString()
        End If

        Dim strArray As String() = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("L"))
        If Not String.IsNullOrEmpty(matchName) Then
            preName = matchName
        End If
        If Not String.IsNullOrEmpty(bValue) AndAlso Not String.IsNullOrEmpty(hValue) Then
            Return preName & " " & bValue & "x" & hValue
        Else
            Return preName
        End If
    End Function

    ''' <summary>
    ''' Keeps the first token containing "L" and drops the rest of the mark text. Example: text "KL3
    ''' 250x500" with type "300x600" and _nameReplaceType 0 gives "KL3 300x600"; any other value
    ''' gives "KL3". The whole text is kept when no token matches.
    ''' </summary>
    Private Function CreateBeamName(preName As String, elem As FamilyInstance) As String
        Dim sym = elem.Symbol
        Dim strArray As String() = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("L"))
        If Not String.IsNullOrEmpty(matchName) Then
            preName = matchName
        End If
        If _nameReplaceType = 0 Then '大小
            Return preName & " " & sym.Name
        Else
            Return preName
        End If
    End Function

    ''' <summary>
    ''' Same as the beam naming, but the token must contain "Z".
    ''' </summary>
    Private Function CreatePoleName(preName As String, elem As FamilyInstance) As String
        Dim sym = elem.Symbol
        Dim strArray As String() = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("Z"))
        If Not String.IsNullOrEmpty(matchName) Then
            preName = matchName
        End If
        If _nameReplaceType = 0 Then '大小
            Return preName & " " & sym.Name
        Else
            Return preName
        End If
    End Function

    ''' <summary>
    ''' Same as the beam naming with "Q". The type name comes from the wall's type element rather
    ''' than a family symbol.
    ''' </summary>
    Private Function CreateWallName(preName As String, elem As Element) As String
        Dim wallType = doc.GetElement(elem.GetTypeId())
        Dim strArray As String() = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("Q"))
        If Not String.IsNullOrEmpty(matchName) Then
            preName = matchName
        End If
        If _nameReplaceType = 0 Then '大小
            Return preName & " " & wallType.Name
        Else
            Return preName
        End If
    End Function

    ''' <summary>
    ''' Same as the beam naming; the first token containing either "C" or "M" is taken.
    ''' </summary>
    Private Function CreateDoorWinName(preName As String, elem As FamilyInstance) As String
        Dim sym = elem.Symbol
        Dim strArray As String() = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("C") OrElse s.ToUpper().Contains("M"))
        If Not String.IsNullOrEmpty(matchName) Then
            preName = matchName
        End If
        If _nameReplaceType = 0 Then '大小
            Return preName & " " & sym.Name
        Else
            Return preName
        End If
    End Function

    ''' <summary>
    ''' Extends a beam item along a straight run. Unclaimed straight beams whose bounding boxes lie
    ''' within 3 ft in plan and which run within 5° of this beam are candidates. Each end of this
    ''' beam then looks for a continuing neighbour. The Z margin is 0, so candidates must overlap
    ''' this beam vertically.
    ''' </summary>
    Private Sub FindSameNameBeam(beamElem As Element, item As ElementReplaceItem)
        Dim elemline = CType(beamElem.Location, LocationCurve).Curve
        If Not TypeOf elemline Is Autodesk.Revit.DB.Line Then
            Exit Sub
        End If
        Dim directionE = CType(CType(beamElem.Location, LocationCurve).Curve, Autodesk.Revit.DB.Line).Direction
        Dim elemBox = beamElem.get_BoundingBox(doc.ActiveView)
        Dim margin As XYZ = New XYZ(3, 3, 0)
        Dim outlineBox As New Outline(elemBox.Min - margin, elemBox.Max + margin)
        Dim elemBoxFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outlineBox)
        Dim listHandledIds As New List(Of ElementId)
        listHandledIds.Add(New ElementId(-1))
        If _listHandledIds.Count > 0 Then
            listHandledIds = _listHandledIds
        End If
        Dim exFilter As New ExclusionFilter(listHandledIds)
        Dim linkBeamList As IList(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(elemBoxFilter).WherePasses(exFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
        Dim lastList As New List(Of Element)
        For Each beam In linkBeamList
            Dim curveAll = CType(beam.Location, LocationCurve).Curve
            If Not TypeOf curveAll Is Autodesk.Revit.DB.Line Then
                Continue For
            End If
            Dim directionAll = CType(CType(beam.Location, LocationCurve).Curve, Autodesk.Revit.DB.Line).Direction
            Dim degreeValue = directionE.AngleTo(directionAll)
            If degreeValue < Math.PI / 36 OrElse degreeValue > Math.PI * 35 / 36 Then
                lastList.Add(beam)
            End If
        Next
        If lastList.Count > 0 Then
            Dim elemCurve = CType(beamElem.Location, LocationCurve).Curve
            ' Both ends are searched, so a run is followed in both directions from the beam that
            ' was found first.
            FindPointSide(beamElem, elemCurve.GetEndPoint(0), item, lastList)
            FindPointSide(beamElem, elemCurve.GetEndPoint(1), item, lastList)
        End If
    End Sub

    ''' <summary>
    ''' Picks the candidate the end point leads into. The point must lie within half the source
    ''' width plus half the candidate width of the candidate's infinite plan line, and within 3 ft
    ''' of one of its end points; the closest such candidate wins. Example: both beams 1.0 ft wide
    ''' give a lateral limit of 1.0 ft. With no source width, 0.8 ft per half is used.
    ''' </summary>
    Private Sub FindPointSide(sourceBeam As Element, pt As XYZ, item As ElementReplaceItem, list As List(Of Element))
        Dim nearBeam As Element = Nothing
        Dim defaultDis As Double = 0.8
        Dim oriWidth As Double = GetBeamWidth(sourceBeam)
        If Not oriWidth = 0 Then
            defaultDis = oriWidth / 2
        End If
        Dim lDistance As Double = 3
        For Each beam As Element In list
            Dim oneCurve = CType(beam.Location, LocationCurve).Curve
            Dim rangeD As Double
            Dim thisWidth As Double = GetBeamWidth(beam)
            If Not thisWidth = 0 Then
                rangeD = defaultDis + thisWidth / 2
            Else
                rangeD = defaultDis * 2
            End If
            Dim bstart = oneCurve.GetEndPoint(0)
            Dim bend = oneCurve.GetEndPoint(1)
            Dim matchBL = Line.CreateBound(New XYZ(bstart.X, bstart.Y, 0), New XYZ(bend.X, bend.Y, 0))
            matchBL.MakeUnbound()
            pt = New XYZ(pt.X, pt.Y, 0)
            Dim portPt = matchBL.Project(pt)
            If portPt.XYZPoint.DistanceTo(pt) < rangeD Then
                Dim currentD = Math.Min(pt.DistanceTo(New XYZ(bstart.X, bstart.Y, 0)), pt.DistanceTo(New XYZ(bend.X, bend.Y, 0)))
                If currentD < lDistance Then
                    lDistance = currentD
                    nearBeam = beam
                End If
            End If
        Next
        If nearBeam IsNot Nothing Then
            ' The candidates were collected before the earlier recursion, so this check skips
            ' beams claimed since then.
            If Not _listHandledIds.Exists(Function(b) b.IntegerValue = nearBeam.Id.IntegerValue) Then
                Dim sourceHeight = GetBeamHeight(sourceBeam)
                Dim nextWidth = GetBeamWidth(nearBeam)
                Dim nextHeight = GetBeamHeight(nearBeam)
                ' Equal width and height within 0.01 ft means the same section: the beam joins
                ' this item and receives the same type. Otherwise it gets its own item, named from
                ' this item's mark and its own type. In both cases the search continues from the
                ' newly claimed beam.
                If Math.Abs(oriWidth - nextWidth) < 0.01 AndAlso Math.Abs(sourceHeight - nextHeight) < 0.01 Then
                    item.ListElemIds.Add(nearBeam.Id)
                    _listHandledIds.Add(nearBeam.Id)
                    FindSameNameBeam(nearBeam, item)
                Else
                    Dim newItem = NewElementReplaceItem(item, nearBeam)
                    _listResult.Add(newItem)
                    _listHandledIds.Add(nearBeam.Id)
                    FindSameNameBeam(nearBeam, newItem)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The new item keeps the source item's mark id. Its name reuses the first space-separated
    ''' token of the source name containing "L"; when there is none, the fixed prefix is passed to
    ''' CreateBeamName instead. Example: source "KL3 300x600" and target type "250x500" give "KL3
    ''' 250x500" when _nameReplaceType is 0.
    ''' </summary>
    Private Function NewElementReplaceItem(sourceItem As ElementReplaceItem, targetElem As Element) As ElementReplaceItem
        Dim strArray As String() = sourceItem.Name.Split(" ")
        Dim matchName = strArray.FirstOrDefault(Function(s) s.ToUpper().Contains("L"))
        Dim strType = doc.GetElement(targetElem.GetTypeId())?.Name
        If String.IsNullOrEmpty(matchName) Then
            Dim newName As String = CreateBeamName("未命名L", CType(targetElem, FamilyInstance))
            Return New ElementReplaceItem(sourceItem.Id, newName, strType, targetElem.Id)
        Else
            Dim newName As String = CreateBeamName(matchName, CType(targetElem, FamilyInstance))
            Return New ElementReplaceItem(sourceItem.Id, newName, strType, targetElem.Id)
        End If
    End Function

    ''' <summary>
    ''' Reads the width from the symbol's "b" parameter, or from "B" when "b" is missing or zero.
    ''' The value is in internal units, and 0 is returned when neither gives a value, which callers
    ''' treat as unknown.
    ''' </summary>
    Private Function GetBeamWidth(sourceBeam As Element) As Double
        Dim beam As FamilyInstance = sourceBeam
        Dim bParam = beam.Symbol.LookupParameter("b")
        Dim capBParam = beam.Symbol.LookupParameter("B")
        Dim bValue As Double
        If bParam IsNot Nothing AndAlso Not bParam.AsDouble() = 0 Then
            bValue = bParam.AsDouble()
        ElseIf capBParam IsNot Nothing AndAlso Not capBParam.AsDouble() = 0 Then
            bValue = capBParam.AsDouble()
        End If
        Return bValue
    End Function

    ''' <summary>
    ''' Height counterpart of GetBeamWidth, reading "h" and then "H", with 0 meaning unknown.
    ''' </summary>
    Private Function GetBeamHeight(sourceBeam As Element) As Double
        Dim beam As FamilyInstance = sourceBeam
        Dim hParam = beam.Symbol.LookupParameter("h")
        Dim capHParam = beam.Symbol.LookupParameter("H")
        Dim hValue As Double
        If hParam IsNot Nothing AndAlso Not hParam.AsDouble() = 0 Then
            hValue = hParam.AsDouble()
        ElseIf capHParam IsNot Nothing AndAlso Not capHParam.AsDouble() = 0 Then
            hValue = capHParam.AsDouble()
        End If
        Return hValue
    End Function

    ''' <summary>
    ''' Lists the document-wide types a target element could take: family symbols for columns, beams
    ''' and doors or windows, and any ElementType in the walls category. Returns Nothing for any
    ''' other TargetType value.
    ''' </summary>
    Public Function GetElementTypes() As List(Of Element)
        Dim listTypes As List(Of Element) = Nothing
        If _targetType = TargetType.柱 Then
            Dim listCategory As New List(Of BuiltInCategory)
            listCategory.Add(BuiltInCategory.OST_Columns)
            listCategory.Add(BuiltInCategory.OST_StructuralColumns)
            Dim categoryFilter As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCategory)
            listTypes = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(categoryFilter).ToElements()
        ElseIf _targetType = TargetType.墙 Then
            listTypes = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).OfCategory(BuiltInCategory.OST_Walls).ToElements()
        ElseIf _targetType = TargetType.梁 Then
            listTypes = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
        ElseIf _targetType = TargetType.门窗 Then
            Dim listCategory As New List(Of BuiltInCategory)
            listCategory.Add(BuiltInCategory.OST_Doors)
            listCategory.Add(BuiltInCategory.OST_Windows)
            Dim categoryFilter As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCategory)
            listTypes = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).WherePasses(categoryFilter).ToElements()
        End If
        Return listTypes
    End Function

    ''' <summary>
    ''' LookupParameter matches display names, so each category's level parameter is found only when
    ''' the document uses exactly these names. Returns Nothing for other categories, a missing
    ''' parameter, or an id that resolves to no element.
    ''' </summary>
    Public Function GetElementLevel(elem As Element) As Level
        Dim targetLevel As Level = Nothing
        Dim levelParam As Parameter = Nothing
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Then
            levelParam = elem.LookupParameter("底部标高")
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
            levelParam = elem.LookupParameter("底部约束")
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            levelParam = elem.LookupParameter("参照标高")
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            levelParam = elem.LookupParameter("标高")
        End If
        If levelParam IsNot Nothing Then
            Dim levelId As ElementId = levelParam.AsElementId()
            If levelId IsNot Nothing Then
                targetLevel = doc.GetElement(levelId)
            End If
        End If
        Return targetLevel
    End Function
End Class
