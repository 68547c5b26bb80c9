' Finds Revit elements that lie near or touch a given element, each Shared function building one
' spatial query and running it through a FilteredElementCollector. Most variants turn the
' element's bounding box, sometimes grown by 0.5 cm, into an Outline. They narrow the search to
' candidate ids from a class-name or level lookup, filter by class, category and box overlap, and
' exclude the element itself. Other variants test real geometry instead: a blend solid built from
' two graphics blocks, the element's own solid, or intersection with two elements at once. The
' last function checks containment against CustomBox records rather than using a Revit filter, and
' no state is shared between calls.
Imports Autodesk
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib.EntityLib
Imports GraphicsMathLib
Imports CadLib
Partial Public Class Intersect


#Region "获取与元素相交的元素"

    ''' <summary>
    ''' 获取与元素相交的元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="type"></param>
    ''' <param name="category"></param>
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectElementInBoxByLevel(doc As Document, elem As Element, type As Type, category As BuiltInCategory, className As String, level As Element) As List(Of Element)
        ''获取视图
        Dim ownerView = CType(doc.GetElement(elem.OwnerViewId), View)
        ''获取边界
        Dim ContainerBondingBox = elem.get_BoundingBox(ownerView)
        ' A missing box returns Nothing rather than an empty list, so callers must test for
        ' Nothing. For model elements OwnerViewId is invalid, so ownerView is Nothing and
        ' get_BoundingBox(Nothing) gives the model-space box.
        If ContainerBondingBox Is Nothing Then Return Nothing
        ''Bounding的最大最小点
        Dim minPt = ContainerBondingBox.Min
        Dim maxPt = ContainerBondingBox.Max
        ' The raw box, with no margin, becomes the outline. BoundingBoxIntersectsFilter then keeps
        ' any element whose box overlaps it, so this is a coarse box test, not a geometry test.
        Dim boxOutline As Outline = New Revit.DB.Outline(minPt, maxPt)

        Dim boxFilter As Revit.DB.BoundingBoxIntersectsFilter = New Revit.DB.BoundingBoxIntersectsFilter(boxOutline)
        ' Candidates come from the class-name lookup limited to the given level. The level
        ' argument is cast to Level, so passing any other element type fails the cast.
        Dim ids = RevitLib.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, className, CType(level, Autodesk.Revit.DB.Level))
        ' With no candidate ids the function returns Nothing before an id-scoped collector is
        ' built.
        If ids Is Nothing OrElse ids.Count = 0 Then Return Nothing
        ' Scoping the collector to ids means only these candidates are examined; the class,
        ' category and box filters then narrow them further.
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, ids)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {elem.Id}
        ''过滤掉自己
        collector.Excluding(ids1)
        Return collector.OfClass(type).OfCategory(category).WherePasses(boxFilter).ToElements()
    End Function

    ''' <summary>
    ''' 获取与元素相交的元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="type"></param>
    ''' <param name="category"></param>
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectElementExpendInBoxByClassName(doc As Document, elem As Element, type As Type, category As BuiltInCategory, className As String) As List(Of Element)
        ''获取视图
        Dim ownerView = CType(doc.GetElement(elem.OwnerViewId), View)
        ''获取边界
        Dim ContainerBondingBox = elem.get_BoundingBox(ownerView)
        If ContainerBondingBox Is Nothing Then Return Nothing
        ''Bounding的最大最小点
        ''向外延伸0.5cm
        Dim minPt = New XYZ(ContainerBondingBox.Min.X - 0.016404199475065617, ContainerBondingBox.Min.Y - 0.016404199475065617, ContainerBondingBox.Min.Z - 0.016404199475065617)
        Dim maxPt = New XYZ(ContainerBondingBox.Max.X + 0.016404199475065617, ContainerBondingBox.Max.Y + 0.016404199475065617, ContainerBondingBox.Max.Z + 0.016404199475065617)
        Dim boxOutline As Outline = New Revit.DB.Outline(minPt, maxPt)
        Dim boxFilter As Revit.DB.BoundingBoxIntersectsFilter = New Revit.DB.BoundingBoxIntersectsFilter(boxOutline)
        ' Unlike the ByLevel variants, candidates here are all ids found for className in the
        ' whole document, with no level limit.
        Dim Ids As ICollection(Of ElementId) = RevitLib.GetRevitElementClass.GetElementIdByClassName(doc, className)

        If Ids Is Nothing OrElse Ids.Count = 0 Then Return Nothing
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(doc, Ids)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {
            elem.Id
        }
        Collector.Excluding(ids1)

        ' The filter chain matches the level variant: class, then category, then the padded box.
        Return Collector.OfClass(type).OfCategory(category).WherePasses(boxFilter).ToElements()
    End Function


    ''' <summary>
    ''' 获取与元素相交的元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="type"></param>
    ''' <param name="category"></param>
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectElementExpendInBoxByLevel(doc As Document, elem As Element, type As Type, category As BuiltInCategory, className As String, level As Element) As List(Of Element)
        ''获取视图
        Dim ownerView = CType(doc.GetElement(elem.OwnerViewId), View)
        ''获取边界
        Dim ContainerBondingBox = elem.get_BoundingBox(ownerView)
        If ContainerBondingBox Is Nothing Then Return Nothing
        ''Bounding的最大最小点
        ''向外延伸0.5cm
        Dim minPt = New XYZ(ContainerBondingBox.Min.X - 0.016404199475065617, ContainerBondingBox.Min.Y - 0.016404199475065617, ContainerBondingBox.Min.Z - 0.016404199475065617)
        Dim maxPt = New XYZ(ContainerBondingBox.Max.X + 0.016404199475065617, ContainerBondingBox.Max.Y + 0.016404199475065617, ContainerBondingBox.Max.Z + 0.016404199475065617)
        Dim boxOutline As Outline = New Revit.DB.Outline(minPt, maxPt)
        Dim boxFilter As Revit.DB.BoundingBoxIntersectsFilter = New Revit.DB.BoundingBoxIntersectsFilter(boxOutline)
        ' Level-scoped candidates are combined with the padded box, so this is the 0.5 cm version
        ' of GetIntersectElementInBoxByLevel.
        Dim Ids As ICollection(Of ElementId) = RevitLib.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, className, CType(level, Autodesk.Revit.DB.Level))

        If Ids Is Nothing OrElse Ids.Count = 0 Then Return Nothing
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(doc, Ids)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {
            elem.Id
        }
        Collector.Excluding(ids1)

        Return Collector.OfClass(type).OfCategory(category).WherePasses(boxFilter).ToElements()
    End Function

    ''' <summary>
    ''' 获取与扩大元素范围后与元素相交的元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <param name="type"></param>
    ''' <param name="category"></param>
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExtenisibleSolidFilterElement(doc As Document, app As Application, type As Type, category As BuiltInCategory, elem As Element) As List(Of Element)
        '获取顶边曲线
        Dim topCurveArray = CalcGeometry3D.GetTopCurveArray(doc, app, elem, True, Nothing)
        ' elev ends as the highest endpoint Z over all top curves. Seeding it from the first curve
        ' requires the array to hold at least one curve.
        Dim elev As Double = topCurveArray.Item(0).GetEndPoint(0).Z
        For Each edge As Curve In topCurveArray
            If (edge.GetEndPoint(0).Z > elev) Then elev = edge.GetEndPoint(0).Z
            If (edge.GetEndPoint(1).Z > elev) Then elev = edge.GetEndPoint(1).Z
        Next
        '获取底边曲线
        Dim bottomCurveArray = CalcGeometry3D.GetBottomCurveArray(doc, app, elem, True, Nothing)
        ' elev1 ends as the lowest endpoint Z over the bottom curves, mirroring the top scan.
        Dim elev1 As Double = bottomCurveArray.Item(0).GetEndPoint(0).Z
        For Each edge As Curve In bottomCurveArray
            If (edge.GetEndPoint(0).Z < elev1) Then elev1 = edge.GetEndPoint(0).Z
            If (edge.GetEndPoint(1).Z < elev1) Then elev1 = edge.GetEndPoint(1).Z
        Next

        '立面轴测图
        Dim upgraph As CadLib.GraphicsBlock = BaseGraphy.GetUpGraphy(doc, app, elem)
        '注释轴测图
        Dim comGraph As CadLib.GraphicsBlock = Nothing
        ' The annotation graphic is built through the module-level document and application, not
        ' the doc and app parameters. It comes back through the ByRef comGraph.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elem, comGraph)

        ' Both graphics blocks are needed for the two profiles; if either is missing, no solid is
        ' built and Nothing is returned.
        If comGraph Is Nothing OrElse upgraph Is Nothing Then Return Nothing
        ''向外扩一个10扩展的
        Dim vaule As Double = Unit.CovertToYC(10)
        ''注释下平面
        Dim minxy = New XYZ(Unit.CovertToYC(comGraph.DblMbr.XMin) - vaule, Unit.CovertToYC(comGraph.DblMbr.YMin) - vaule, (elev1 - vaule))
        Dim maxxy = New XYZ(Unit.CovertToYC(comGraph.DblMbr.XMax) + vaule, Unit.CovertToYC(comGraph.DblMbr.YMin) - vaule, (elev1 - vaule))
        Dim maxymin = New XYZ(Unit.CovertToYC(comGraph.DblMbr.XMax) + vaule, Unit.CovertToYC(comGraph.DblMbr.YMax) + vaule, (elev1 - vaule))
        Dim minymax = New XYZ(Unit.CovertToYC(comGraph.DblMbr.XMin) - vaule, Unit.CovertToYC(comGraph.DblMbr.YMax) + vaule, (elev1 - vaule))
        Dim line1 As Line = Line.CreateBound(minxy, maxxy)
        Dim line2 As Line = Line.CreateBound(maxxy, maxymin)
        Dim line3 As Line = Line.CreateBound(maxymin, minymax)
        Dim line4 As Line = Line.CreateBound(minymax, minxy)
        ' Each appended line must start where the previous one ended, and line4 returns to minxy
        ' to close the loop.
        Dim baseCurveLoop As CurveLoop = New CurveLoop()
        baseCurveLoop.Append(line1)
        baseCurveLoop.Append(line2)
        baseCurveLoop.Append(line3)
        baseCurveLoop.Append(line4)

        ''正面图
        Dim minxy1 = New XYZ(Unit.CovertToYC(upgraph.DblMbr.XMin) - vaule, Unit.CovertToYC(upgraph.DblMbr.YMin) - vaule, (elev + vaule))
        Dim maxxy1 = New XYZ(Unit.CovertToYC(upgraph.DblMbr.XMax) + vaule, Unit.CovertToYC(upgraph.DblMbr.YMin) - vaule, (elev + vaule))
        Dim maxymin1 = New XYZ(Unit.CovertToYC(upgraph.DblMbr.XMax) + vaule, Unit.CovertToYC(upgraph.DblMbr.YMax) + vaule, (elev + vaule))
        Dim minymax1 = New XYZ(Unit.CovertToYC(upgraph.DblMbr.XMin) - vaule, Unit.CovertToYC(upgraph.DblMbr.YMax) + vaule, (elev + vaule))
        Dim line12 As Line = Line.CreateBound(minxy1, maxxy1)
        Dim line22 As Line = Line.CreateBound(maxxy1, maxymin1)
        Dim line32 As Line = Line.CreateBound(maxymin1, minymax1)
        Dim line42 As Line = Line.CreateBound(minymax1, minxy1)
        Dim topCurveLoop As CurveLoop = New CurveLoop()
        topCurveLoop.Append(line12)
        topCurveLoop.Append(line22)
        topCurveLoop.Append(line32)
        topCurveLoop.Append(line42)

        ' The blend lofts a solid from the elevation block's rectangle at the top to the
        ' annotation block's rectangle at the base. No vertex pairs are passed, so the API chooses
        ' how the corners correspond.
        Dim blendGeometry = GeometryCreationUtilities.CreateBlendGeometry(topCurveLoop, baseCurveLoop, Nothing)

        ''找到碰撞到实体的元素
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(doc)
        ''相交过滤器
        Dim eisf = New ElementIntersectsSolidFilter(blendGeometry)
        ' The solid filter checks actual geometry, not boxes. The element is excluded next because
        ' it lies inside the solid.
        Collector.OfClass(type).OfCategory(category).WherePasses(eisf)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {elem.Id}
        Return Collector.Excluding(ids1).ToElements
    End Function
    ''' <summary>
    ''' 获取与元素相交的元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="category"></param>
    ''' <param name="element"></param> 
    ''' <param name="IList">相交的元素集合</param> 
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLinkRamp(doc As Document, category As BuiltInCategory, element As Element, ByRef IList As IList(Of Element)) As List(Of Element)

        Dim Collector As FilteredElementCollector = New FilteredElementCollector(doc)
        ' The solid is read at Medium detail. If there is none, Nothing is returned and IList is
        ' left untouched.
        Dim elemSolid As Solid = CalcGeometry3D.GetSolid(element, ViewDetailLevel.Medium)
        If elemSolid Is Nothing Then Return Nothing
        Dim eisf As ElementIntersectsSolidFilter = New ElementIntersectsSolidFilter(elemSolid)
        Collector.OfCategory(category).WherePasses(eisf)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {
            element.Id
        }
        ' IList receives, through ByRef, the elements of the category that intersect the solid, on
        ' every return path below.
        IList = Collector.Excluding(ids1).ToElements()
        ' Elements joined to this one, in the same category, are merged in. If there are none,
        ' only the intersecting list is returned.
        Dim Jecurr = GetCurrJoinedElement(doc, element, category)
        If Jecurr Is Nothing OrElse Jecurr.Count = 0 Then
            Return IList
        End If
        If Jecurr Is Nothing OrElse Jecurr.Count = 0 Then
            Return IList
        End If
        ' Intersecting elements are appended after the joined ones with no check for repeats.
        For Each item In IList
            Jecurr.Add(item)
        Next
        Return Jecurr

    End Function

    ''' <summary>
    ''' 获取两大类元素相交的元素集合
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="category"></param>
    ''' <param name="elem1">元素对象1</param>
    ''' <param name="elem2">元素对象2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTwoElementIntersectElement(doc As Document, category As BuiltInCategory, elem1 As Element, elem2 As Element) As List(Of Element)
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(doc)
        ' False means the filter is not inverted, so each filter keeps elements whose geometry
        ' intersects the given element.
        Dim ElementIntersect1 = New ElementIntersectsElementFilter(elem1, False)
        Dim ElementIntersect2 = New ElementIntersectsElementFilter(elem2, False)

        ' The AND keeps only elements touching elem1 and elem2 at the same time. For example, with
        ' beams A, B and C where only B touches both A and C, calling with A and C returns just B.
        Dim logicAndFilter As LogicalAndFilter = New LogicalAndFilter(ElementIntersect1, ElementIntersect2)
        Collector.OfCategory(category).WherePasses(logicAndFilter)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)()
        ids1.Add(elem1.Id)
        ids1.Add(elem2.Id)
        Return Collector.Excluding(ids1).ToElements()
    End Function



