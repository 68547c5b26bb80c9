' Reads groups of annotation elements (tags, generic annotation symbols, text notes and detail
' lines) from the active view. It ties each mark whose text contains an L to one structural
' framing beam, names it from that text plus the beam type's width and height, spreads the name
' along runs of parallel beams that meet end to end, and can then switch those beams to family
' types of that name. Analyse drives the work: ReadData sorts the mark elements into typed lists,
' AnalyseData matches them to beams, and FindSameNameBeam and FindPointSide recurse outward from
' each matched beam. The shared _listHandledBeamIds list stops a beam being assigned twice and
' also feeds the exclusion filters of the geometric searches, so the order of analysis changes
' which beams are still available. ExecuteReplace works from listResult and has nothing to do
' until Analyse has filled it.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports System.Text.RegularExpressions


Public Class BeamReplaceBLL
    Dim doc As Document
    ''' <summary>
    ''' Groups of mark element ids under an integer key; ReadData decides the kind of a whole group
    ''' from its first element, so each group must be non-empty and hold elements of one kind.
    ''' </summary>
    Dim dicMarkTag As Dictionary(Of Integer, IEnumerable(Of ElementId))
    ''' <summary>
    ''' 主体L梁
    ''' </summary>
    Dim _listBeamIds As New List(Of ElementId)
    ''' <summary>
    ''' Filled by FilterBeams with the ids of every structural framing instance visible in the
    ''' active view; nothing else in this class reads it.
    ''' </summary>
    Public ReadOnly Property ListBeamIds As List(Of ElementId)
        Get
            Return _listBeamIds
        End Get
    End Property
    ''' <summary>
    ''' 文字标注detail Line
    ''' </summary>
    Dim lineList As New List(Of DetailLine)
    ''' <summary>
    ''' 编号符号
    ''' </summary>
    Dim _annotationList As New List(Of AnnotationSymbol)
    Public ReadOnly Property AnnotationList As List(Of AnnotationSymbol)
        Get
            Return _annotationList
        End Get
    End Property
    ''' <summary>
    ''' 标注
    ''' </summary>
    Dim _tagList As New List(Of IndependentTag)
    Public ReadOnly Property TagList As List(Of IndependentTag)
        Get
            Return _tagList
        End Get
    End Property
    ''' <summary>
    ''' 文字标注
    ''' </summary>
    Dim _textNoteList As New List(Of TextNote)
    Public ReadOnly Property TextNoteList As List(Of TextNote)
        Get
            Return _textNoteList
        End Get
    End Property
    ''' <summary>
    ''' 分析结果
    ''' </summary>
    Dim listResult As New List(Of BeamReplaceItem)
    ''' <summary>
    ''' Analyse swaps the backing field for a new list sorted by Name, so a list obtained here
    ''' before Analyse finishes is a different object from the one read afterwards.
    ''' </summary>
    Public ReadOnly Property ListResultItems As List(Of BeamReplaceItem)
        Get
            Return listResult
        End Get
    End Property
    ''' <summary>
    ''' 已经经过替换处理的梁
    ''' </summary>
    Dim _listHandledBeamIds As New List(Of ElementId)
    ''' <summary>
    ''' Every beam already bound to a result item; the analysis steps check it before adding a beam
    ''' and pass it to ExclusionFilter so later searches skip those beams.
    ''' </summary>
    Public ReadOnly Property ListHandledBeamIds As List(Of ElementId)
        Get
            Return _listHandledBeamIds
        End Get
    End Property

    Sub New(ByVal doc As Document, dicMark As Dictionary(Of Integer, IEnumerable(Of ElementId)))
        Me.doc = doc
        Me.dicMarkTag = dicMark
    End Sub

    ''' <summary>
    ''' Order matters: ReadData fills lineList, which GetLinkBeam needs to accept a leader line, and
    ''' AnalyseData must finish before the sort because FindPointSide appends items to listResult
    ''' while growing runs.
    ''' </summary>
    Function Analyse() As List(Of BeamReplaceItem)
        FilterBeams() '过滤楼梁，已完善
        ReadData()
        AnalyseData()
        listResult = New List(Of BeamReplaceItem)(From r In listResult Order By r.Name)
        Return listResult
    End Function
    ''' <summary>
    ''' The type list is collected again after the first commit, so types created in the first
    ''' transaction are found when beams are reassigned in the second.
    ''' </summary>
    Function ExecuteReplace()
        '先制作类型
        Using ts As New Transaction(doc)
            ts.Start("duplicate beam type")
            For Each bmRItem In listResult
                '查找有没有同名类型
                Dim allTypes = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
                Dim singleTypeStartWith = allTypes.FirstOrDefault(Function(t) t.Name.Equals(bmRItem.Name))
                '没找到同名族，在基于第一个梁制作复制类型
                Dim newType As ElementType
                If singleTypeStartWith Is Nothing Then
                    ' The new type copies the symbol of the item's first beam, so its family and
                    ' other parameters come from that beam, not from the other beams in the item.
                    Dim firstBeam = doc.GetElement(bmRItem.ListBeam(0))
                    newType = CType(firstBeam, FamilyInstance).Symbol.Duplicate(bmRItem.Name)
                    Continue For
                End If

            Next
            ts.Commit()
        End Using
        Using ts As New Transaction(doc)
            ts.Start("change beam type")
            Dim allTypes = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
            For Each bmRItem In listResult
                ' FirstOrDefault takes the first structural framing type with that exact name when
                ' several families share it.
                Dim singeType = allTypes.FirstOrDefault(Function(t) t.Name.Equals(bmRItem.Name))
                ' All beams in the item, including those added by FindSameNameBeam, switch to the
                ' same type in one call.
                Element.ChangeTypeId(doc, bmRItem.ListBeam, singeType.Id)
            Next
            ts.Commit()
        End Using
    End Function
    Private Sub FilterBeams()
        Dim view = doc.ActiveView
        Dim beamIds As ICollection(Of ElementId) = New FilteredElementCollector(doc, view.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElementIds()

        ListBeamIds.AddRange(beamIds)

    End Sub
    Private Sub ReadData()
        For Each pair In dicMarkTag
            ' Only the first element of a group is tested; the other ids are cast to the same
            ' type, and a group whose first element is none of the four kinds is ignored.
            Dim markElem = doc.GetElement(pair.Value(0))
            If TypeOf markElem Is AnnotationSymbol Then
                For Each eleId In pair.Value
                    Dim ele = doc.GetElement(eleId)
                    _annotationList.Add(CType(ele, AnnotationSymbol))
                Next
            ElseIf TypeOf markElem Is TextNote Then
                For Each eleId In pair.Value
                    Dim ele = doc.GetElement(eleId)
                    _textNoteList.Add(CType(ele, TextNote))
                Next
            ElseIf TypeOf markElem Is IndependentTag Then
                For Each eleId In pair.Value
                    Dim ele = doc.GetElement(eleId)
                    _tagList.Add(CType(ele, IndependentTag))
                Next
            ElseIf TypeOf markElem Is DetailLine Then
                For Each eleId In pair.Value
                    Dim ele = doc.GetElement(eleId)
                    lineList.Add(CType(ele, DetailLine))
                Next
            End If
        Next

    End Sub
    Private Sub AnalyseData()
        '先按标注解析
        AnalyseTag(_tagList)
        AnalyseAnnotation(_annotationList)
        AnalyseTextNote(_textNoteList)
        AnlyseSecondTime()
        ' Count is taken before the loop, so items that FindPointSide appends for beams of a
        ' different size are grown by its own recursion, not here. Example: three seed items give
        ' lngth 3, and a fourth item added while growing the first is not visited by this loop.
        Dim lngth = listResult.Count
        For i = 0 To lngth - 1
            Dim reItem = listResult(i)

            ' ListBeam(0) is the beam found from the item's mark and seeds the run.
            FindSameNameBeam(doc.GetElement(reItem.ListBeam(0)), reItem)
        Next

        '查找同名梁


    End Sub
    '再解析一次，解析漏掉的数据
    Private Sub AnlyseSecondTime()

        ' Marks already present in listResult as an item Id are dropped; the rest are tried again
        ' now that more beams are handled, since GetLinkBeamWithLine and GetLinkBeamWithoutLine
        ' exclude handled beams and may pick another beam than in the first pass.
        Dim tagListHandled As List(Of IndependentTag) = _tagList.Where(Function(l) Not listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue)).ToList()
        Dim annotationListHandled As List(Of AnnotationSymbol) = _annotationList.Where(Function(l) Not listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue)).ToList
        Dim textNoteListHandled As List(Of TextNote) = _textNoteList.Where(Function(l) Not listResult.Exists(Function(r) r.Id.IntegerValue = l.Id.IntegerValue)).ToList

        If tagListHandled IsNot Nothing AndAlso tagListHandled.Count > 0 Then
            AnalyseTag(tagListHandled)
        End If
        If annotationListHandled IsNot Nothing AndAlso annotationListHandled.Count > 0 Then
            AnalyseAnnotation(annotationListHandled)
        End If
        If textNoteListHandled IsNot Nothing AndAlso textNoteListHandled.Count > 0 Then
            AnalyseTextNote(textNoteListHandled)
        End If


    End Sub
    Private Sub AnalyseTag(ByVal list As List(Of IndependentTag))
        For Each tag In list
            ' Any tag whose text contains L or l qualifies; the beam comes from the tagged
            ' element, not from geometry.
            If tag.TagText.ToUpper.Contains("L") Then
                Dim beamTagElem = doc.GetElement(RevitVersionClass.TaggedLoaclElementid(tag))
                ' Tags on anything other than a structural framing family instance are skipped.
                If TypeOf beamTagElem Is FamilyInstance AndAlso beamTagElem.Category.Id = Category.GetCategory(doc, BuiltInCategory.OST_StructuralFraming).Id Then
                    Dim nameStr = CreateNameText(tag.TagText, CType(beamTagElem, FamilyInstance))
                    Dim beamItem = New BeamReplaceItem(tag.Id, nameStr, beamTagElem.Id)
                    ' A beam already claimed by an earlier mark keeps its first name; this mark
                    ' produces no item.
                    If _listHandledBeamIds.Exists(Function(l) l.IntegerValue = beamTagElem.Id.IntegerValue) Then
                        Continue For
                    End If
                    listResult.Add(beamItem)
                    _listHandledBeamIds.Add(beamTagElem.Id)
                End If
            End If
        Next
    End Sub
    Private Sub AnalyseAnnotation(ByVal list As List(Of AnnotationSymbol))
        For Each annSymbol In list
            Dim pm = annSymbol.ParametersMap
            ''先找到所有的非空值
            Dim paraValueList As New List(Of String)
            ' Every parameter of the symbol is read as a string; parameters that give no string
            ' and values without an L are dropped.
            For Each para As Parameter In pm
                Dim paraStr = para.AsString
                If Not String.IsNullOrEmpty(paraStr) AndAlso paraStr.ToUpper.Contains("L") Then
                    paraValueList.Add(paraStr)
                End If
            Next
            If paraValueList.Count > 0 Then '有L字段，进行解析
                ' When no beam can be tied to the symbol it is skipped here and can be retried in
                ' AnlyseSecondTime.
                Dim linkedBeam = GetLinkBeam(annSymbol)
                If linkedBeam Is Nothing Then
                    Continue For
                End If
                '可能会有好几个参数都含有L，但是取首位非汉字的
                Dim nameList = paraValueList.Where(Function(s) Not Regex.IsMatch(s, "[\u4e00-\u9fa5]"))
                Dim nameStr As String
                If String.IsNullOrEmpty(nameList.FirstOrDefault) Then
                    nameStr = CreateNameText(paraValueList(0), linkedBeam)
                Else
                    nameStr = CreateNameText(nameList.FirstOrDefault, linkedBeam)
                End If
                Dim beamItem = New BeamReplaceItem(annSymbol.Id, nameStr, linkedBeam.Id)
                If _listHandledBeamIds.Exists(Function(l) l.IntegerValue = linkedBeam.Id.IntegerValue) Then
                    Continue For
                End If
                listResult.Add(beamItem)
                _listHandledBeamIds.Add(linkedBeam.Id)
            End If
        Next
    End Sub
    Private Sub AnalyseTextNote(ByVal list As List(Of TextNote))
        For Each textnote In list

            Dim txt = textnote.Text
            ' The whole note text is tested; CreateNameText later keeps only the first space- or
            ' line-separated word containing L.
            If Not String.IsNullOrEmpty(txt) AndAlso txt.ToUpper.Contains("L") Then

                Dim linkedBeam = GetLinkBeam(textnote)
                If linkedBeam Is Nothing Then
                    Continue For
                End If
                Dim nameStr = CreateNameText(txt, linkedBeam)
                Dim beamItem = New BeamReplaceItem(textnote.Id, nameStr, linkedBeam.Id)
                If _listHandledBeamIds.Exists(Function(l) l.IntegerValue = linkedBeam.Id.IntegerValue) Then
                    Continue For
                End If
                listResult.Add(beamItem)
                _listHandledBeamIds.Add(linkedBeam.Id)
            End If


        Next
    End Sub
    ''' <summary>
    ''' Finds the beam a mark points at: it looks for a leader detail line from the mark groups near
    ''' the mark, follows it when the mark's point lies within 3 ft of it in plan, and otherwise
    ''' searches for a nearby parallel beam. Only family instances with a point location and text
    ''' notes are handled; any other element gives Nothing.
    ''' </summary>
    Private Function GetLinkBeam(ByVal textElem As Element) As FamilyInstance
        Dim handOrientation As XYZ
        Dim coordinate As XYZ
        ''标注所挂载的族
        If TypeOf textElem Is FamilyInstance Then
            Dim tFam = CType(textElem, FamilyInstance)
            coordinate = CType(tFam.Location, LocationPoint).Point
            handOrientation = tFam.HandOrientation
        ElseIf TypeOf textElem Is TextNote Then
            Dim tnote = CType(textElem, TextNote)
            coordinate = tnote.Coord
            handOrientation = tnote.BaseDirection
        Else
            Return Nothing
        End If

        '获取标注的box
        Dim box = textElem.BoundingBox(doc.ActiveView)
        Dim textCenter = (box.Min + box.Max) / 2
        ' The mark's box grows 1 ft in X and Y and 10 ft in Z before lines are collected.
        Dim extendXYZ = New XYZ(1, 1, 10) '向四周扩展(用于判断line是否和此box是否相交)
        Dim outLine = New Outline(box.Min - extendXYZ, box.Max + extendXYZ)
        Dim bbIntersectFilter = New BoundingBoxIntersectsFilter(outLine)

        Dim myFilteredElementCollector1 As FilteredElementCollector = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement))
        Dim myFilteredElementCollector2 As FilteredElementCollector = myFilteredElementCollector1.WherePasses(bbIntersectFilter)
        '选择与box相交的所有detail line
        Dim collector As IEnumerable(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement)).WherePasses(bbIntersectFilter).Where(Function(e) TypeOf e Is DetailLine)
        ' Lines are ranked by distance from the mark's point, ties broken by their midpoint's
        ' distance to the box centre; the first within 5 degrees of perpendicular to the mark's
        ' direction and present in lineList wins. Example: a line at 87 degrees to the text
        ' direction gives |87-90| = 3 degrees and passes, one at 80 degrees gives 10 and is
        ' rejected.
        Dim linkLine = collector.OrderBy(Function(e) CType(e, DetailLine).GeometryCurve.Distance(coordinate)).ThenBy(Function(e) CType(e, DetailLine).GeometryCurve.Evaluate(0.5, True).DistanceTo(textCenter)).Where(Function(e)
                                                                                                                                                                                                  Dim dtl = CType(e, DetailLine)
                                                                                                                                                                                                  Dim angle As Double = Math.Abs((dtl.GeometryCurve.GetEndPoint(1) - dtl.GeometryCurve.GetEndPoint(0)).AngleTo(handOrientation) - (CType(Math.PI, Double) / 2))

                                                                                                                                                                                                  Return angle < Math.PI * 5 / 180 AndAlso lineList.Exists(Function(dl) dl.Id = dtl.Id)
                                                                                                                                                                                              End Function).FirstOrDefault  '返回首位的
        If linkLine IsNot Nothing Then   '有detail line
            Dim dline = CType(linkLine, DetailLine)
            Dim startPoint = dline.GeometryCurve.GetEndPoint(0)
            Dim endPoint = dline.GeometryCurve.GetEndPoint(1)
            ' Leader and mark point are flattened to Z = 0 so the 3 ft test is a plan distance; a
            ' mark 5 ft from its leader goes to the line-free search instead.
            Dim guideLine = Line.CreateBound(New XYZ(startPoint.X, startPoint.Y, 0), New XYZ(endPoint.X, endPoint.Y, 0))
            Dim checkPoint = New XYZ(coordinate.X, coordinate.Y, 0)
            If guideLine.Distance(checkPoint) < 3 Then   '与引导线的距离小于3英尺
                ' When the leader is close but leads to no single beam there is no fallback, and
                ' the function ends returning Nothing.
                Dim linkBeam = GetLinkBeamWithLine(dline)
                If linkBeam IsNot Nothing Then
                    Return CType(linkBeam, FamilyInstance)
                End If
            Else   '通过处理了detailline之后的代码
                Return CType(GetLinkBeamWithoutLine(textElem), FamilyInstance)
            End If
        Else  '没有detail line 
            Return CType(GetLinkBeamWithoutLine(textElem), FamilyInstance)
        End If
    End Function


    ''' <summary>
    ''' 通过detail line解析出来的标注获取连接的梁
    ''' </summary>
    ''' <returns></returns>
    Private Function GetLinkLineByMark(ByVal textElem As Element) As Element
        Dim handOrientation As XYZ
        Dim coordinate As XYZ
        ''标注所挂载的族
        If TypeOf textElem Is FamilyInstance Then
            Dim tFam = CType(textElem, FamilyInstance)
            coordinate = CType(tFam.Location, LocationPoint).Point
            handOrientation = tFam.HandOrientation
        ElseIf TypeOf textElem Is TextNote Then
            Dim tnote = CType(textElem, TextNote)
            coordinate = tnote.Coord
            handOrientation = tnote.BaseDirection
        Else
            Return Nothing
        End If

        '获取标注的box
        Dim box = textElem.BoundingBox(doc.ActiveView)

        Dim extendXYZ = New XYZ(1, 1, 10) '向四周扩展(用于判断line是否和此box是否相交)
        Dim outLine = New Outline(box.Min - extendXYZ, box.Max + extendXYZ)
        Dim bbIntersectFilter = New BoundingBoxIntersectsFilter(outLine)

        Dim myFilteredElementCollector1 As FilteredElementCollector = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement))
        Dim myFilteredElementCollector2 As FilteredElementCollector = myFilteredElementCollector1.WherePasses(bbIntersectFilter)
        '选择与box相交的所有detail line
        Dim collector As IEnumerable(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement)).WherePasses(bbIntersectFilter).Where(Function(e) TypeOf e Is DetailLine)
        Dim linkLine = collector.Where(Function(e)
                                           Dim dtl = CType(e, DetailLine)
                                           Dim angle As Double = Math.Abs((dtl.GeometryCurve.GetEndPoint(1) - dtl.GeometryCurve.GetEndPoint(0)).AngleTo(handOrientation) - (CType(Math.PI, Double) / 2))

                                           Return angle < Math.PI * 5 / 180 AndAlso lineList.Exists(Function(dl) dl.Id = dtl.Id)
                                       End Function).OrderBy(Function(e) CType(e, DetailLine).GeometryCurve.Distance(coordinate))
    End Function


    ''' <summary>
    ''' Follows a chain of connected detail lines from the leader to its last segment, then takes
    ''' the beam that this last segment reaches at one of its ends.
    ''' </summary>
    Private Function GetLinkBeamWithLine(ByVal line As DetailLine) As Element
        Dim startPoint As XYZ
        Dim endPoint As XYZ

        Dim dline As DetailLine = line
        Dim listIds As New List(Of ElementId)
        listIds.Add(line.Id)
        '迭代解析detail line
        Do
            Dim tLine = GetNextLineFormLine(dline, listIds)
            If tLine Is Nothing OrElse tLine.Id = line.Id Then
                Exit Do
            Else
                listIds.Add(tLine.Id)
                dline = tLine
            End If
        Loop
        If dline Is Nothing Then
            dline = line
        End If
        ' Small boxes reaching 0.05 ft around each end of the last segment select beams whose
        ' bounding box touches an end.
        Dim extendXYZ = New XYZ(0.05, 0.05, 10) '向四周扩展(用于判断beam是否是起点或者终点)
        startPoint = dline.GeometryCurve.GetEndPoint(0)
        endPoint = dline.GeometryCurve.GetEndPoint(1)


        Dim outLine As New Outline(startPoint - extendXYZ, startPoint + extendXYZ)
        Dim bbIntersectFilter1 = New BoundingBoxIntersectsFilter(outLine)

        outLine = New Outline(endPoint - extendXYZ, endPoint + extendXYZ)
        Dim bbIntersectFilter2 = New BoundingBoxIntersectsFilter(outLine)

        Dim indexList As New List(Of ElementId)
        ' The invalid id keeps the exclusion list non-empty before any beam is handled; once beams
        ' are handled, the shared list itself is passed.
        indexList.Add(New ElementId(-1))
        If _listHandledBeamIds.Count > 0 Then
            indexList = _listHandledBeamIds
        End If
        Dim eFilter = New ExclusionFilter(indexList)
        Dim fec1 = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(New LogicalOrFilter(bbIntersectFilter1, bbIntersectFilter2)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)
        Dim fec2 = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(bbIntersectFilter1).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)
        Dim fec3 = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(bbIntersectFilter2).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)


        ' Keeps unhandled beams touching either end box whose location curve passes within 1 ft,
        ' in 3D, of either segment end.
        Dim beamList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(New LogicalOrFilter(bbIntersectFilter1, bbIntersectFilter2)).WherePasses(eFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Where(Function(e)
                                                                                                                                                                                                                                                                 Return Math.Min(CType(e.Location, LocationCurve).Curve.Distance(startPoint), CType(e.Location, LocationCurve).Curve.Distance(endPoint)) < 1
                                                                                                                                                                                                                                                             End Function)
        If beamList IsNot Nothing Then
            Dim list As New List(Of FamilyInstance)
            Dim line2DStart = New XYZ(startPoint.X, startPoint.Y, 0)
            Dim line2DEnd = New XYZ(endPoint.X, endPoint.Y, 0)
            For Each beam As FamilyInstance In beamList
                Dim cv = CType(beam.Location, LocationCurve).Curve

                Dim direction As XYZ = cv.GetEndPoint(1) - cv.GetEndPoint(0)
                Dim angle As Double = direction.AngleTo(endPoint - startPoint)
                Dim sp = cv.GetEndPoint(0)
                Dim ep = cv.GetEndPoint(1)
                Dim l2D = Autodesk.Revit.DB.Line.CreateBound(New XYZ(sp.X, sp.Y, 0), New XYZ(ep.X, ep.Y, 0))

                ' A beam qualifies only when it runs at 80 to 100 degrees to the last segment, so
                ' the leader ends across it, and lies within 1 ft of a segment end in plan.
                If angle > Math.PI * 80 / 180 AndAlso angle < Math.PI * 100 / 180 Then
                    Dim minDis = Math.Min(l2D.Distance(line2DStart), l2D.Distance(line2DEnd))
                    If minDis < 1 Then
                        list.Add(beam)
                    End If
                End If
            Next
            ' Zero or several matches give Nothing, so an ambiguous leader ties the mark to no
            ' beam. Example: two parallel beams both within 1 ft of the segment end give Nothing.
            If list.Count = 1 Then
                Return list.FirstOrDefault
            Else
                Return Nothing
            End If

        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' 没有基于标注创建的detail Line时
    ''' </summary>
    ''' <param name="textElem"></param>
    Private Function GetLinkBeamWithoutLine(ByVal textElem As Element) As Element

        Dim handOrientation As XYZ
        ''标注所挂载的族
        If TypeOf textElem Is FamilyInstance Then
            Dim tFam = CType(textElem, FamilyInstance)
            handOrientation = tFam.HandOrientation
        ElseIf TypeOf textElem Is TextNote Then
            Dim tnote = CType(textElem, TextNote)
            handOrientation = tnote.BaseDirection
        Else
            Return Nothing
        End If

        '获取标注的box
        Dim box = textElem.BoundingBox(doc.ActiveView)
        Dim extendXYZ = New XYZ(2, 2, 10) '向四周扩展(用于判断Beam是否是起点或者终点)
        Dim outLine = New Outline(box.Min - extendXYZ, box.Max + extendXYZ)
        Dim bbIntersectFilter = New BoundingBoxIntersectsFilter(outLine)
        '基于box寻找beam

        Dim eListHandled As New List(Of ElementId)
        eListHandled.Add(New ElementId(-1))
        If _listHandledBeamIds.Count > 0 Then
            eListHandled = _listHandledBeamIds
        End If
        Dim eFilterHandled = New ExclusionFilter(eListHandled)


        Dim beamList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(bbIntersectFilter).WherePasses(eFilterHandled).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()
        Dim minPoint As Element = Nothing
        ' Starts at 2 ft, so a beam farther than 2 ft from every reference point is never chosen,
        ' and Nothing is returned when none is closer.
        Dim distance As Double = 2
        For Each beam As Element In beamList
            Dim cv = CType(beam.Location, LocationCurve).Curve
            Dim direction As XYZ = cv.GetEndPoint(1) - cv.GetEndPoint(0)
            Dim angle As Double = handOrientation.AngleTo(direction)
            ' Skips beams at 5 to 175 degrees to the mark direction, leaving only beams that run
            ' along the text in either sense. Example: 3 or 178 degrees is kept, 20 degrees is
            ' skipped.
            If angle >= Math.PI * 5 / 180 AndAlso angle <= Math.PI * 175 / 180 Then
                Continue For
            End If
            Dim sp = cv.GetEndPoint(0)
            Dim ep = cv.GetEndPoint(1)
            Dim l2D = Line.CreateBound(New XYZ(sp.X, sp.Y, 0), New XYZ(ep.X, ep.Y, 0))
            Dim bbSp = New XYZ(box.Min.X, box.Min.Y, 0)
            Dim bbEp = New XYZ(box.Max.X, box.Max.Y, 0)
            ' The mark's location point and two opposite box corners are compared in plan, and the
            ' smallest of the three distances counts for this beam.
            Dim tcenter = CType(textElem.Location, LocationPoint).Point
            Dim cn = New XYZ(tcenter.X, tcenter.Y, 0)
            Dim mdi = Math.Min(l2D.Distance(cn), Math.Min(l2D.Distance(bbSp), l2D.Distance(bbEp)))
            If mdi < distance Then
                distance = mdi
                minPoint = beam
            End If

        Next

        Return minPoint
    End Function
    ''' <summary>
    ''' 通过当前detail line辩解下一个detail line
    ''' </summary>
    ''' <param name="line"></param>
    ''' <returns></returns>
    Private Function GetNextLineFormLine(ByVal line As DetailLine, ByVal listHandledIds As List(Of ElementId)) As DetailLine
        ' Returns the first unvisited detail line that has an endpoint within 0.05 ft of the
        ' current line and meets it at 30°–150°.
        Dim box = line.BoundingBox(doc.ActiveView)
        ' The current line's box grows 0.05 ft in X and Y and 0.1 ft in Z to catch lines that
        ' touch it.
        Dim xyz = New XYZ(0.05, 0.05, 0.1)
        Dim outLine = New Outline(box.Min - xyz, box.Max + xyz)
        Dim bbFilter = New BoundingBoxIntersectsFilter(outLine)
        Dim eFilter = New ExclusionFilter(listHandledIds)

        Dim eList = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(bbFilter).WherePasses(eFilter).OfClass(GetType(CurveElement)).Where(Function(e) TypeOf e Is DetailLine)
        If eList IsNot Nothing AndAlso eList.Count > 0 Then
            For Each l In eList
                Dim dline = CType(l, DetailLine)
                Dim p1 = dline.GeometryCurve.GetEndPoint(0)
                Dim p2 = dline.GeometryCurve.GetEndPoint(1)

                ' Distance is measured to the whole current line, so a line starting at its middle
                ' counts as connected, not only one at an end. Example: a candidate end 0.03 ft
                ' off the line passes, one 0.08 ft off does not.
                If line.GeometryCurve.Distance(p1) < 0.05 OrElse line.GeometryCurve.Distance(p2) < 0.05 Then

                    Dim linkLineDir = p2 - p1
                    Dim dir = line.GeometryCurve.GetEndPoint(1) - line.GeometryCurve.GetEndPoint(0)
                    Dim angle = linkLineDir.AngleTo(dir)
                    ' Near-collinear and near-parallel neighbours (below 30 or above 150 degrees)
                    ' are rejected, so only a bend in the leader is followed; the first qualifying
                    ' line in collector order is returned.
                    If angle > Math.PI * 30 / 180 AndAlso angle < Math.PI * 150 / 180 Then
                        Return dline
                    End If

                End If
            Next
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Builds an item name from the mark text and the beam type's size: the first whitespace- or
    ''' line-separated word containing L, then a space and width x height as displayed values.
    ''' Example: text "KL2 (3)" with b shown as 300 and h as 600 gives "KL2 300x600"; if either size
    ''' is missing the word alone is returned.
    ''' </summary>
    Private Function CreateNameText(ByVal preName As String, ByVal elem As FamilyInstance) As String
        Dim sType = elem.Symbol

        Dim b = CType(elem.Symbol, ElementType).LookupParameter("b")
        Dim B1 = CType(elem.Symbol, ElementType).LookupParameter("B")

        Dim h = CType(elem.Symbol, ElementType).LookupParameter("h")
        Dim H1 = CType(elem.Symbol, ElementType).LookupParameter("H")
        Dim bStr = String.Empty
        Dim hStr = String.Empty
        ' The lowercase parameter wins when it has a displayable value and the uppercase one is
        ' used only otherwise; height follows the same rule.
        If b IsNot Nothing AndAlso Not String.IsNullOrEmpty(b.AsValueString) Then
            bStr = b.AsValueString
        ElseIf B1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(B1.AsValueString) Then
            bStr = B1.AsValueString
        End If

        If h IsNot Nothing AndAlso Not String.IsNullOrEmpty(h.AsValueString) Then
            hStr = h.AsValueString
        ElseIf H1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(H1.AsValueString) Then
            hStr = H1.AsValueString
        End If

        '把多余的去掉
        Dim splitList = preName.Split(New String() {" ", vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim preL = splitList.FirstOrDefault(Function(s) s.ToUpper.Contains("L"))
        ' When no word contains L, the whole original text is kept, line breaks included.
        If Not String.IsNullOrEmpty(preL) Then
            preName = preL
        End If
        If Not String.IsNullOrEmpty(bStr) AndAlso Not String.IsNullOrEmpty(hStr) Then
            Return preName & " " & bStr & "x" & hStr
        Else
            Return preName
        End If

    End Function
    ''' <summary>
    ''' 查找同名梁
    ''' </summary>
    ''' <param name="beamElem"></param>
    ''' <param name="item"></param>
    Private Sub FindSameNameBeam(ByVal beamElem As Element, ByVal item As BeamReplaceItem)
        ' A run grows only from a beam whose location is a straight line.
        Dim line = TryCast(CType(beamElem.Location, LocationCurve).Curve, Line)
        If line Is Nothing Then
            Return
        End If
        Dim direction As XYZ = line.Direction
        Dim boundingBoxXYZ As BoundingBoxXYZ = beamElem.BoundingBox(doc.ActiveView)
        ' The beam's view box grows 3 ft in X and Y, so candidates within about 3 ft in plan are
        ' collected, the same limit FindPointSide uses for end-to-end distance.
        Dim vector As XYZ = New XYZ(3, 3, 0)
        Dim outline As Outline = New Outline(boundingBoxXYZ.Min - vector, boundingBoxXYZ.Max + vector)

        Dim bbFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outline)
        Dim listHandled As List(Of ElementId) = New List(Of ElementId)
        listHandled.Add(New ElementId(-1))
        ' Handled beams are excluded, which includes the source beam itself, since it was recorded
        ' as handled before this search.
        If Me._listHandledBeamIds.Count > 0 Then
            listHandled = Me._listHandledBeamIds
        End If
        Dim eFilter = New ExclusionFilter(listHandled)
        Dim elementIds As IList(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(bbFilter).WherePasses(eFilter).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements

        Dim list As New List(Of Element)
        For Each elem As Element In elementIds
            Dim line1 = TryCast(CType(elem.Location, LocationCurve).Curve, Line)
            If line1 Is Nothing Then
                Continue For
            End If
            '' The Direction property returns the unit vector of the Line
            Dim otherLineDirection = line1.Direction
            Dim angle = direction.AngleTo(otherLineDirection)
            ' Only straight beams within 5 degrees of parallel, in either direction, become
            ' candidates; FindPointSide then checks their position at each end.
            If angle < Math.PI * 5 / 180 OrElse angle > Math.PI * 175 / 180 Then
                list.Add(elem)
            End If
        Next

        If list.Count > 0 Then
            Dim curve As Curve = DirectCast(beamElem.Location, LocationCurve).Curve
            ' Each end is searched separately so a run grows both ways; the second call sees beams
            ' claimed by recursion from the first.
            Me.FindPointSide(beamElem, curve.GetEndPoint(0), item, list)
            Me.FindPointSide(beamElem, curve.GetEndPoint(1), item, list)
        End If

    End Sub
    ''' <summary>
    ''' Looks for the candidate continuing the source beam beyond pt: its plan axis must pass within
    ''' half the two widths of pt, and its nearer end must be under 3 ft from pt; the nearest such
    ''' end wins.
    ''' </summary>
    Private Sub FindPointSide(ByVal sourceBeam As Element, ByVal pt As XYZ, ByVal item As BeamReplaceItem, ByVal list As List(Of Element))

        ' 0.8 ft is the half-width used when the source has no width; a candidate without width
        ' then gets a 1.6 ft lateral tolerance.
        Dim offset As Double = 0.8
        Dim beamWidth As Double = Me.GetBeamWidth(sourceBeam)
        If beamWidth <> 0 Then
            offset = beamWidth / 2
        End If

        Dim index As Double = 3
        Dim foundBeam As Element = Nothing

        For Each elem As Element In list

            Dim cv As Curve = DirectCast(elem.Location, LocationCurve).Curve
            Dim width As Double = Me.GetBeamWidth(elem)
            Dim totalDistance As Double
            If width <> 0 Then
                ' Example: source width 0.5 ft gives offset 0.25; a candidate 0.4 ft wide gives
                ' totalDistance 0.45, so pt must lie within 0.45 ft of the candidate's axis.
                totalDistance = offset + (width / 2)
            Else
                totalDistance = 2 * offset
            End If

            Dim pt0 = cv.GetEndPoint(0)
            Dim pt1 = cv.GetEndPoint(1)
            Dim line As Line = Line.CreateBound(New XYZ(pt0.X, pt0.Y, 0), New XYZ(pt1.X, pt1.Y, 0))
            ' Unbounding lets the projection land beyond the candidate's ends, so the test
            ' measures only the sideways offset from its axis.
            line.MakeUnbound()

            pt = New XYZ(pt.X, pt.Y, 0)
            '' Project the point onto the unbound line and 3D Line and write the result
            Dim result As IntersectionResult = line.Project(pt)
            If result.XYZPoint.DistanceTo(pt) < totalDistance Then
                ' Example: pt 1.2 ft from one end and 6 ft from the other gives tIndex 1.2, under
                ' the starting limit of 3 ft.
                Dim tIndex As Double = Math.Min(pt.DistanceTo(New XYZ(pt0.X, pt0.Y, 0)), pt.DistanceTo(New XYZ(pt1.X, pt1.Y, 0)))
                If tIndex < index Then
                    index = tIndex
                    foundBeam = elem
                End If
            End If
        Next

        If foundBeam Is Nothing Then
            Return
        End If

        ' The candidate list was collected before earlier recursion; a beam claimed since then,
        ' for instance by the run growing from the other end, stops the search here.
        If _listHandledBeamIds.Exists(Function(b) b.IntegerValue = foundBeam.Id.IntegerValue) Then
            Return
        End If
        Dim height = GetBeamHeight(sourceBeam)
        Dim tWidth = GetBeamWidth(foundBeam)
        Dim tHeight = GetBeamHeight(foundBeam)

        ' Width and height equal within 0.01 ft keep the beam in the same item; otherwise it
        ' starts a new item named from the source L word with its own size, which keeps growing
        ' recursively. Example: a 0.5 x 1.2 beam next to a 0.5 x 1.0 source starts a new item.
        If Math.Abs(beamWidth - tWidth) < 0.01 AndAlso Math.Abs(height - tHeight) < 0.01 Then
            item.ListBeam.Add(foundBeam.Id)
            _listHandledBeamIds.Add(foundBeam.Id)
            FindSameNameBeam(foundBeam, item)
        Else
            Dim nitem As BeamReplaceItem = NewBeamReplaceItem(item, foundBeam)
            listResult.Add(nitem)
            _listHandledBeamIds.Add(foundBeam.Id)
            FindSameNameBeam(foundBeam, nitem)
        End If
    End Sub

    ''' <summary>
    ''' Takes the first space-separated word of the source name containing L and appends the
    ''' target's size through CreateNameText; a name without such a word falls back to a fixed
    ''' prefix. The new item carries the source item's mark Id.
    ''' </summary>
    Private Function NewBeamReplaceItem(ByVal sourceItem As BeamReplaceItem, ByVal targetElem As Element) As BeamReplaceItem
        Dim strs As String() = sourceItem.Name.Split(" "c)

        Dim text As String = strs.FirstOrDefault(Function(t) t.ToUpper().Contains("L"))
        Dim str1 As String
        If String.IsNullOrEmpty(text) Then
            str1 = Me.CreateNameText("未命名L", CType(targetElem, FamilyInstance))
            Return New BeamReplaceItem(sourceItem.Id, str1, targetElem.Id)
        End If

        str1 = Me.CreateNameText(text, CType(targetElem, FamilyInstance))
        Return New BeamReplaceItem(sourceItem.Id, str1, targetElem.Id)

    End Function

    ''' <summary>
    ''' Reads type parameter b, then B, in internal units, skipping zero values; when neither gives
    ''' a non-zero number the function ends without Return and yields 0, which FindPointSide treats
    ''' as no width.
    ''' </summary>
    Private Function GetBeamWidth(ByVal sourceBeam As Element) As Double
        Dim familyInstance = CType(sourceBeam, FamilyInstance)
        Dim parameter1 As Parameter = familyInstance.Symbol.LookupParameter("b")
        Dim parameter2 As Parameter = familyInstance.Symbol.LookupParameter("B")
        If Not parameter1 Is Nothing AndAlso parameter1.AsDouble() <> 0 Then
            Return parameter1.AsDouble()
        End If
        If Not parameter2 Is Nothing AndAlso parameter2.AsDouble() <> 0 Then
            Return parameter2.AsDouble()
        End If
    End Function

    ''' <summary>
    ''' Same lookup as GetBeamWidth with h then H, yielding 0 when neither is set; FindPointSide
    ''' compares it within 0.01 ft.
    ''' </summary>
    Private Function GetBeamHeight(ByVal sourceBeam As Element) As Double
        Dim familyInstance = CType(sourceBeam, FamilyInstance)
        Dim parameter1 As Parameter = familyInstance.Symbol.LookupParameter("h")
        Dim parameter2 As Parameter = familyInstance.Symbol.LookupParameter("H")
        If Not parameter1 Is Nothing AndAlso parameter1.AsDouble() <> 0 Then
            Return parameter1.AsDouble()
        End If
        If Not parameter2 Is Nothing AndAlso parameter2.AsDouble() <> 0 Then
            Return parameter2.AsDouble()
        End If
    End Function

End Class
