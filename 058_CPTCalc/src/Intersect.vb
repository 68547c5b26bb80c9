' Finds elements that touch or overlap a given Revit element. Most lookups build an Outline from
' the element's bounding box, sometimes grown by fixed margins, and run a FilteredElementCollector
' with a BoundingBoxIntersectsFilter that excludes the element itself. Variants narrow the
' candidates by class, built-in category, level, the owning view, or a class-name lookup in
' RevitLib. The solid-based helpers test real geometric overlap, either through a Boolean
' intersection volume or an ElementIntersectsSolidFilter. GetElementByInterserct pre-filters with
' GetElementBoxXYZ and FilterBoxXYZ, which compare axis-aligned extents held in BoxXYZ values. The
' box lookups return Nothing when the element has no bounding box, so callers must check for
' Nothing as well as for an empty list.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.GetRevitElement
Imports DevExpress.XtraEditors
Imports CPTCalc.CalcGeometry3D
Imports Microsoft.VisualBasic.CompilerServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports RevitLib.LineAndSolidCreate
Imports RevitLib.ChangeElemParameter
Imports System.Math
Imports RevitLib
Imports System.Windows

Partial Public Class Intersect


#Region "找交点"

#Region "包围盒找交点"
    ''' <summary>
    ''' 设定包围盒查找交点(从局部边增加0.01m)
    ''' 用于预留套管、穿墙孔、碰撞检查(显示局部碰撞)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="element"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElemInBox(ByVal doc As Document, ByVal element As Element,
                            Optional ByVal IsLineDecorate As Boolean = False, Optional ByVal IsAreaDecorate As Boolean = False, Optional ByVal IsTP As Boolean = False) As List(Of Element)

        ' OwnerViewId is invalid for model elements, so view becomes Nothing and get_BoundingBox
        ' gives the model box; view-specific elements get their box in their owning view.
        Dim view As View = doc.GetElement(element.OwnerViewId)
        Dim bdbox As BoundingBoxXYZ = element.get_BoundingBox(view)
        If bdbox Is Nothing Then
            Return Nothing
        End If
        ' Margins are metres converted to Revit's internal feet (0.01 m / 0.3048 = 0.0328 ft), so
        ' the default box grows 0.01 m on every side.
        Dim pt1 As XYZ = bdbox.Min + New XYZ(-0.03280839895013123, -0.03280839895013123, -0.03280839895013123)
        Dim pt2 As XYZ = bdbox.Max + New XYZ(0.03280839895013123, 0.03280839895013123, 0.03280839895013123)
        '自定义空心构件、灵活风管、软件风管
        If (New Judgement).IsGZZMYC(doc, PubModule.m_app, element) Then
            ' When Judgement.IsGZZMYC is true, the plan margin widens to 0.2 m (0.656 ft) while Z
            ' keeps 0.01 m.
            pt1 = bdbox.Min + New XYZ(-0.6561679790026247, -0.6561679790026247, -0.03280839895013123)
            pt2 = bdbox.Max + New XYZ(0.6561679790026247, 0.6561679790026247, 0.03280839895013123)
        End If
        '标注线增加0.5m
        If IsLineDecorate = True Then
            ' The flag blocks run in order and each one overwrites pt1 and pt2. When several flags
            ' are set, the last true one wins: IsTP beats IsAreaDecorate, which beats
            ' IsLineDecorate, which beats the IsGZZMYC case.
            pt1 = bdbox.Min + New XYZ(-1.6404199475065617, -1.6404199475065617, -0.03280839895013123)
            pt2 = bdbox.Max + New XYZ(1.6404199475065617, 1.6404199475065617, 0.03280839895013123)
        End If
        '标注面积 向上增加0.6m  向下增加0.06m
        If IsAreaDecorate = True Then
            ' Z is asymmetric here: the box reaches 0.06 m below the element and 0.6 m above it,
            ' plus 0.1 m in plan.
            pt1 = bdbox.Min + New XYZ(-0.32808398950131235, -0.32808398950131235, -0.19685039370078738)
            pt2 = bdbox.Max + New XYZ(0.32808398950131235, 0.32808398950131235, 1.9685039370078738)
        End If
        '标注TP 创建的时候平面视图中的工程设备偏移绑定标高0，所以向下查找0.6M
        If IsTP = True Then
            ' Only 0.005 m is added in plan, but the box reaches 0.6 m downward and 0.06 m upward.
            pt1 = bdbox.Min + New XYZ(-0.016404199475065617, -0.016404199475065617, -1.9685039370078738)
            pt2 = bdbox.Max + New XYZ(0.016404199475065617, 0.016404199475065617, 0.19685039370078738)
        End If

        ' Outline expects min then max; margins are always subtracted from Min and added to Max,
        ' so that order holds.
        Dim outline As Outline = New Outline(pt1, pt2)
        Dim filter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(outline)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)
        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(element.Id)
        elemFilter.Excluding(elemIds)
        ' WhereElementIsNotElementType drops type elements, which have no placement; no class or
        ' category filter is applied, so every instance category can match.
        Dim collectors = elemFilter.WhereElementIsNotElementType().WherePasses(filter).ToElements
        Return collectors
    End Function

    ''' <summary>
    ''' 设定包围盒查找交点
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElement(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByVal type As Type, ByVal category As BuiltInCategory) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)
        Dim curOutLine As Outline = Nothing

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        ' A fixed 0.05 m margin (0.164 ft) is added on all six sides.
        Dim minPt As XYZ = New XYZ(boundingBoxXYZ.Min.X - 0.16404199475065617, boundingBoxXYZ.Min.Y - 0.16404199475065617, boundingBoxXYZ.Min.Z - 0.16404199475065617)
        Dim maxPt As XYZ = New XYZ(boundingBoxXYZ.Max.X + 0.16404199475065617, boundingBoxXYZ.Max.Y + 0.16404199475065617, boundingBoxXYZ.Max.Z + 0.16404199475065617)
        curOutLine = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        ' A candidate must match both the .NET class and the built-in category, as well as overlap
        ' the grown box.
        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function

    ''' <summary>
    ''' 设定包围盒查找交点_按类别过滤
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElementByLevel(ByVal doc As Document,
                                                      ByVal elem As Element,
                                                      ByVal levelID As ElementId,
                                                      ByVal type As Type,
                                                      ByVal category As BuiltInCategory) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)
        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        ' The raw box is used without any margin.
        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        ' ElementLevelFilter joined with the box test in a LogicalAndFilter keeps only candidates
        ' whose level is levelID.
        Dim elemLvlFilter As ElementLevelFilter = New ElementLevelFilter(levelID)
        Dim lessOrEqualFilter As LogicalAndFilter
        lessOrEqualFilter = New LogicalAndFilter(boundingBoxIntersectsFilter, elemLvlFilter)
        Dim elemFilter As FilteredElementCollector
        ' An element owned by a view limits the search to elements visible in that view; model
        ' elements fall back to the whole document.
        If curView IsNot Nothing Then
            elemFilter = New FilteredElementCollector(doc, curView.Id)
        Else
            elemFilter = New FilteredElementCollector(doc)
        End If

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(lessOrEqualFilter) _
             .ToElements

        Return collectors
    End Function

    ''' <summary>
    ''' 设定包围盒查找交点_不按类别过滤_按标高过滤
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="levelId">按标高过滤</param>
    ''' <param name="type">按类别过滤</param>
    ''' <param name="category">按构建类别过滤</param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElemByLevel(ByVal doc As Document,
                                                   ByVal elem As Element,
                                                   ByVal levelId As ElementId,
                                                   ByVal type As Type,
                                                   ByVal category As BuiltInCategory) As List(Of Element)
        Dim curView As View = doc.GetElement(elem.OwnerViewId)
        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector
        If curView IsNot Nothing Then
            elemFilter = New FilteredElementCollector(doc, curView.Id)
        Else
            elemFilter = New FilteredElementCollector(doc)
        End If

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        ' The result matches the type-and-category form of GetIntersectElementByLevel. The level
        ' filter is built after Excluding here, but the filters are only evaluated in ToElements,
        ' so this order does not change the outcome.
        Dim elemLvlFilter As ElementLevelFilter = New ElementLevelFilter(levelId)
        Dim lessOrEqualFilter As LogicalAndFilter
        lessOrEqualFilter = New LogicalAndFilter(boundingBoxIntersectsFilter, elemLvlFilter)
        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(lessOrEqualFilter) _
             .ToElements

        Return collectors
    End Function

    ''' <summary>
    ''' This overload passes the raw bounding box to RevitLib.RevitIntersectClass.GetElementIdByBox,
    ''' then narrows those ids by class name through GetElementByClassName. It applies no level
    ''' filter and no self-exclusion of its own.
    ''' </summary>
    Public Shared Function GetIntersectElementByLevel(ByVal doc As Document,
                                                   ByVal elem As Element,
                                                      ByVal classname As String) As List(Of Element)
        Dim curView As View = doc.GetElement(elem.OwnerViewId)
        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If
        '获取包围盒找交点
        Dim elemids = RevitLib.RevitIntersectClass.GetElementIdByBox(doc, boundingBoxXYZ)
        '过滤指定族
        Dim elems = RevitLib.GetRevitElementClass.GetElementByClassName(doc, classname, elemids)
        Return elems
    End Function