#End Region


    ''' <summary>
    ''' 获取相交的桥墩,柱子
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="category"></param>
    ''' <param name="element"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIntersectQFGCTGirder(doc As Document, classtype As Type, category As BuiltInCategory, element As Element) As List(Of Element)
        ''获取视图
        Dim ownerView = CType(doc.GetElement(element.OwnerViewId), View)
        ''获取边界
        Dim ContainerBondingBox = element.get_BoundingBox(ownerView)
        If ContainerBondingBox Is Nothing Then Return Nothing
        ''Bounding的最大最小点

        Dim minPt = ContainerBondingBox.Min
        Dim maxPt = ContainerBondingBox.Max
        Dim boxOutline As Outline = New Revit.DB.Outline(minPt, maxPt)

        Dim boxFilter As Revit.DB.BoundingBoxIntersectsFilter = New Revit.DB.BoundingBoxIntersectsFilter(boxOutline)


        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {
                element.Id
            }
        ''过滤掉自己
        collector.Excluding(ids1)

        ' Candidates here come from the whole document, with no class-name or level pre-selection.
        Dim li = collector.OfClass(classtype).OfCategory(category).WherePasses(boxFilter).ToElements
        Dim liel As New List(Of Element)
        ' No matches returns an empty list, while a missing bounding box above returns Nothing.
        If li Is Nothing OrElse li.Count = 0 Then Return liel
        Dim jumd As New Judgement
        For Each el In li
            ' A box candidate is kept only if Judgement classifies it by IsQFGirder or IsCT.
            ' OrElse skips IsCT once the first test passes.
            If jumd.IsQFGirder(doc, el) OrElse jumd.IsCT(doc, el) Then
                liel.Add(el)
            End If
        Next
        Return liel
    End Function


#Region "获取空间内相交的所有元素"

    ''' <summary>
    ''' 获取选定视图空间内相交的所有元素ID
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="element"></param>
    ''' <param name="level"></param>
    ''' <returns>元素集合</returns>
    ''' <remarks></remarks> 
    Public Shared Function GetAllIntersectElemInBoxByLevel(doc As Document, element As Element, level As Level) As List(Of Element)
        ''获取视图
        Dim ownerView = CType(doc.GetElement(element.OwnerViewId), View)
        ''获取边界
        Dim ContainerBondingBox = element.get_BoundingBox(ownerView)
        If ContainerBondingBox Is Nothing Then Return Nothing
        ''Bounding的最大最小点

        Dim minPt = ContainerBondingBox.Min
        Dim maxPt = ContainerBondingBox.Max
        Dim boxOutline As Outline = New Revit.DB.Outline(minPt, maxPt)

        Dim boxFilter As Revit.DB.BoundingBoxIntersectsFilter = New Revit.DB.BoundingBoxIntersectsFilter(boxOutline)
        ''标高
        Dim levelFilter As ElementLevelFilter = New ElementLevelFilter(level.Id)
        ' The box and level tests must both pass. No class or category filter is applied, so any
        ' kind of element can be returned.
        Dim logicAndFilter As LogicalAndFilter = New LogicalAndFilter(boxFilter, levelFilter)

        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        Dim ids1 As List(Of ElementId) = New List(Of ElementId)() From {
            element.Id
        }
        ''过滤掉自己
        collector.Excluding(ids1)

        Return collector.WherePasses(logicAndFilter).ToElements()

    End Function

