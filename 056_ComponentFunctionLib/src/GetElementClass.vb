' Queries the Revit document held in PubModule.doc for building elements, sorted either by the
' numeric ElementType codes or by Chinese category labels. GetElementIdList and getEleList are the
' core lookups. Their level-filtered and box-filtered variants repeat the same class and category
' choices, then add an ElementLevelFilter or pass the candidates to RevitIntersectClass. The
' dictionary builders call these lookups once per code or label and bucket the ids by the integer
' value of each element's type id. GetXMLDatas reads a group-to-label map from an XML file beside
' the assembly, and GetListNameDicAndElemIDByLevel feeds those labels back into the lookups.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Linq


''' <summary>
''' All members are Shared, so callers use the class without creating an instance, and apart from
''' the two public label lists every call re-runs its collectors against the current document.
''' </summary>
Public Class GetElementClass
    ''' <summary>
    ''' The integer values are the dictionary keys returned by the GetAll... methods and the Select
    ''' Case values in GetElementIdList and GetElementIdListByLevel; the loops in GetAllElementIdDic
    ''' and its siblings run 0 To 11, so a member added after 楼板边 is only picked up if those bounds
    ''' are raised too.
    ''' </summary>
    Public Enum ElementType
        '开发目的是为碰撞检查做准备，随着项目的进展，这个类的使用会越来越多
        柱 = 0
        梁 = 1
        墙 = 2
        筏板 = 3
        楼板 = 4
        独立基础 = 5
        基础梁 = 6
        条形基础 = 7
        门 = 8
        窗 = 9
        洞 = 10
        楼板边 = 11
    End Enum
    ''' <summary>
    ''' Labels walked by GetListNameDic and GetListNameDicAndElemID; each has a matching Case in
    ''' getEleList, and a label added here without a Case gives an empty id list and so an empty
    ''' inner dictionary rather than an error.
    ''' </summary>
    Public Shared TJEleNames As List(Of String) = New List(Of String) From {"墙", "天花板", "屋顶", "常规模型", "楼板", "柱", "栏杆扶手", "结构柱", "结构框架", "楼梯", "门", "窗", "结构基础", "楼板边"}
    ''' <summary>
    ''' Labels that GetListNameDicAndElemIDByLevel resolves through getEleListByLevel per level
    ''' instead of matching Category.Name against the level-filtered elements; both have Cases
    ''' there, and 结构框架 thereby also picks up the beams found by GetBeamByLevel.
    ''' </summary>
    Public Shared NeedHandleNames As List(Of String) = New List(Of String) From {"结构框架", "洞口"}
    ''' <summary>
    ''' Calls GetElementIdList for codes 0 through 11 and keeps only the codes whose list is not
    ''' empty, so callers must use TryGetValue or ContainsKey rather than indexing. For a model
    ''' holding only walls and doors the result has keys 2 and 8.
    ''' </summary>
    Public Shared Function GetAllElementIdDic() As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.ElementId))
        Dim reslut As IDictionary(Of Integer, IList(Of ElementId)) = New Dictionary(Of Integer, IList(Of ElementId))()
        For index = 0 To 11
            Dim newlist = GetElementIdList(index)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Same walk as GetAllElementIdDic, but each list holds Element objects resolved by
    ''' GetElementList; empty kinds are again left out.
    ''' </summary>
    Public Shared Function GetAllElementDic() As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.Element))
        Dim reslut As IDictionary(Of Integer, IList(Of Element)) = New Dictionary(Of Integer, IList(Of Element))()
        For index = 0 To 11
            Dim newlist = GetElementList(index)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Box-limited form of GetAllElementIdDic: each code's ids are narrowed by
    ''' GetElementIdListByBox with the same pbox, and a code left with nothing after narrowing gets
    ''' no key.
    ''' </summary>
    Public Shared Function GetAllElementIdDicByBox(pbox As BoundingBoxXYZ) As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.ElementId))
        Dim reslut As IDictionary(Of Integer, IList(Of ElementId)) = New Dictionary(Of Integer, IList(Of ElementId))()
        For index = 0 To 11
            Dim newlist = GetElementIdListByBox(index, pbox)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Box-limited Element form; each code goes through GetElementListByBox, which hands the full
    ''' id list for that code to RevitIntersectClass.GetElementByBox.
    ''' </summary>
    Public Shared Function GetAllElementDicByBox(pbox As BoundingBoxXYZ) As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.Element))
        Dim reslut As IDictionary(Of Integer, IList(Of Element)) = New Dictionary(Of Integer, IList(Of Element))()
        For index = 0 To 11
            Dim newlist = GetElementListByBox(index, pbox)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Builds the map only for the codes in pElementTypes, in their order. A code outside 0 through
    ''' 11 gets an empty list and is skipped. A code listed twice whose list is not empty makes
    ''' Dictionary.Add throw ArgumentException on the second pass.
    ''' </summary>
    Public Shared Function GetAllElementIdDicByElementTypes(pElementTypes As List(Of Integer)) As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.ElementId))
        Dim reslut As IDictionary(Of Integer, IList(Of ElementId)) = New Dictionary(Of Integer, IList(Of ElementId))()
        For Each index In pElementTypes
            Dim newlist = GetElementIdList(index)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Element counterpart of GetAllElementIdDicByElementTypes, with the same handling of unknown
    ''' and repeated codes.
    ''' </summary>
    Public Shared Function GetAllElementDicByElementTypes(pElementTypes As List(Of Integer)) As IDictionary(Of Integer, IList(Of Autodesk.Revit.DB.Element))
        Dim reslut As IDictionary(Of Integer, IList(Of Element)) = New Dictionary(Of Integer, IList(Of Element))()
        For Each index In pElementTypes
            Dim newlist = GetElementList(index)
            If newlist.Count > 0 Then
                reslut.Add(index, newlist)
            End If
        Next
        Return reslut
    End Function
    ''' <summary>
    ''' Resolves each id from GetElementIdList through PubModule.doc.GetElement, keeping the
    ''' collector's order, one entry per id.
    ''' </summary>
    Public Shared Function GetElementList(pElementType As Integer) As IList(Of Autodesk.Revit.DB.Element)
        Dim newlist = GetElementIdList(pElementType)
        Return newlist.Select(Function(x) PubModule.doc.GetElement(x)).ToList()
    End Function

    ''' <summary>
    ''' Maps an ElementType code to FilteredElementCollectors that pair a class filter with a
    ''' category filter. For example, floors in the foundation category (筏板) and family instances in
    ''' that same category (独立基础) come back as separate sets. New collectors are built on each call,
    ''' so the result reflects the document at that moment. An unknown code returns an empty list
    ''' rather than throwing.
    ''' </summary>
    Public Shared Function GetElementIdList(pElementType As Integer) As IList(Of Autodesk.Revit.DB.ElementId)
        Dim reslut As List(Of ElementId) = New List(Of ElementId)()
        Select Case pElementType
            Case ElementType.柱
                ' 柱 joins two collectors, structural columns first and then the other column
                ' category, so callers get both kinds under one code.
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns)
                reslut.AddRange(collector1.ToElementIds())
                Dim collector2 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns)
                reslut.AddRange(collector2.ToElementIds())
                Return reslut
            Case ElementType.梁
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.墙
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.筏板
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.楼板
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.独立基础
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.基础梁
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.条形基础
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(WallFoundation)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.门
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Doors)
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case ElementType.窗
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Windows)
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case ElementType.洞
                ' The opening code gathers Opening elements from four categories given as raw
                ' numeric BuiltInCategory values, appended in the order written.
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000999, BuiltInCategory))
                reslut.AddRange(collector1.ToElementIds())
                Dim collector2 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000997, BuiltInCategory))
                reslut.AddRange(collector2.ToElementIds())
                Dim collector3 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000898, BuiltInCategory))
                reslut.AddRange(collector3.ToElementIds())
                Dim collector4 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000996, BuiltInCategory))
                reslut.AddRange(collector4.ToElementIds())
                Return reslut
            Case ElementType.楼板边
                ' Slab edges are HostedSweep elements, filtered by a numeric BuiltInCategory value
                ' rather than a named member.
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.HostedSweep)).OfCategory(CType(-2001392, BuiltInCategory))
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case Else
                Return reslut
        End Select
        Return reslut
    End Function
    ''' <summary>
    ''' Passes the whole id list for the code, together with the document and box, to
    ''' RevitIntersectClass.GetElementByBox and returns its result unchanged.
    ''' </summary>
    Public Shared Function GetElementListByBox(pElementType As Integer, pbox As BoundingBoxXYZ) As IList(Of Autodesk.Revit.DB.Element)
        Return RevitIntersectClass.GetElementByBox(PubModule.doc, pbox, GetElementIdList(pElementType))
    End Function
    ''' <summary>
    ''' Id form of GetElementListByBox; the candidate set is exactly what GetElementIdList returns
    ''' for that code.
    ''' </summary>
    Public Shared Function GetElementIdListByBox(pElementType As Integer, pbox As BoundingBoxXYZ) As IList(Of Autodesk.Revit.DB.ElementId)
        Return RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, GetElementIdList(pElementType))
    End Function
    ''' <summary>
    ''' Resolves the level-filtered ids to Element objects in order via PubModule.doc.GetElement.
    ''' </summary>
    Public Shared Function GetElementListByLevel(pElementType As Integer, plevelId As ElementId) As IList(Of Autodesk.Revit.DB.Element)
        Dim newlist = GetElementIdListByLevel(pElementType, plevelId)
        Return newlist.Select(Function(x) PubModule.doc.GetElement(x)).ToList()
    End Function

    ''' <summary>
    ''' Level-filtered counterpart of GetElementIdList. Every branch uses the same class and
    ''' category pair as there and adds the one shared ElementLevelFilter on plevelId. The beam
    ''' codes also append GetBeamByLevel's results, so beams tied to the level through a host or a
    ''' parameter rather than through LevelId are included. Unknown codes return an empty list.
    ''' </summary>
    Public Shared Function GetElementIdListByLevel(pElementType As Integer, plevelId As Autodesk.Revit.DB.ElementId) As IList(Of Autodesk.Revit.DB.ElementId)
        Dim leveFilter As ElementLevelFilter = New ElementLevelFilter(plevelId)
        Dim reslut As List(Of ElementId) = New List(Of ElementId)()
        Select Case pElementType
            Case ElementType.柱
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns)
                ' WherePasses applies the filter to this collector itself, so calling it without
                ' reassigning still narrows what ToElementIds returns.
                collector1.WherePasses(leveFilter)
                reslut.AddRange(collector1.ToElementIds())
                Dim collector2 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns)
                collector2.WherePasses(leveFilter)
                reslut.AddRange(collector2.ToElementIds())
                Return reslut
            Case ElementType.梁
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                ' The first collector keeps beams whose LevelId equals plevelId, while
                ' GetBeamByLevel only looks at beams whose LevelId integer is -1, so the two sets
                ' cannot overlap unless plevelId itself has integer value -1. Example: beam A with
                ' LevelId L1, and beam B with LevelId -1 whose Host id equals L1, both come back
                ' for L1.
                reslut.AddRange(GetBeamByLevel(New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming), plevelId).Select(Function(x) x.Id).ToList())
                Return reslut
            Case ElementType.墙
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
                collector.WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.筏板
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
                collector.WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.楼板
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
                collector.WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.独立基础
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFoundation).WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.基础梁
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                reslut.AddRange(GetBeamByLevel(New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming), plevelId).Select(Function(x) x.Id).ToList())
                Return reslut
            Case ElementType.条形基础
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(WallFoundation)).OfCategory(BuiltInCategory.OST_StructuralFoundation).WherePasses(leveFilter)
                reslut.AddRange(collector.ToElementIds())
                Return reslut
            Case ElementType.门
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Doors).WherePasses(leveFilter)
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case ElementType.窗
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Windows).WherePasses(leveFilter)
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case ElementType.洞
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000999, BuiltInCategory))
                collector1.WherePasses(leveFilter)
                reslut.AddRange(collector1.ToElementIds())
                Dim collector2 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000997, BuiltInCategory))
                collector2.WherePasses(leveFilter)
                reslut.AddRange(collector2.ToElementIds())
                Dim collector3 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000898, BuiltInCategory))
                collector3.WherePasses(leveFilter)
                reslut.AddRange(collector3.ToElementIds())
                Dim collector4 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Opening)).OfCategory(CType(-2000996, BuiltInCategory))
                collector4.WherePasses(leveFilter)
                reslut.AddRange(collector4.ToElementIds())
                Return reslut
            Case ElementType.楼板边
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.HostedSweep)).OfCategory(CType(-2001392, BuiltInCategory)).WherePasses(leveFilter)
                reslut.AddRange(collector1.ToElementIds())
                Return reslut
            Case Else
                Return reslut
        End Select
        Return reslut
    End Function

    ''' <summary>
    ''' Takes framing elements in Collector1 whose LevelId integer is -1 and links them to plevelId
    ''' another way. Hosted ones match when the host's id equals plevelId. Unhosted ones match when
    ''' a numeric BuiltInParameter reads as an element id equal to plevelId. Hosted matches are
    ''' added before unhosted ones.
    ''' </summary>
    Private Shared Function GetBeamByLevel(Collector1 As FilteredElementCollector, plevelId As Autodesk.Revit.DB.ElementId) As List(Of Autodesk.Revit.DB.Element)
        Dim beams As List(Of Autodesk.Revit.DB.Element) = New List(Of Autodesk.Revit.DB.Element)()
        ' The CType to FamilyInstance depends on the caller having applied
        ' OfClass(FamilyInstance); ids are compared by IntegerValue, so matching goes by number
        ' rather than by ElementId object identity.
        beams.AddRange(Collector1.ToElements().Where(Function(x) x.LevelId.IntegerValue = -1).Where(Function(x) CType(x, FamilyInstance).Host IsNot Nothing).Where(Function(x) CType(x, FamilyInstance).Host.Id.IntegerValue = plevelId.IntegerValue).ToList())
        ' An unhosted beam is kept only when the id read from this parameter has the same integer
        ' value as plevelId.
        beams.AddRange(Collector1.ToElements().Where(Function(x) x.LevelId.IntegerValue = -1).Where(Function(x) CType(x, FamilyInstance).Host Is Nothing).Where(Function(x) x.Parameter(CType(-1001383, BuiltInParameter)).AsElementId().IntegerValue = plevelId.IntegerValue).ToList())
        Return beams
    End Function
    ''' <summary>
    ''' For each label in TJEleNames, collects ids with getEleList, groups them by the integer of
    ''' each element's type id, and stores that type id with the type element's Name. Example: walls
    ''' w1 and w2 of type 100 and w3 of type 200 give 墙 → {100: name of type 100, 200: name of type
    ''' 200}. A label with no elements still gets a key holding an empty inner dictionary.
    ''' </summary>
    Public Shared Function GetListNameDic() As Dictionary(Of String, Dictionary(Of Integer, String))
        Dim TypeNameDic As New Dictionary(Of String, Dictionary(Of Integer, String))
        For Each name In TJEleNames
            Dim elementids As New List(Of ElementId)
            elementids = getEleList(name)
            Dim TypeNameDic1 As New Dictionary(Of Integer, String)
            For Each group In elementids.GroupBy(Function(x) PubModule.doc.GetElement(x).GetTypeId.IntegerValue)
                If TypeNameDic1.Keys.Contains(group.Key) = False Then
                    ' The name comes from a second GetElement on an ElementId rebuilt from the
                    ' group key, so it is the type's name, not an instance's.
                    TypeNameDic1.Add(group.Key, PubModule.doc.GetElement(New ElementId(group.Key)).Name)
                End If
            Next
            TypeNameDic.Add(name, TypeNameDic1)
        Next
        Return TypeNameDic
    End Function
    ''' <summary>
    ''' Same walk as GetListNameDic, but it keeps the grouped instance ids instead of the type name,
    ''' giving label → type id integer → ids of the instances of that type, in collector order
    ''' within each group.
    ''' </summary>
    Public Shared Function GetListNameDicAndElemID() As Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        Dim TypeNameDic As New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        For Each name In TJEleNames
            Dim elementids As New List(Of ElementId)
            elementids = getEleList(name)
            Dim TypeNameDic1 As New Dictionary(Of Integer, List(Of ElementId))
            For Each group In elementids.GroupBy(Function(x) PubModule.doc.GetElement(x).GetTypeId.IntegerValue)
                If TypeNameDic1.Keys.Contains(group.Key) = False Then
                    TypeNameDic1.Add(group.Key, group.ToList)
                Else
                    TypeNameDic1(group.Key).AddRange(group.ToList)
                End If
            Next
            TypeNameDic.Add(name, TypeNameDic1)
        Next
        Return TypeNameDic
    End Function

    ''' <summary>
    ''' Works from caller-supplied labels instead of the fixed lists. It gathers every non-type
    ''' element id once, keeps for each label those whose Category.Name equals it exactly, and
    ''' groups them by type id integer. The outer keys of NamesDic only drive iteration and the
    ''' result is keyed by label alone, so a label appearing twice, within one list or across lists,
    ''' makes TypeNameDic.Add throw ArgumentException.
    ''' </summary>
    Public Shared Function GetAZListNameDicAndElemID(NamesDic As Dictionary(Of String, List(Of String))) As Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        Dim TypeNameDic As New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        ' Collected once outside the loops so every label filters the same snapshot instead of
        ' re-querying the document; the cost is one GetElement per id per label.
        Dim Allelements = New FilteredElementCollector(PubModule.doc).WhereElementIsNotElementType().ToElementIds().ToList()
        For Each NameList In NamesDic
            For Each name In NameList.Value
                Dim elementids As New List(Of ElementId)
                ' The match compares the category's display name string, so labels must be spelled
                ' as the document's categories report them; elements without a category or without
                ' a resolvable element never match.
                elementids.AddRange(Allelements.Where(Function(x)
                                                          Dim e1 = PubModule.doc.GetElement(x)
                                                          If e1 IsNot Nothing AndAlso e1.Category IsNot Nothing AndAlso e1.Category.Name = name Then
                                                              Return True
                                                          Else
                                                              Return False
                                                          End If
                                                      End Function))
                Dim TypeNameDic1 As New Dictionary(Of Integer, List(Of ElementId))
                For Each group In elementids.GroupBy(Function(x) PubModule.doc.GetElement(x).GetTypeId.IntegerValue)
                    If TypeNameDic1.Keys.Contains(group.Key) = False Then
                        TypeNameDic1.Add(group.Key, group.ToList)
                    Else
                        TypeNameDic1(group.Key).AddRange(group.ToList)
                    End If
                Next
                TypeNameDic.Add(name, TypeNameDic1)
            Next
        Next
        Return TypeNameDic
    End Function


    ''' <summary>
    ''' Resolves a Chinese label to ids. Several labels delegate to GetElementIdList and the rest
    ''' run their own class and category pair; unmatched labels return an empty list. 柱 here queries
    ''' only the non-structural column category and 结构柱 only structural columns, unlike
    ''' ElementType.柱, which merges both.
    ''' </summary>
    Public Shared Function getEleList(ByVal pstr As String) As List(Of ElementId)
        Dim ids As List(Of ElementId) = New List(Of ElementId)()
        Select Case pstr
            Case "柱"
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns)
                ids.AddRange(collector1.ToElementIds())
            Case "墙"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.墙))
            Case "结构框架"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.梁))
            Case "楼板"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.楼板))
            Case "天花板"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Ceiling)).OfCategory(BuiltInCategory.OST_Ceilings).ToElementIds())
            Case "屋顶"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FootPrintRoof)).OfCategory(BuiltInCategory.OST_Roofs).ToElementIds())
            Case "常规模型"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericModel).ToElementIds())
            Case "栏杆扶手"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Railing)).OfCategory(BuiltInCategory.OST_StairsRailing).ToElementIds())
            Case "结构柱"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElementIds())
            Case "楼梯"
                ids.AddRange(New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Stairs)).OfCategory(BuiltInCategory.OST_Stairs).ToElementIds())
            Case "门"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.门))
            Case "窗"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.窗))
            ' 结构基础 concatenates strip, isolated and raft foundations in that order; the three
            ' queries use different classes, so no id appears twice.
            Case "结构基础"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.条形基础))
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.独立基础))
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.筏板))
            Case "楼板边"
                ids.AddRange(GetElementIdList(GetElementClass.ElementType.楼板边))
        End Select
        Return ids
    End Function

    ''' <summary>
    ''' Box-limited version of getEleList, with the same labels and the same empty result for
    ''' unknown labels. Labels that have an ElementType code delegate to GetElementIdListByBox. The
    ''' others hand their own collector's ids to RevitIntersectClass.GetElementIdByBox.
    ''' </summary>
    Public Shared Function getEleListByBox(ByVal pstr As String, ByVal pbox As Autodesk.Revit.DB.BoundingBoxXYZ) As List(Of ElementId)
        Dim ids As List(Of ElementId) = New List(Of ElementId)()
        Select Case pstr
            Case "柱"
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns)
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, collector1.ToElementIds()))
            Case "墙"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.墙, pbox))
            Case "结构框架"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.梁, pbox))
            Case "楼板"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.楼板, pbox))
            Case "天花板"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Ceiling)).OfCategory(BuiltInCategory.OST_Ceilings).ToElementIds()))
            Case "屋顶"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FootPrintRoof)).OfCategory(BuiltInCategory.OST_Roofs).ToElementIds()))
            Case "常规模型"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericModel).ToElementIds()))
            Case "栏杆扶手"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Railing)).OfCategory(BuiltInCategory.OST_StairsRailing).ToElementIds()))
            Case "结构柱"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElementIds()))
            Case "楼梯"
                ids.AddRange(RevitIntersectClass.GetElementIdByBox(PubModule.doc, pbox, New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Stairs)).OfCategory(BuiltInCategory.OST_Stairs).ToElementIds()))
            Case "门"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.门, pbox))
            Case "窗"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.窗, pbox))
            Case "结构基础"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.条形基础, pbox))
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.独立基础, pbox))
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.筏板, pbox))
            Case "楼板边"
                ids.AddRange(GetElementIdListByBox(GetElementClass.ElementType.楼板边, pbox))
        End Select
        Return ids
    End Function
    ''' <summary>
    ''' Groups the instances on the given levels by label and type for every category label in the
    ''' XML config; GetXMLDatas(True) is used so no discipline group is dropped. Elements are
    ''' gathered once per level with an ElementLevelFilter, and each label then picks its elements
    ''' by Category.Name. Labels in NeedHandleNames instead use getEleListByLevel per level. A label
    ''' listed under two groups makes TypeNameDic.Add throw ArgumentException.
    ''' </summary>
    Public Shared Function GetListNameDicAndElemIDByLevel(LevelList As List(Of Level)) As Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        Dim TypeNameDic As New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
        Dim DicNameList As Dictionary(Of String, List(Of String)) = GetXMLDatas(True)
        Dim Allelements = New List(Of Element)
        ' A level listed twice in LevelList adds its elements twice, and the duplicates land in
        ' the same type bucket.
        For Each pLevel In LevelList
            Dim levelFilter1 As ElementLevelFilter = New ElementLevelFilter(pLevel.Id)
            ' WhereElementIsNotElementType keeps type definitions out, so only placed elements are
            ' later matched by category name.
            Dim collector2 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).WhereElementIsNotElementType.WherePasses(levelFilter1)
            Allelements.AddRange(collector2.ToElements.ToList())
        Next
        For Each NameList In DicNameList
            For Each name In NameList.Value
                Dim elementids As New List(Of ElementId)
                '特殊处理的类别，直接过滤
                If NeedHandleNames.Contains(name) Then
                    For Each pLevel In LevelList
                        elementids.AddRange(getEleListByLevel(name, pLevel))
                    Next
                Else
                    ' Category can be Nothing for some elements, so that check runs first to keep
                    ' the Name access from throwing.
                    elementids.AddRange(Allelements.Where(Function(x) x.Category IsNot Nothing).Where(Function(x) x.Category.Name = name).Select(Function(x) x.Id))
                End If
                Dim TypeNameDic1 As New Dictionary(Of Integer, List(Of ElementId))
                For Each group In elementids.GroupBy(Function(x) PubModule.doc.GetElement(x).GetTypeId.IntegerValue)
                    ' Elements without a type (type id integer -1) are not lumped together: each
                    ' is stored under its own element id integer as a one-item list. Example:
                    ' untyped elements 500 and 501 give keys 500 and 501, while typed elements
                    ' share their type's key.
                    If group.Key = -1 Then
                        For Each TypeId In group.ToList
                            If TypeNameDic1.Keys.Contains(TypeId.IntegerValue) = False Then
                                TypeNameDic1.Add(TypeId.IntegerValue, New List(Of ElementId) From {TypeId})
                            Else
                                TypeNameDic1(TypeId.IntegerValue).Add(TypeId)
                            End If
                        Next
                    Else
                        If TypeNameDic1.Keys.Contains(group.Key) = False Then
                            TypeNameDic1.Add(group.Key, group.ToList)
                        Else
                            TypeNameDic1(group.Key).AddRange(group.ToList)
                        End If
                    End If

                Next
                ' Every configured label gets a key, even one with no elements, so callers can
                ' look up any label from the XML.
                TypeNameDic.Add(name, TypeNameDic1)
            Next
        Next
        Return TypeNameDic
    End Function
    ''' <summary>
    ''' Level-filtered version of getEleList. It uses one ElementLevelFilter on pLevel.Id for the
    ''' direct queries and GetElementIdListByLevel for the coded ones. Unlike getEleList it also
    ''' answers 洞口; unknown labels give an empty list.
    ''' </summary>
    Public Shared Function getEleListByLevel(ByVal pstr As String, ByVal pLevel As Autodesk.Revit.DB.Level) As List(Of ElementId)
        Dim parFilter1 As ElementLevelFilter = New ElementLevelFilter(pLevel.Id)
        Dim ids As List(Of ElementId) = New List(Of ElementId)()
        Select Case pstr
            Case "柱"
                Dim collector1 As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).WherePasses(parFilter1)
                ids.AddRange(collector1.ToElementIds())
            Case "墙"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.墙, pLevel.Id))
            Case "结构框架"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.梁, pLevel.Id))
            Case "楼板"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.楼板, pLevel.Id))
            Case "天花板"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Ceiling)).OfCategory(BuiltInCategory.OST_Ceilings).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "屋顶"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FootPrintRoof)).OfCategory(BuiltInCategory.OST_Roofs).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "常规模型"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericModel).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "栏杆扶手"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Railing)).OfCategory(BuiltInCategory.OST_StairsRailing).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "结构柱"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "楼梯"
                Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.Stairs)).OfCategory(BuiltInCategory.OST_Stairs).WherePasses(parFilter1)
                ids.AddRange(collector.ToElementIds())
            Case "门"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.门, pLevel.Id))
            Case "窗"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.窗, pLevel.Id))
            Case "结构基础"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.条形基础, pLevel.Id))
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.独立基础, pLevel.Id))
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.筏板, pLevel.Id))
            Case "楼板边"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.楼板边, pLevel.Id))
            ' 洞口 is reached from GetListNameDicAndElemIDByLevel through NeedHandleNames and maps
            ' to the opening code with its four numeric categories.
            Case "洞口"
                ids.AddRange(GetElementIdListByLevel(GetElementClass.ElementType.洞, pLevel.Id))
        End Select
        Return ids
    End Function

    ''' <summary>
    ''' Returns elements of one component label on one level, built on GetElementListByLevel;
    ''' unknown labels give an empty list. 基础 returns only isolated foundations. 结构柱 uses
    ''' ElementType.柱, which also takes in the non-structural column category.
    ''' </summary>
    Public Shared Function GetTypeEle(GJZ As String, levelid As ElementId) As List(Of Element)
        Dim reslut As List(Of Element) = New List(Of Element)
        Select Case GJZ
            Case "结构柱"
                reslut.AddRange(GetElementListByLevel(ElementType.柱, levelid))
            Case "建筑墙"
                ' Walls are split on an integer BuiltInParameter given by number: 建筑墙 keeps those
                ' reading 0 and 结构墙 those reading 1, so a wall reading any other value appears in
                ' neither.
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.墙, levelid).Where(Function(x) x.Parameter(CType(-1001596, BuiltInParameter)).AsInteger() = 0))
            Case "结构框架"
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.梁, levelid))
            Case "楼板"
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.楼板, levelid))
            Case "窗"
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.窗, levelid))
            Case "门"
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.门, levelid))
            Case "基础"
                reslut.AddRange(GetElementListByLevel(ElementType.独立基础, levelid))
            Case "结构墙"
                reslut.AddRange(GetElementListByLevel(GetElementClass.ElementType.墙, levelid).Where(Function(x) x.Parameter(CType(-1001596, BuiltInParameter)).AsInteger() = 1))
        End Select
        Return reslut
    End Function

    ''' <summary>
    ''' Reads PropertyConfig\属性反写.xml from the folder of the executing assembly. Each Group element
    ''' becomes a key taken from its name attribute, and each child Category adds its name attribute
    ''' to that key's list. GetAll true keeps every group; otherwise IsAz true drops 建筑专业 and 结构专业,
    ''' and IsAz false, the default, drops 暖通, 电气 and 给排水. The file is read on every call, and
    ''' XElement.Load throws if it is missing or malformed.
    ''' </summary>
    Public Shared Function GetXMLDatas(Optional GetAll As Boolean = False, Optional IsAz As Boolean = False) As Dictionary(Of String, List(Of String))
        Dim pdic As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        Dim url As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\PropertyConfig\属性反写.xml"
        Dim pdoc As XElement = XElement.Load(url)
        Dim groups As IEnumerable(Of XElement) = pdoc.Elements("Group")
        For Each group As XElement In groups
            ' A Group or Category without a name attribute makes Attribute return Nothing, so
            ' .Value throws NullReferenceException.
            Dim newkey As String = group.Attribute("name").Value
            If Not GetAll Then
                If IsAz AndAlso (newkey = "建筑专业" OrElse newkey = "结构专业") Then
                    Continue For
                ElseIf Not IsAz AndAlso (newkey = "暖通" OrElse newkey = "电气" OrElse newkey = "给排水") Then
                    Continue For
                End If
            End If
            Dim pobj As List(Of String) = Nothing
            ' Groups that repeat a name merge into one list instead of making Add throw. Example:
            ' two Group elements named 结构专业, listing 墙 and then 墙 and 梁, give one key holding 墙
            ' and 梁.
            If Not pdic.TryGetValue(newkey, pobj) Then
                pobj = New List(Of String)
                pdic.Add(newkey, pobj)
            End If
            Dim categroys As IEnumerable(Of XElement) = group.Elements("Category")
            For Each category As XElement In categroys
                Dim newname As String = category.Attribute("name").Value
                ' Names already present under this key are skipped, so each list keeps its
                ' first-seen order without duplicates.
                If pobj.Contains(newname) Then
                    Continue For
                Else
                    pobj.Add(newname)
                End If
            Next
        Next
        Return pdic
    End Function
End Class
