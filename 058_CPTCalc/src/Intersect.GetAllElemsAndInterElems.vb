' Finds, for Revit elements, the other elements whose axis-aligned bounding boxes come within a
' margin of theirs, so later checks only need to test those candidates. GetAllElems and
' GetAllInterElems work in bulk: they record candidate boxes as CustomBox records, widen each
' element's box by 10 mm, and store the matches in a Collection keyed by the element's integer id.
' GetAllElems also groups the elements by level and by merged component number. The two
' GetAllIntersectElem functions answer for one element, either by querying the document with a
' widened outline when a calculation flag is set, or by reading the shared colIntersetElems
' collection. Lengths are in Revit's internal feet, so each millimetre margin is divided by 304.8.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.UI

Imports RevitLib
Imports CadLib
Imports ComponentLib
Imports RevitGeometryLib
Imports System
Imports System.Windows
Imports ProjectXmlAndImge
Imports System.CodeDom.Compiler

Partial Public Class Intersect


    '获取模型中所有可能与主体链接模型的构件 10.20
    ''' <summary>
    ''' 获取模型中所有可能与主体链接模型碰撞的构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems">所有构件列表</param>
    ''' <param name="colLevelElems">以层、构件类型编号、族名称组织的构件汇总</param>
    ''' <param name="colInterElems">以构件ID号、及碰撞构件组织的碰撞构件集合</param>
    Public Shared Sub GetAllElems(ByVal doc As Document, ByVal elems As List(Of Element), ByRef colLevelElems As Collection, ByRef colInterElems As Collection)
        '创建一个3D视图收集器并获取其中的3D视图
        Dim _3Dviews As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements
        ' With no 3D view at all, both ByRef outputs are left as the caller passed them, because
        ' the collections are only created further down.
        If _3Dviews.Count = 0 Then
            Exit Sub
        End If
        '获取生成规则的3D视图
        Dim _3Dview As View3D = Nothing
        ' If no view has this name, _3Dview stays Nothing and every BoundingBox call below is made
        ' with Nothing, which asks Revit for the element's model box rather than a view-specific
        ' one.
        For Each aView As View3D In _3Dviews
            '筛选名称为01碰撞规则的3D视图
            If aView.Name = "01碰撞规则" Then
                _3Dview = aView
                Exit For
            End If
        Next

        '定义用于存储所有碰撞构件的列表
        Dim allcolbox As List(Of CustomBox) = New List(Of CustomBox)
        ' Snapshots every input element's box once, so the search below compares plain numbers
        ' instead of calling Revit again for each pair. Elements without a box are dropped here
        ' and can never appear as a match.
        For Each elem As Element In elems
            Dim ele_Box As BoundingBoxXYZ = elem.BoundingBox(_3Dview)
            If ele_Box IsNot Nothing Then
                Dim ele As CustomBox = New CustomBox
                ele.ID = elem.Id.IntegerValue
                ' Rounding to 5 decimals in feet keeps about 0.003 mm of precision, so two faces
                ' that touch compare as equal.
                ele.X1 = Math.Round(ele_Box.Min.X, 5)
                ele.X2 = Math.Round(ele_Box.Max.X, 5)
                ele.Y1 = Math.Round(ele_Box.Min.Y, 5)
                ele.Y2 = Math.Round(ele_Box.Max.Y, 5)
                ele.Z1 = Math.Round(ele_Box.Min.Z, 5)
                ele.Z2 = Math.Round(ele_Box.Max.Z, 5)
                allcolbox.Add(ele)
            End If
        Next

        '初始化输出的图层集合与构件集合
        colLevelElems = New Collection
        ' Both outputs are rebuilt from scratch, so the results of an earlier call are discarded.
        colInterElems = New Collection

        ' The same elems list is both the set being grouped and the candidate pool, so matches are
        ' only ever found among the elements passed in.
        For Each ele In elems
            '定义扩展的构件的边界框
            Dim exEleBox As CustomBox = New CustomBox
            Dim ElevelElem As Element = Nothing
            Try
                ' listProjectLevel is a shared field and must be filled before this runs. If the
                ' lookup throws, the element's id is shown and ElevelElem stays Nothing, so the
                ' element is neither grouped nor given a match list.
                ElevelElem = Elevation.GetElementElevation(doc, ele, listProjectLevel)
            Catch ex As Exception
                MsgBox(CStr(ele.Id.IntegerValue))
            End Try

            If ElevelElem IsNot Nothing Then
                '获取所属层id
                Dim levelid As ElementId = ElevelElem.Id
                ' Collection keys are strings, so the integer id is converted when it is stored
                ' and when it is looked up. This check makes each level's sub-collection get
                ' created only once.
                If colLevelElems.Contains(levelid.IntegerValue) = False Then
                    colLevelElems.Add(New Collection, levelid.IntegerValue)
                End If
                '获取该层的构件集合
                Dim ColClassX As Collection = colLevelElems(CStr(levelid.IntegerValue))
                Dim elemName As String = RevitLib.RevitDBOClass.GetProperValue(ele, doc, "合并后的构件编号")
                ' Elements with no merged component number all go into one shared bucket instead
                ' of being skipped.
                If elemName Is Nothing OrElse elemName = "" Then elemName = "其他类型"
                If ColClassX.Contains(elemName) = False Then
                    ColClassX.Add(New Collection, elemName)
                End If
                Dim ColClassZ As Collection = ColClassX(elemName)
                ' The layout is level id → component number → elements. Within a bucket, items are
                ' kept in the order of the input list.
                ColClassZ.Add(ele)
                '获取构件的边界框
                Dim eBox As BoundingBoxXYZ = ele.BoundingBox(_3Dview)
                If eBox IsNot Nothing Then
                    ' Widens the box by 10 mm on every side. Example: Min.X = 1.0 ft gives 1.0 −
                    ' 0.0328084 = 0.9671916, stored as 0.96719.
                    exEleBox.X1 = Math.Round(eBox.Min.X - (10 / 304.8), 5)
                    exEleBox.X2 = Math.Round(eBox.Max.X + (10 / 304.8), 5)
                    exEleBox.Y1 = Math.Round(eBox.Min.Y - (10 / 304.8), 5)
                    exEleBox.Y2 = Math.Round(eBox.Max.Y + (10 / 304.8), 5)
                    exEleBox.Z1 = Math.Round(eBox.Min.Z - (10 / 304.8), 5)
                    exEleBox.Z2 = Math.Round(eBox.Max.Z + (10 / 304.8), 5)

                    '筛选可能与原构件相交的构件
                    Dim inres = From abox In allcolbox Where abox.Intersecect(exEleBox)
                    Dim InterElems As Collection = New Collection
                    For Each box As CustomBox In inres
                        InterElems.Add(doc.GetElement(New ElementId(box.ID)))
                    Next
                    ' A second occurrence of the same element in elems would reuse this key, and
                    ' Collection.Add throws on a duplicate key.
                    colInterElems.Add(InterElems, ele.Id.IntegerValue)
                End If

            End If
        Next

    End Sub

    '获取当前层以下所有构件可能与当前层构件的碰撞
    ''' <summary>
    ''' 获取当前层以下所有构件可能与当前层构件的碰撞
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems">所有构件列表</param>
    ''' <param name="colInterElems">以构件ID号、及碰撞构件组织的碰撞构件集合</param>
    Public Shared Sub GetAllInterElems(ByVal doc As Document, ByVal elems As List(Of Element), ByVal levelid As ElementId, ByVal listLevels As List(Of Element), ByRef colInterElems As Collection)
        '防错处理
        If elems Is Nothing OrElse elems.Count = 0 Then
            ' On an early exit the ByRef colInterElems is left untouched, so the caller's previous
            ' value remains.
            Exit Sub
        End If
        Dim _3Dviews As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements
        If _3Dviews.Count = 0 Then
            Exit Sub
        End If
        Dim _3Dview As View3D = Nothing
        For Each aView As View3D In _3Dviews
            If aView.Name = "01碰撞规则" Then
                _3Dview = aView
                Exit For
            End If
        Next

        ' Unlike GetAllElems, this method needs both the named view and its section box, and
        ' returns without output if either is missing.
        If _3Dview Is Nothing Then
            Exit Sub
        End If
        Dim sectionBox As BoundingBoxXYZ = _3Dview.GetSectionBox
        If sectionBox Is Nothing Then
            Exit Sub
        End If
        Dim LowerLevel As Element = Nothing
        Dim HigherLevel As Element = Nothing
        ' GetLowerUpperLevel fills LowerLevel and HigherLevel through ByRef parameters. The
        ' elevation reads on the next lines expect both to be set.
        Elevation.GetLowerUpperLevel(doc, doc.GetElement(levelid), listLevels, LowerLevel, HigherLevel)
        ' The level's elevation parameter is read in feet and converted to whole millimetres. CInt
        ' rounds to even on .5, so a 3.0 ft level gives 914.4 → 914.
        Dim LowerElevation As Integer = CInt(RevitVersionClass.GetElemParameter(LowerLevel, "立面初始").AsDouble * 304.8)
        Dim HigherElevation As Integer = CInt(RevitVersionClass.GetElemParameter(HigherLevel, "立面初始").AsDouble * 304.8)

        ' The search volume spans the section box in plan, and in height runs from 2000 mm below
        ' the lower level to 2000 mm above the higher one. Example: a lower level of 914 mm gives
        ' (914 − 2000) / 304.8 = −3.563 ft.
        Dim LowPoint As XYZ = New XYZ(sectionBox.Min.X, sectionBox.Min.Y, (LowerElevation - 2000) / 304.8)
        Dim HighPoint As XYZ = New XYZ(sectionBox.Max.X, sectionBox.Max.Y, (HigherElevation + 2000) / 304.8)
        Dim boxOutline = New Outline(LowPoint, HighPoint)
        Dim box As New BoundingBoxIntersectsFilter(boxOutline)
        ' The bounding-box filter keeps any element in the document whose box meets this volume,
        ' so the candidate pool can be much larger than elems.
        Dim Eles = New FilteredElementCollector(doc).WherePasses(box).ToElements
        Dim allcolbox As List(Of CustomBox) = New List(Of CustomBox)
        For Each elem As Element In Eles
            Dim eleBox As BoundingBoxXYZ = elem.BoundingBox(_3Dview)
            If eleBox IsNot Nothing Then
                Dim ele As CustomBox = New CustomBox
                ele.ID = elem.Id.IntegerValue
                ele.X1 = Math.Round(eleBox.Min.X, 5)
                ele.X2 = Math.Round(eleBox.Max.X, 5)
                ele.Y1 = Math.Round(eleBox.Min.Y, 5)
                ele.Y2 = Math.Round(eleBox.Max.Y, 5)
                ele.Z1 = Math.Round(eleBox.Min.Z, 5)
                ele.Z2 = Math.Round(eleBox.Max.Z, 5)
                allcolbox.Add(ele)
            End If
        Next
        ' The output is recreated only after every guard has passed, so a call that returns early
        ' does not clear a previous result.
        colInterElems = New Collection
        For Each ele In elems
            Dim exEleBox As CustomBox = New CustomBox
            Dim eBox As BoundingBoxXYZ = ele.BoundingBox(_3Dview)

            ' An element with no box in the view gets no key in colInterElems, and later lookups
            ' treat it as having no matches.
            If eBox IsNot Nothing Then
                exEleBox.X1 = Math.Round(eBox.Min.X - (10 / 304.8), 5)
                exEleBox.X2 = Math.Round(eBox.Max.X + (10 / 304.8), 5)
                exEleBox.Y1 = Math.Round(eBox.Min.Y - (10 / 304.8), 5)
                exEleBox.Y2 = Math.Round(eBox.Max.Y + (10 / 304.8), 5)
                exEleBox.Z1 = Math.Round(eBox.Min.Z - (10 / 304.8), 5)
                exEleBox.Z2 = Math.Round(eBox.Max.Z + (10 / 304.8), 5)

                '筛选可能与原构件相交的构件
                Dim inres = From abox In allcolbox Where abox.Intersecect(exEleBox)
                Dim InterElems As Collection = New Collection
                For Each themBox As CustomBox In inres
                    InterElems.Add(doc.GetElement(New ElementId(themBox.ID)))
                Next
                ' The result is keyed by the element's id as a string, the same shape GetAllElems
                ' produces.
                colInterElems.Add(InterElems, ele.Id.IntegerValue)
            End If

        Next
    End Sub
    '获取当前层以下所有构件可能与当前层构件的碰撞
    ''' <summary>
    ''' 获取当前层以下所有构件可能与当前层构件的碰撞
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems">所有构件列表</param>
    ''' <param name="colInterElems">以构件ID号、及碰撞构件组织的碰撞构件集合</param>
    Public Shared Sub GetAllInterElemsBackUp(ByVal doc As Document, ByVal elems As List(Of Element), ByVal levelid As ElementId, ByVal listLevels As List(Of Element), ByRef colInterElems As Collection)
        '防错处理
        If elems Is Nothing OrElse elems.Count = 0 Then
            ' Repeats GetAllInterElems step for step with identical guards, margins and keys, so a
            ' change made to one is not carried over to the other.
            Exit Sub
        End If
        Dim _3Dviews As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements
        If _3Dviews.Count = 0 Then
            Exit Sub
        End If
        Dim _3Dview As View3D = Nothing
        For Each aView As View3D In _3Dviews
            If aView.Name = "01碰撞规则" Then
                _3Dview = aView
                Exit For
            End If
        Next

        If _3Dview Is Nothing Then
            Exit Sub
        End If
        Dim sectionBox As BoundingBoxXYZ = _3Dview.GetSectionBox
        If sectionBox Is Nothing Then
            Exit Sub
        End If
        Dim LowerLevel As Element = Nothing
        Dim HigherLevel As Element = Nothing
        ' The levels must come from listLevels, which is passed in here, rather than from the
        ' shared listProjectLevel used by GetAllElems.
        Elevation.GetLowerUpperLevel(doc, doc.GetElement(levelid), listLevels, LowerLevel, HigherLevel)
        Dim LowerElevation As Integer = CInt(RevitVersionClass.GetElemParameter(LowerLevel, "立面初始").AsDouble * 304.8)
        Dim HigherElevation As Integer = CInt(RevitVersionClass.GetElemParameter(HigherLevel, "立面初始").AsDouble * 304.8)

        ' Same search volume as GetAllInterElems: section box extent in plan, ±2000 mm around the
        ' neighbouring levels in height.
        Dim LowPoint As XYZ = New XYZ(sectionBox.Min.X, sectionBox.Min.Y, (LowerElevation - 2000) / 304.8)
        Dim HighPoint As XYZ = New XYZ(sectionBox.Max.X, sectionBox.Max.Y, (HigherElevation + 2000) / 304.8)
        Dim boxOutline = New Outline(LowPoint, HighPoint)
        Dim box As New BoundingBoxIntersectsFilter(boxOutline)
        Dim Eles = New FilteredElementCollector(doc).WherePasses(box).ToElements
        Dim allcolbox As List(Of CustomBox) = New List(Of CustomBox)
        For Each elem As Element In Eles
            Dim eleBox As BoundingBoxXYZ = elem.BoundingBox(_3Dview)
            If eleBox IsNot Nothing Then
                Dim ele As CustomBox = New CustomBox
                ele.ID = elem.Id.IntegerValue
                ele.X1 = Math.Round(eleBox.Min.X, 5)
                ele.X2 = Math.Round(eleBox.Max.X, 5)
                ele.Y1 = Math.Round(eleBox.Min.Y, 5)
                ele.Y2 = Math.Round(eleBox.Max.Y, 5)
                ele.Z1 = Math.Round(eleBox.Min.Z, 5)
                ele.Z2 = Math.Round(eleBox.Max.Z, 5)
                allcolbox.Add(ele)
            End If
        Next
        ' Recreated only when every guard has passed.
        colInterElems = New Collection
        For Each ele In elems
            Dim exEleBox As CustomBox = New CustomBox
            Dim eBox As BoundingBoxXYZ = ele.BoundingBox(_3Dview)

            If eBox IsNot Nothing Then
                exEleBox.X1 = Math.Round(eBox.Min.X - (10 / 304.8), 5)
                exEleBox.X2 = Math.Round(eBox.Max.X + (10 / 304.8), 5)
                exEleBox.Y1 = Math.Round(eBox.Min.Y - (10 / 304.8), 5)
                exEleBox.Y2 = Math.Round(eBox.Max.Y + (10 / 304.8), 5)
                exEleBox.Z1 = Math.Round(eBox.Min.Z - (10 / 304.8), 5)
                exEleBox.Z2 = Math.Round(eBox.Max.Z + (10 / 304.8), 5)

                '筛选可能与原构件相交的构件
                Dim inres = From abox In allcolbox Where abox.Intersecect(exEleBox)
                Dim InterElems As Collection = New Collection
                For Each themBox As CustomBox In inres
                    InterElems.Add(doc.GetElement(New ElementId(themBox.ID)))
                Next
                ' A duplicate element in elems would make this Add throw on the repeated key.
                colInterElems.Add(InterElems, ele.Id.IntegerValue)
            End If

        Next

    End Sub
    ''' <summary>
    ''' 当前层的所有构件拓展一定距离求解所有相交构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="element"></param>
    ''' <returns></returns>
    Public Shared Function GetAllIntersectElemInBoxByExpend(ByVal doc As Document, ByVal element As Element) As List(Of Element)

        ' When a single- or some-component flag is set, the document is queried directly and any
        ' stored results are ignored.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then

            ' OwnerViewId is used as the view for the box. For an element not owned by a view it
            ' resolves to Nothing, and the model box is used.
            Dim _3dView As View = doc.GetElement(element.OwnerViewId)
            Dim eleBox As BoundingBoxXYZ = element.BoundingBox(_3dView)
            If eleBox Is Nothing Then Return Nothing

            ' 10 mm margin on all three axes. This matches the bulk methods, so both branches give
            ' comparable candidate sets.
            Dim MinP As XYZ = eleBox.Min + New XYZ(-10 / 304.8, -10 / 304.8, -10 / 304.8)
            Dim MaxP As XYZ = eleBox.Max + New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8)
            Dim boxOutline = New Outline(MinP, MaxP)
            Dim box As New BoundingBoxIntersectsFilter(boxOutline)

            Dim ids As List(Of ElementId) = New List(Of ElementId)
            ids.Add(element.Id)
            ' The element itself is excluded by id, so it never appears in its own list here.
            Return New FilteredElementCollector(doc).Excluding(ids).WherePasses(box).ToElements

        ElseIf colIntersetElems IsNot Nothing AndAlso colIntersetElems.Count > 0 AndAlso colIntersetElems.Contains(element.Id.IntegerValue) Then

            ' This reads from the shared colIntersetElems, which has the same id-keyed shape as
            ' the colInterElems outputs above. Its lists are returned as stored and are not
            ' filtered again.
            Dim themCollection As Collection = colIntersetElems.Item(CStr(element.Id.IntegerValue))
            ' Callers receive Nothing, not an empty list, when there is no entry or the stored
            ' list is empty, so they must check for Nothing.
            If themCollection Is Nothing OrElse themCollection.Count = 0 Then Return Nothing

            Dim plist As List(Of Element) = New List(Of Element)
            For Each obj As Element In themCollection
                plist.Add(obj)
            Next
            Return plist

        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' 求解某构件是否与某集合碰撞 2022.10.25 add IsTP
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="element"></param>
    ''' <returns></returns>
    Public Shared Function GetAllIntersectElemInBox(ByVal doc As Document, ByVal element As Element, Optional ByVal IsLineDecorate As Boolean = False, Optional ByVal IsAreaDecorate As Boolean = False, Optional ByVal IsTP As Boolean = False) As List(Of Element)

        Dim jg As Judgement = New Judgement
        ' Poles are always queried live, even when no calculation flag is set. All other elements
        ' use the stored results unless a flag is set.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc OrElse jg.IsPole(doc, element) Then
            Dim _3dView As View = doc.GetElement(element.OwnerViewId)
            Dim eleBox As BoundingBoxXYZ = element.BoundingBox(_3dView)
            If eleBox Is Nothing Then Return Nothing
            If jg.IsFoundation(doc, element) Then
                ' For foundations and the XJB case, eleBox is passed to a helper before any margin
                ' is applied, and all later margins start from eleBox.
                ConstructMaxMinBox(doc, element, Nothing, eleBox)
            End If
            If jg.IsXJB(doc, element) Then
                GetBoardMaxBox(doc, element, V3D, eleBox)
            End If

            Dim MinP As XYZ = eleBox.Min + New XYZ(-10 / 304.8, -10 / 304.8, -10 / 304.8)
            Dim MaxP As XYZ = eleBox.Max + New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8)
            ' For this filled-region case, the box comes from the solid shifted by its transform
            ' origin. It gets no side margin and is extended 4000 mm upward so that it reaches
            ' elements above the flat region.
            If jg.IsHJD(doc, element) AndAlso TypeOf element Is FilledRegion Then
                Dim hjdSolid As Solid = BaseGraphy.GetHJDSolid(element)
                If hjdSolid IsNot Nothing Then
                    Dim hjdBox As BoundingBoxXYZ = hjdSolid.GetBoundingBox()
                    MinP = hjdBox.Min + hjdBox.Transform.Origin
                    MaxP = hjdBox.Max + hjdBox.Transform.Origin + New XYZ(0, 0, 4000 / 304.8)

                End If
            End If
            '接头盒
            If jg.IsJKKW(doc, element) Then
                ' Uses the extracted solid's box when there is one, and otherwise the element's
                ' box in its owner view. Both are shifted by the box transform's origin and
                ' widened by 10 mm.
                Dim jkSolid As Solid = CalcGeometry3D.ExtraSolid(element)
                Dim jkBox As BoundingBoxXYZ
                If jkSolid IsNot Nothing Then
                    jkBox = jkSolid.GetBoundingBox()
                Else
                    jkBox = element.BoundingBox(doc.GetElement(element.OwnerViewId))
                End If
                Dim trans As XYZ = jkBox.Transform.Origin
                If jkBox IsNot Nothing Then
                    MinP = jkBox.Min + trans + New XYZ(-10 / 304.8, -10 / 304.8, -10 / 304.8)
                    MaxP = jkBox.Max + trans + New XYZ(10 / 304.8, 10 / 304.8, 10 / 304.8)
                End If
            End If
            ' The checks below each replace MinP and MaxP outright, starting again from eleBox, so
            ' the last one that matches wins. For example, an element that is both a wall and a
            ' girder gets the girder's ±200 mm, which is the same value.
            If jg.IsStair(doc, element) Then
                ' Stairs reach 500 mm (1.6404 ft) in plan but only 10 mm vertically.
                MinP = eleBox.Min + New XYZ(-500 / 304.8, -500 / 304.8, -10 / 304.8)
                MaxP = eleBox.Max + New XYZ(500 / 304.8, 500 / 304.8, 10 / 304.8)

            End If
            '预处理
            If jg.IsGZZMYC(doc, m_app, element) Then
                ' 200 mm is about 0.65617 ft.
                MinP = eleBox.Min + New XYZ(-200 / 304.8, -200 / 304.8, -10 / 304.8)
                MaxP = eleBox.Max + New XYZ(200 / 304.8, 200 / 304.8, 10 / 304.8)
            End If

            If jg.IsWall(doc, element) Then
                MinP = eleBox.Min + New XYZ(-200 / 304.8, -200 / 304.8, -10 / 304.8)
                MaxP = eleBox.Max + New XYZ(200 / 304.8, 200 / 304.8, 10 / 304.8)
            End If
            If jg.IsGirder(doc, element) Then
                MinP = eleBox.Min + New XYZ(-200 / 304.8, -200 / 304.8, -10 / 304.8)
                MaxP = eleBox.Max + New XYZ(200 / 304.8, 200 / 304.8, 10 / 304.8)
            End If

            ' A caller asking for line decoration overrides any margin chosen by element type with
            ' ±500 mm in plan.
            If IsLineDecorate = True Then
                MinP = eleBox.Min + New XYZ(-500 / 304.8, -500 / 304.8, -10 / 304.8)
                MaxP = eleBox.Max + New XYZ(500 / 304.8, 500 / 304.8, 10 / 304.8)
            End If
            If IsAreaDecorate = True Then
                If jg.IsLDM(doc, element) Then
                    ' For the LDM case, the helper's box is used exactly as it is, with no margin
                    ' added.
                    GetLMCMaxBox(doc, element, V3D, eleBox)
                    MinP = eleBox.Min
                    MaxP = eleBox.Max
                Else
                    ' Other area-decoration elements get ±100 mm in plan, 60 mm below and 600 mm
                    ' above.
                    MinP = eleBox.Min + New XYZ(-100 / 304.8, -100 / 304.8, -60 / 304.8)
                    MaxP = eleBox.Max + New XYZ(100 / 304.8, 100 / 304.8, 600 / 304.8)
                End If
            End If
            ' Checked last, so IsTP overrides every earlier choice. It uses ±5 mm in plan, reaches
            ' 600 mm downward and 60 mm upward.
            If IsTP = True Then
                MinP = eleBox.Min + New XYZ(-5 / 304.8, -5 / 304.8, -600 / 304.8)
                MaxP = eleBox.Max + New XYZ(5 / 304.8, 5 / 304.8, 60 / 304.8)
            End If

            Dim boxOutline = New Outline(MinP, MaxP)
            Dim box As New BoundingBoxIntersectsFilter(boxOutline)

            Dim ids As List(Of ElementId) = New List(Of ElementId)
            ids.Add(element.Id)
            ' Besides excluding the element itself, element types are filtered out.
            ' GetAllIntersectElemInBoxByExpend does not apply this filter.
            Return New FilteredElementCollector(doc).Excluding(ids).WhereElementIsNotElementType.WherePasses(box).ToElements

        ElseIf colIntersetElems IsNot Nothing AndAlso colIntersetElems.Count > 0 AndAlso colIntersetElems.Contains(element.Id.IntegerValue) Then


            ' Same stored-results lookup as GetAllIntersectElemInBoxByExpend: the key is the
            ' integer id converted to a string.
            Dim themCollection As Collection = colIntersetElems.Item(CStr(element.Id.IntegerValue))
            If themCollection Is Nothing OrElse themCollection.Count = 0 Then Return Nothing

            Dim plist As List(Of Element) = New List(Of Element)
            For Each obj As Element In themCollection
                plist.Add(obj)
            Next
            Return plist
        Else
            ' Returned when no flag is set and the element is not a pole, and the stored
            ' collection is missing, empty or has no entry for this element.
            Return Nothing
        End If

    End Function

End Class