#End Region
    ''' <summary>
    ''' 边界框中选择元素
    ''' </summary>
    ''' <param name="doc">文档对象</param>
    ''' <param name="InElem">元素对象</param>
    ''' <param name="elems">按边界获取元素对象集合</param>
    Public Shared Function GetElementIdByBox(doc As Document, InElem As Autodesk.Revit.DB.Element, elems As List(Of Autodesk.Revit.DB.Element)) As List(Of Autodesk.Revit.DB.Element)
        ' All 3D views are gathered to find one by name; if the document has none, Nothing is
        ' returned.
        Dim viewList As List(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.View3D)).ToElements()
        If viewList.Count = 0 Then Return Nothing
        ''拿到3d视图
        Dim view3DElem As Autodesk.Revit.DB.View3D = Nothing

        For Each el As Autodesk.Revit.DB.View3D In viewList
            ' Only the first view with exactly this name is used. If none matches, view3DElem
            ' stays Nothing and get_BoundingBox below gives the model box.
            If el.Name = "VIEW3D_NAME_PLACEHOLDER" Then
                view3DElem = el
                Exit For
            End If
        Next

        Dim liel As New List(Of Autodesk.Revit.DB.Element)
        ' Candidate boxes are built from elems by CreateCustomBoxList, and their ID fields are
        ' turned back into elements at the end.
        Dim lieCust = CreateCustomBoxList(doc, elems)
        Dim bouding = InElem.get_BoundingBox(view3DElem)
        If bouding Is Nothing Then Return Nothing
        ' These variables are named differently from what they hold. maxx and maxy hold InElem's
        ' Min.X and Max.X, minx and miny its Min.Y and Max.Y, and maxz and minz its Min.Z and
        ' Max.Z. Each is rounded to 5 decimals so float noise cannot decide a comparison.
        Dim maxx = Math.Round(bouding.Min.X, 5)
        Dim maxy = Math.Round(bouding.Max.X, 5)
        Dim minx = Math.Round(bouding.Min.Y, 5)
        Dim miny = Math.Round(bouding.Max.Y, 5)
        Dim maxz = Math.Round(bouding.Min.Z, 5)
        Dim minz = Math.Round(bouding.Max.Z, 5)
        ' A CustomBox passes only if it strictly encloses InElem's box on all three axes. For
        ' example, an element spanning X 2..4 passes against a box spanning 1..5 but not 2..5,
        ' since 2 < 2 fails, so shared faces are rejected.
        Dim Filter As IEnumerable(Of CustomBox) = lieCust.Where(Function(a) Math.Round(a.Xmin, 5) < maxx AndAlso Math.Round(a.Xmax, 5) > maxy AndAlso Math.Round(a.Ymin, 5) < minx AndAlso Math.Round(a.Ymax, 5) > miny AndAlso Math.Round(a.Zmin, 5) < maxz AndAlso Math.Round(a.Zmax, 5) > minz)


        For Each el As CustomBox In Filter
            ' The id is rebuilt from the stored value. doc.GetElement returns Nothing for an id no
            ' longer in the document, and that Nothing is added as is.
            liel.Add(doc.GetElement(New Autodesk.Revit.DB.ElementId(el.ID)))
        Next

        Return liel
    End Function

End Class