#End Region

#Region "创建的实体，判断是否碰撞"
    ''' <summary>
    ''' 获取创建实体，逐一判断是否碰撞
    ''' </summary>
    ''' <param name="elem1"></param>
    ''' <param name="elem2"></param>
    Public Shared Function IsSolidIntersect(ByVal elem1 As Element, ByVal elem2 As Element) As Boolean
        ' ExtraSolid reduces each element to one Solid; if either element yields none, the pair is
        ' reported as not intersecting.
        Dim solid1 As Solid = ExtraSolid(elem1)
        Dim solid2 As Solid = ExtraSolid(elem2)
        If solid1 Is Nothing OrElse solid2 Is Nothing Then
            Return False
        End If
        Try
            ' Overlap is judged by volume, so two solids that only share a face give a zero-volume
            ' result and return False.
            Dim newSolid As Solid = GetIntersectSolidNotTry(solid1, solid2)
            If Not newSolid Is Nothing Then
                If newSolid.Volume > 0.0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
        ' An exception inside the Try skips every Return and reaches this line, so this overload
        ' reports an intersection when the Boolean operation throws. The Solid overload returns
        ' False in that case.
        Return True
    End Function

    ''' <summary>
    ''' Overload for callers that already hold solids; it uses the same volume test.
    ''' </summary>
    Public Shared Function IsSolidIntersect(ByVal solid1 As Solid, ByVal solid2 As Solid) As Boolean
        If solid1 Is Nothing OrElse solid2 Is Nothing Then
            Return False
        End If
        Try
            Dim newSolid As Solid = GetIntersectSolidNotTry(solid1, solid2)
            If Not newSolid Is Nothing Then
                If newSolid.Volume > 0.0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "不扩大包围盒"

    ''' <summary>
    ''' 设定包围盒查找交点
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElementWithoutExpend(ByVal doc As Document, ByVal elem As Element, ByVal type As Type, ByVal category As BuiltInCategory) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        ' Only elements whose boxes overlap the exact, ungrown box of elem are returned.
        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function

    ''' <summary>
    ''' Overload filtering by category only, so any element class in that category qualifies.
    ''' </summary>
    Public Shared Function GetIntersectElementWithoutExpend(ByVal doc As Document, ByVal elem As Element, ByVal category As BuiltInCategory) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        Dim collectors = elemFilter.OfCategory(category) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function

    ''' <summary>
    ''' Overload filtering by class only, so elements of any category with that .NET type qualify.
    ''' </summary>
    Public Shared Function GetIntersectElementWithoutExpend(ByVal doc As Document, ByVal elem As Element, ByVal type As Type) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        Dim collectors = elemFilter.OfClass(type) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function
#End Region

#Region "扩大包围盒"

    ''' <summary>
    ''' 设定包围盒查找交点(从局部边增加0.005m)
    ''' 用于标注
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElementByExpend(ByVal doc As Document, ByVal elem As Element, ByVal type As Type, ByVal category As BuiltInCategory) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        ' 0.016404 ft is 0.005 m, a thin margin on every side.
        Dim minPt As XYZ = New XYZ(boundingBoxXYZ.Min.X - 0.016404199475065617, boundingBoxXYZ.Min.Y - 0.016404199475065617, boundingBoxXYZ.Min.Z - 0.016404199475065617)
        Dim maxPt As XYZ = New XYZ(boundingBoxXYZ.Max.X + 0.016404199475065617, boundingBoxXYZ.Max.Y + 0.016404199475065617, boundingBoxXYZ.Max.Z + 0.016404199475065617)
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)
        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc)

        ''过滤自己
        Dim elemIds = New List(Of ElementId)
        elemIds.Add(elem.Id)
        elemFilter.Excluding(elemIds)

        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function
#End Region

    ''' <summary>
    ''' 找连接的Element
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCurrJoinedElement(ByVal doc As Document, ByVal curElem As Element, blc As BuiltInCategory) As List(Of Element)
        ' Only elements joined through JoinGeometryUtils are returned, not ones that merely
        ' overlap; a Nothing result yields an empty list.
        Dim collectors = JoinGeometryUtils.GetJoinedElements(doc, curElem)
        Dim joinElem As New List(Of Element)
        If Not collectors Is Nothing Then
            For Each elemid In collectors
                ' Built-in category ids equal the integer value of their BuiltInCategory member,
                ' so, for example, OST_Walls matches a wall's category id.
                If (doc.GetElement(elemid).Category.Id.IntegerValue = blc) Then
                    joinElem.Add(doc.GetElement(elemid))
                End If
            Next
        End If
        Return joinElem
    End Function

    ''' <summary>
    ''' 通过实体来查找交点
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="classtype"></param>
    ''' <param name="category"></param>
    ''' <param name="solid"></param>
    ''' <param name="IList"></param>
    ''' <returns></returns>
    Public Shared Function GetElementByInterserct(ByVal doc As Document,
                                                  ByVal classtype As Type, ByVal category As BuiltInCategory,
                                                  ByVal solid As Solid, ByRef IList As IList(Of Element),
                                                  Optional ByVal elemIds As ICollection(Of ElementId) = Nothing) As Boolean
        Dim collector As FilteredElementCollector
        ' Without elemIds the whole document is searched. An empty set returns False with an empty
        ' list early, because Revit rejects a FilteredElementCollector built on an empty id
        ' collection.
        If elemIds Is Nothing Then
            collector = New FilteredElementCollector(doc)
        Else
            If elemIds.Count().Equals(0) Then
                IList = New List(Of Element)
                Return False
            Else
                collector = New FilteredElementCollector(doc, elemIds)
            End If
        End If

        ' A Nothing classtype means category-only filtering.
        If classtype Is Nothing Then
            collector.OfCategory(category)
        Else
            collector.OfClass(classtype).OfCategory(category)
        End If

        Dim eid As New List(Of ElementId)
        ' The solid's GraphicsStyleId is placed in the exclusion list before collecting.
        eid.Add(solid.GraphicsStyleId)
        IList = collector.Excluding(eid).ToElements

        ' Each candidate's axis-aligned box is compared with the solid's box in model coordinates;
        ' no exact solid test follows, so the results are box overlaps only.
        Dim allBoxXYZ As List(Of BoxXYZ) = GetElementBoxXYZ(doc, IList)
        Dim boxXYZ As Object = FilterBoxXYZ(solid, allBoxXYZ)
        ' Clearing IList here is harmless, because the query in boxXYZ reads the separate
        ' allBoxXYZ list and is only evaluated when the loop enumerates it.
        IList.Clear()
        For Each boxItem As BoxXYZ In boxXYZ
            IList.Add(boxItem.elem)
        Next

        ' Returns True exactly when at least one box overlaps; IList is passed back ByRef either
        ' way.
        If IList.Count().Equals(0) Then
            Return False
        End If

        Return True
    End Function

    '遍历元素，获取元素的bounding boxs
    Public Shared Function GetElementBoxXYZ(ByVal doc As Document, ByVal elems As IList(Of Element)) As List(Of BoxXYZ)
        Dim eleBoxS As New List(Of BoxXYZ)
        ' BoxXYZ is a Structure, so Add stores a copy, and reusing eleBoxT across iterations
        ' leaves earlier entries unchanged.
        Dim eleBoxT As New BoxXYZ
        For Each e As Element In elems
            ' Each element is expected to have a bounding box, read in its owning view or, for
            ' model elements, in the model.
            Dim bbox = e.get_BoundingBox(doc.GetElement(e.OwnerViewId))
            Dim bmin = bbox.Min
            Dim bmax = bbox.Max
            eleBoxT.elem = e
            eleBoxT.minX = bmin.X
            eleBoxT.minY = bmin.Y
            eleBoxT.minZ = bmin.Z
            eleBoxT.maxX = bmax.X
            eleBoxT.maxY = bmax.Y
            eleBoxT.maxZ = bmax.Z
            eleBoxS.Add(eleBoxT)
        Next
        Return eleBoxS
    End Function

    '找到相交的boundingbox
    Private Shared Function FilterBoxXYZ(ByVal solid As Solid, ByVal listBoxXYZ As List(Of BoxXYZ))
        ' Solid.GetBoundingBox gives Min and Max in the box's own coordinates plus a Transform, so
        ' all eight corners are mapped to model space and their extremes are taken. Example: a box
        ' from 0 to 2 in X and 0 to 1 in Y, rotated 90° about Z, yields model X from -1 to 0 and
        ' model Y from 0 to 2.
        Dim sbox As BoundingBoxXYZ = solid.GetBoundingBox()
        ' Each bound starts at the opposite extreme, so the first transformed corner sets all six
        ' values.
        Dim sminx As Double = Double.MaxValue
        Dim sminy As Double = Double.MaxValue
        Dim sminz As Double = Double.MaxValue
        Dim smaxx As Double = Double.MinValue
        Dim smaxy As Double = Double.MinValue
        Dim smaxz As Double = Double.MinValue
        For Each cx As Double In {sbox.Min.X, sbox.Max.X}
            For Each cy As Double In {sbox.Min.Y, sbox.Max.Y}
                For Each cz As Double In {sbox.Min.Z, sbox.Max.Z}
                    Dim p As XYZ = sbox.Transform.OfPoint(New XYZ(cx, cy, cz))
                    sminx = Min(sminx, p.X)
                    sminy = Min(sminy, p.Y)
                    sminz = Min(sminz, p.Z)
                    smaxx = Max(smaxx, p.X)
                    smaxy = Max(smaxy, p.Y)
                    smaxz = Max(smaxz, p.Z)
                Next
            Next
        Next

        '第一步使用linq过滤box
        Dim eleBoxS = listBoxXYZ.Where(Function(x)
                                           ' The comparisons are strict on all three axes, so
                                           ' boxes that only meet at a face fail. For example, a
                                           ' candidate with maxX = 5 against a solid with minX = 5
                                           ' is rejected.
                                           Return (x.maxX > sminx AndAlso
                                                   x.maxY > sminy AndAlso
                                                   x.maxZ > sminz AndAlso
                                                   x.minX < smaxx AndAlso
                                                   x.minY < smaxy AndAlso
                                                   x.minZ < smaxz)
                                       End Function).Select(Function(y) y)
        ' This is a deferred IEnumerable(Of BoxXYZ); the function declares no return type, so
        ' callers receive it as Object.
        Return eleBoxS
    End Function

#End Region

#Region "创建辅助的提供碰撞 20171114修改"

    ''' <summary>
    ''' 收集设备碰撞点周边有相交的东西
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <param name="category"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetIntersectElementBySolid(ByVal doc As Document, ByVal elem As Element, ByVal type As Type, ByVal category As BuiltInCategory) As List(Of Element)

        Dim items As List(Of Element) = Nothing

        ' Geometry is read at Fine detail; when no solid array comes back, Nothing is returned.
        Dim eleSolid() As Solid = GetSolids(elem, False, ViewDetailLevel.Fine)
        If eleSolid Is Nothing Then
            Return items
        End If

        ' Only the first solid takes part, so geometry of elem held in other solids is not tested.
        Dim solid = eleSolid(0)

        '碰撞过滤
        Dim solidFilter As ElementIntersectsSolidFilter = New ElementIntersectsSolidFilter(solid)
        ' ElementIntersectsSolidFilter tests actual geometry rather than boxes. elem itself is not
        ' excluded and can appear in the result if it matches the type and category.
        items = New FilteredElementCollector(doc).OfClass(type).OfCategory(category).WherePasses(solidFilter).ToElements
        Return items

    End Function

    Public Shared Function GetIntersectElementInBoxByClassName(ByVal doc As Document, ByVal elem As Element, ByVal type As Type, ByVal category As BuiltInCategory, ByVal className As String) As List(Of Element)

        Dim curView As View = doc.GetElement(elem.OwnerViewId)

        Dim boundingBoxXYZ As BoundingBoxXYZ = elem.get_BoundingBox(curView)
        If boundingBoxXYZ Is Nothing Then
            Return Nothing
        End If

        Dim minPt As XYZ = boundingBoxXYZ.Min
        Dim maxPt As XYZ = boundingBoxXYZ.Max
        Dim curOutLine As Outline = New Outline(minPt, maxPt)

        Dim boundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(curOutLine)

        '过滤指定的族
        Dim elemIds As ICollection(Of ElementId) = Nothing
        ' The candidates are first narrowed to the ids returned by GetElementIdByClassName. No
        ' match returns Nothing, which also keeps the collector from being built on an empty id
        ' set.
        elemIds = RevitLib.GetRevitElementClass.GetElementIdByClassName(doc, className)
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then
            Return Nothing
        End If

        Dim elemFilter As FilteredElementCollector = New FilteredElementCollector(doc, elemIds)

        ''过滤自己
        Dim elemIds2 = New List(Of ElementId)
        elemIds2.Add(elem.Id)
        elemFilter.Excluding(elemIds2)

        Dim collectors = elemFilter.OfClass(type).OfCategory(category) _
             .WherePasses(boundingBoxIntersectsFilter) _
             .ToElements

        Return collectors
    End Function
#End Region

    ''' <summary>
    ''' Holds an element together with its bounding-box extents; GetElementBoxXYZ fills these values
    ''' and FilterBoxXYZ compares them axis by axis.
    ''' </summary>
    Public Structure BoxXYZ
        Public elem As Element
        Public minX As Double
        Public minY As Double
        Public minZ As Double
        Public maxX As Double
        Public maxY As Double
        Public maxZ As Double
    End Structure

End Class
