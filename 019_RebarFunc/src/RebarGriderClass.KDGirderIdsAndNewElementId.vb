' Finds, for a given element, the other elements that share its elevation band and its 所在组件组
' grouping and are connected to it through linked components, and returns them in the order
' OrderGrapy produces. The public entry GetKDGirderIds(…, reIds, rftemplist) first fills the
' shared FloorClassDicEle cache through GetFloorLinkElement and GetNewElementIdByClassName. Those
' two methods classify each host's intersecting components by boolean solid tests. The entry then
' calls the recursive elevation overload, groups candidates by their linked elements, merges the
' groups reachable from the element itself and orders them. IsSolidIntersect and
' GetNeedDedctionFace supply a curve-based fallback test and face collection.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports RevitTransaction
Imports RevitLib
Imports RevitDBFilterClass
Imports DebugClass
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports DataStructureLib
Imports Graphics2DLib
Imports RevitGeometryLib
Imports RebarEngine
Imports Func
Imports RebarSteelConfig
Imports RevitCXConversionLib
Partial Public Class RebarGriderClass
    ''' <summary>
    ''' Collects into sameIds the family instances from eleIdList whose elevation range crosses the
    ''' band [downBg - 10, upBg + 10], and widens upBg and downBg to cover each match. A candidate
    ''' is tested only when its 所在组件组 matches the current group name, or either name is "其它", and
    ''' the name contains "孔洞" or "缺角". Ids that do not match are retried recursively against the
    ''' widened band, so an element reached only through a chain of overlapping elements is still
    ''' gathered. Returns whether this pass found a match.
    ''' </summary>
    Private Shared Function GetKDGirderIds(m_doc As Document, eleId As ElementId, eleIdList As List(Of ElementId), ByRef upBg As Double, ByRef downBg As Double, ByRef sameIds As ElementId()) As Boolean
        Dim eleSelf As Element = m_doc.GetElement(eleId)
        Dim groupName As String = RevitDBOClass.GetPropertyValue(eleSelf, "所在组件组", m_doc)
        Dim haveSame As Boolean = False
        Dim otherEleIds As New List(Of ElementId)()
        For i As Integer = 0 To eleIdList.Count - 1
            Dim ele = m_doc.GetElement(eleIdList(i))
            If ele Is Nothing Then
                Continue For
            End If
            Dim groupNameN As String = RevitDBOClass.GetPropertyValue(ele, "所在组件组", m_doc)
            If groupNameN <> groupName And groupName <> "其它" Then
                If groupNameN <> "其它" Then Continue For
            End If
            ' groupName is overwritten with each candidate's name that passes the check above, so
            ' later candidates in this pass are compared against the previous candidate rather
            ' than the element itself; each recursive call re-reads it from eleId.
            groupName = groupNameN
            If (Not groupName.Contains("孔洞") And Not groupName.Contains("缺角")) Then Continue For
            Dim famType = TryCast(ele, FamilyInstance)
            If famType Is Nothing Then
                Continue For
            End If
            Dim bgSame As Double = 0
            Dim edSame As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_doc.Application, ele, edSame, bgSame)
            ' Example: upBg 3000 and downBg 2500 give a test band of 2490 to 3010; if IsCross
            ' accepts a candidate spanning 2400 to 2600, downBg drops to 2400 and upBg stays 3000.
            Dim sameBg As Double = upBg + 10
            Dim sameEd As Double = downBg - 10
            Dim intesect As Double = 0
            If RebarPublicClass.IsCross(sameBg, sameEd, bgSame, edSame, intesect) Then
                ' sameIds grows by one slot per match through ReDim Preserve and stays Nothing
                ' when nothing matches, which the caller treats as "no result".
                If sameIds Is Nothing Then
                    ReDim sameIds(0)
                Else
                    ReDim Preserve sameIds(sameIds.Length)
                End If
                sameIds(sameIds.Length - 1) = eleIdList(i)
                If (edSame < downBg) Then
                    downBg = edSame
                End If
                If (upBg < bgSame) Then
                    upBg = bgSame
                End If
                haveSame = True
            Else
                otherEleIds.Add(eleIdList(i))
            End If
        Next
        ' The recursive call's Boolean is ignored; its matches arrive through the shared ByRef
        ' sameIds, upBg and downBg. Recursion ends once a pass matches nothing or leaves no ids
        ' over.
        If haveSame Then
            If otherEleIds.Count > 0 Then
                GetKDGirderIds(m_doc, eleId, otherEleIds, upBg, downBg, sameIds)
            End If
        End If
        Return haveSame
    End Function
    ''' <summary>
    ''' Entry point. It returns in reIds the ordered, de-duplicated ids of elements connected to
    ''' eleId. It returns in rftemplist every component id that reached the solid test while the
    ''' hosts in eleIdList were classified. reIds stays Nothing when no element shares the elevation
    ''' band or when ordering yields nothing.
    ''' </summary>
    Private Shared Sub GetKDGirderIds(m_doc As Document, eleId As ElementId, eleIdList As List(Of ElementId), ByRef reIds As ElementId(),
                                      ByRef rftemplist As List(Of ElementId))
        rftemplist = New List(Of ElementId)
        Dim eleSelf As Element = m_doc.GetElement(eleId)
        Dim className As String = RevitDBOClass.GetPropertyValue(eleSelf, "所在组件组", m_doc)
        ' This call must run before GetAllLinkElement below, which reads the link lists from
        ' FloorClassDicEle.
        GetFloorLinkElement(m_doc, eleIdList, className, FloorClassDicEle, rftemplist)
        Dim thick As Double = 0
        reIds = Nothing
        Dim sameIds As ElementId() = Nothing
        Dim edSelf As Double = 0
        Dim bgSelf As Double = 0
        ' edSelf and bgSelf go into the recursive overload as downBg and upBg respectively, and
        ' that overload widens them in place.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_doc.Application, eleSelf, edSelf, bgSelf)

        GetKDGirderIds(m_doc, eleId, eleIdList, bgSelf, edSelf, sameIds)
        If sameIds Is Nothing Then
            Return
        End If
        Dim sameGraps As GraphicsBlock = Graphics2D.GetLocationGraphy(Func.PubModule.doc, m_doc.Application, eleSelf)
        Dim popt1 As New PointDouble
        Dim popt2 As New PointDouble
        ' popt1 and popt2 define the element's own location line, which the distance test below
        ' measures against.
        sameGraps.GetBegEndPoint(popt2, popt1)
        MemoryProperDataClass.GetGriderHeight(m_doc, eleSelf, 0, thick, Nothing)
        Dim sameGraps1 As List(Of Element) = New List(Of Element)

        ' Maps every other elevation match to its linked element ids plus its own id. The element
        ' itself is left out here and seeds exColumnList instead.
        Dim dicEleClass As New Dictionary(Of ElementId, List(Of ElementId))
        For i As Integer = 0 To sameIds.Length - 1
            sameGraps1 = New List(Of Element)
            If sameIds(i) = eleId Then Continue For
            Dim tempOtherElement As Element = m_doc.GetElement(sameIds(i))
            Dim sameGraps2 As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, tempOtherElement)
            If sameGraps2 Is Nothing Then
                Continue For
            End If
            ' For a parallel neighbour, tempDis is measured from the neighbour's end point through
            ' a foot point on the element's line. CInt rounds each value, and the limit is half
            ' the summed heights: 300 and 200 give 250. Within that limit, the neighbour's graphic
            ' is shifted by tempDis.
            If LayerObjectClass.IsParallelObj(sameGraps2, sameGraps) Then
                Dim popt11 As New PointDouble
                Dim popt22 As New PointDouble
                sameGraps2.GetBegEndPoint(popt11, popt22)
                Dim interpoint As PointDouble = ComponentMath.NormalLineInterSect(popt11, popt1, popt2)
                Dim tempDis As Double = ComponentMath.GetPtToLine(popt22, popt11, interpoint)

                Dim famThick As Double = 0
                MemoryProperDataClass.GetGriderHeight(Func.PubModule.doc, tempOtherElement, 0, famThick, Nothing)
                If CInt(tempDis) <= (CInt(famThick) + CInt(thick)) / 2 Then
                    sameGraps2 = LayerObjectClass.GetMoveObj(sameGraps2, Math.Round(tempDis, 5), popt1)
                End If
            End If
            sameGraps1 = GetAllLinkElement(Func.PubModule.doc, tempOtherElement, className, FloorClassDicEle)
            ' Dictionary.Add throws on a repeated key, so each id must appear in sameIds only
            ' once.
            dicEleClass.Add(sameIds(i), New List(Of ElementId))
            For Each ele1 As Element In sameGraps1
                If ele1 Is Nothing Then
                    Continue For
                End If
                dicEleClass(sameIds(i)).Add(ele1.Id)
            Next
            dicEleClass(sameIds(i)).Add(sameIds(i))
        Next
        sameGraps1 = GetAllLinkElement(Func.PubModule.doc, eleSelf, className, FloorClassDicEle)
        Dim exColumnList As New List(Of ElementId)
        exColumnList.Add(eleSelf.Id)
        For Each ele As Element In sameGraps1
            If ele Is Nothing Then
                Continue For
            End If
            exColumnList.Add(ele.Id)
        Next
        Dim exColumnListSelf As New List(Of ElementId)
        exColumnListSelf.Add(eleSelf.Id)

        ' Merges groups: any group sharing an id with exColumnList is absorbed, its key is
        ' recorded in exColumnListSelf, and the group is removed. The removal comes after leaving
        ' the inner loop, and the outer For Each is exited at once, because changing a Dictionary
        ' during enumeration throws. The merge repeats until a full pass absorbs nothing, so
        ' groups linked only through another group are reached too.
        Do
            Dim needRm As Boolean = False
            For Each pt In dicEleClass
                For Each ptt In pt.Value
                    If exColumnList.Contains(ptt) Then
                        exColumnList.AddRange(pt.Value)
                        exColumnListSelf.Add(pt.Key)
                        needRm = True
                        Exit For
                    End If
                Next
                If needRm Then
                    dicEleClass.Remove(pt.Key)
                    Exit For
                End If
            Next
            If Not needRm Then
                Exit Do
            End If
        Loop


        Dim grapy() As GraphicsBlock = Nothing
        Dim orderedIds() As Integer = Nothing
        ' Orders the connected elements with OrderGrapy. If the ordered chain omits the element
        ' itself, the ids it did order are removed and the rest are retried. The loop stops when
        ' the chain contains the element, when the list is empty, or when a pass removes nothing;
        ' the last case prevents an endless loop when OrderGrapy orders none of the remaining ids.
        Do
            Dim srcGrapy() As GraphicsBlock = Nothing
            Dim srcIds() As Integer = Nothing
            For Each ids1 As ElementId In exColumnListSelf
                ' srcGrapy and srcIds are built in parallel, so index k refers to the same element
                ' in both. A Nothing graphic is still stored to keep the two arrays aligned.
                If srcGrapy Is Nothing Then
                    ReDim srcGrapy(0)
                Else
                    ReDim Preserve srcGrapy(srcGrapy.Length)
                End If
                Dim eleSelf1 As Element = m_doc.GetElement(ids1)
                Dim sameGraps3 As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, eleSelf1)
                srcGrapy(srcGrapy.Length - 1) = sameGraps3
                If srcIds Is Nothing Then
                    ReDim srcIds(0)
                Else
                    ReDim Preserve srcIds(srcIds.Length)
                End If
                srcIds(srcIds.Length - 1) = ids1.IntegerValue
            Next
            grapy = Nothing
            orderedIds = Nothing
            OrderGrapy(srcGrapy, srcIds, grapy, orderedIds)
            If orderedIds IsNot Nothing Then
                If orderedIds.Contains(eleSelf.Id.IntegerValue) Then
                    Exit Do
                End If
            End If
            If exColumnListSelf.Count = 0 Then
                Exit Do
            End If
            Dim countBefore As Integer = exColumnListSelf.Count
            For i1 As Integer = exColumnListSelf.Count - 1 To 0 Step -1
                If orderedIds IsNot Nothing Then
                    If orderedIds.Contains(exColumnListSelf(i1).IntegerValue) Then
                        exColumnListSelf.RemoveAt(i1)
                    End If
                End If
            Next
            If exColumnListSelf.Count = countBefore Then
                Exit Do
            End If
        Loop
        ' reIds comes from the last OrderGrapy result, even when the loop ended without the
        ' element itself in it.
        If orderedIds IsNot Nothing Then
            For i1 As Integer = 0 To orderedIds.Length - 1
                If reIds Is Nothing Then
                    ReDim reIds(0)
                Else
                    ReDim Preserve reIds(reIds.Length)
                End If
                reIds(reIds.Length - 1) = New ElementId(orderedIds(i1))
            Next
        End If
        If reIds IsNot Nothing Then
            ' Distinct relies on ElementId value equality to drop repeated ids.
            reIds = reIds.ToList.Distinct.ToArray
        End If
    End Sub
    ''' <summary>
    ''' Fills FloorClassDicEle for the hosts in hostlist with the components of the classes that
    ''' RebarPublicClass.GetClassNameList returns for className. When CalDoc.IsPro is False, the
    ''' caller's cache is first replaced with an empty dictionary, so every host is recomputed;
    ''' otherwise hosts already cached are skipped. An empty class list returns with rftemplist
    ''' untouched.
    ''' </summary>
    Public Shared Sub GetFloorLinkElement(m_doc As Document, hostlist As List(Of ElementId), className As String,
                                          ByRef FloorClassDicEle As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))), ByRef rftemplist As List(Of ElementId))
        If RebarEngine.PubModule.CalDoc.IsPro = False Then FloorClassDicEle = New Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))
        Dim ClassNameList As List(Of String) = RebarPublicClass.GetClassNameList(className, RebarDbUtility.CanNameCol, RebarDbUtility.SupportCol)
        If ClassNameList.Count = 0 Then Return
        GetNewElementIdByClassName(m_doc, ClassNameList, hostlist, className, FloorClassDicEle, rftemplist)
    End Sub
    ''' <summary>
    ''' For each host, finds the intersecting elements of the linked classes and decides, per class,
    ''' which of them belong to it by solid intersection. The result is cached as
    ''' FloorClassDicEle(hostId.ToString)(linkClassName). Every candidate that reaches the solid
    ''' test is appended to rftemplist. FloorIntersected remembers, across all hosts of this call,
    ''' candidates already accepted (True) or rejected with zero volume (False).
    ''' </summary>
    Private Shared Sub GetNewElementIdByClassName(doc As Document, classNameList As List(Of String), hostIdList As List(Of ElementId), typeName As String,
                                           ByRef FloorClassDicEle As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))), ByRef rftemplist As List(Of ElementId))
        ' The comma-joined class names feed one GetIntersectElements query per host.
        Dim allColumnClassName As String = Nothing
        For Each item As String In classNameList
            Dim tempClassName As String = RebarPublicClass.GetAllLinkClassName(item)
            If (allColumnClassName Is Nothing) Then
                allColumnClassName = tempClassName
            Else
                allColumnClassName += "," + tempClassName
            End If
        Next
        Dim FloorIntersected As New Dictionary(Of ElementId, Boolean)
        For Each ID As ElementId In hostIdList
            ' Repeated hosts in hostIdList are skipped here too, because each host is added to the
            ' cache at the end of its iteration.
            If FloorClassDicEle.ContainsKey(ID.ToString) Then
                '已处理的编号，直接跳过
                Continue For
            End If
            Dim ele As Element = doc.GetElement(ID)
            If ele Is Nothing Then
                Continue For
            End If
            Dim thick As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, ele, thick, Nothing, Nothing)
            Dim hostCurve As Curve = Nothing
            If TypeOf ele.Location Is LocationCurve Then
                hostCurve = CType(ele.Location, LocationCurve).Curve
            End If
            Dim dicArchitecture As New Dictionary(Of String, List(Of ElementId))
            Dim box1 As BoundingBoxXYZ = BoxRelate.GetElementBox(doc, ele)
            ' A host without a bounding box is not cached, so it is tried again on the next call.
            If box1 Is Nothing Then
                Continue For
            End If
            ' translation1 is the centre of the host's box and sets the direction in which a
            ' candidate that only touches the host is nudged toward it.
            Dim translation1 As New XYZ((box1.Max.X + box1.Min.X) / 2, (box1.Max.Y + box1.Min.Y) / 2, (box1.Max.Z + box1.Min.Z) / 2)
            Dim offSet As Double = 10
            GetValue(ele, offSet)

            box1.Max += New XYZ(0.03, 0.03, 0)
            box1.Min -= New XYZ(0.03, 0.03, 0.03)
            Dim solid1 As Solid = GeometryGraphy.GetSolid(ele)
            Dim dicArchitecture1 As New Dictionary(Of String, List(Of ElementId))
            Dim hostColumnList As List(Of Element) = FilterElementClass.GetIntersectElements(PubModule.m_doc, ele, allColumnClassName, 10)
            For Each column As Element In hostColumnList
                If column.Id = ele.Id Then
                    Continue For
                End If
                ' Candidates are bucketed by their own 所在组件组 value, so each requested class looks
                ' only at its own bucket.
                Dim columnClass As String = RevitDBOClass.GetPropertyValue(column, "所在组件组", doc)
                If Not dicArchitecture1.ContainsKey(columnClass) Then
                    dicArchitecture1.Add(columnClass, New List(Of ElementId))
                End If
                dicArchitecture1(columnClass).Add(column.Id)
            Next
            ' Ids listed in the host's "附属构件Id集合" property are accepted without any geometry test.
            Dim famExColumnId As String = RevitDBOClass.GetPropertyValue(ele, "附属构件Id集合", doc)
            Dim existColumnarray As List(Of String) = famExColumnId.Split(","c).ToList
            For Each item As String In classNameList
                Dim allClassName = RebarPublicClass.GetAllLinkClassName(item)
                ' Skipping a class name already present stops dicArchitecture.Add from throwing
                ' when two entries resolve to the same link class name.
                If Not dicArchitecture.ContainsKey(allClassName) Then
                    Dim exColumnId As New List(Of ElementId)
                    Dim hostIds As New List(Of ElementId)
                    If dicArchitecture1.ContainsKey(allClassName) Then
                        hostIds = dicArchitecture1(allClassName)
                    End If
                    For Each item1 As ElementId In hostIds
                        If existColumnarray.Contains(item1.ToString) Then
                            exColumnId.Add(item1)
                            Continue For
                        End If
                        Dim column As Element = doc.GetElement(item1)
                        GetValue(column, offSet)
                        Dim solid2 As Solid = GeometryGraphy.GetSolid(column)
                        Dim box As BoundingBoxXYZ = BoxRelate.GetElementBox(doc, column)
                        If box Is Nothing Then
                            Continue For
                        End If
                        Dim translation2 As New XYZ((box.Max.X + box.Min.X) / 2, (box.Max.Y + box.Min.Y) / 2, (box.Max.Z + box.Min.Z) / 2)
                        Dim solid3 As Solid = Nothing
                        Try
                            ' Intersects the candidate with the host. If they only touch, the
                            ' candidate is moved offSet millimetres toward the host centre and
                            ' intersected again: offSet/304.8 converts to Revit's internal feet,
                            ' so 10 mm gives about 0.0328 ft.
                            Dim solid4 As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(solid2, solid1, BooleanOperationsType.Intersect)
                            If solid4.Volume = 0 Then
                                Dim offSetTrans As XYZ = (translation1 - translation2).Normalize * (offSet / 304.8)
                                Dim tran1 As Transform = Transform.CreateTranslation(offSetTrans)
                                solid3 = SolidUtils.CreateTransformed(solid2, tran1)
                                solid4 = BooleanOperationsUtils.ExecuteBooleanOperation(solid3, solid1, BooleanOperationsType.Intersect)
                            End If
                            ' When there is still no volume, a non-"孔洞" candidate is marked False
                            ' and dropped. A "孔洞" candidate falls through to rftemplist but is not
                            ' accepted, because the ElseIf below needs positive volume.
                            If solid4.Volume <= 0 Then
                                If Not allClassName.Contains("孔洞") Then
                                    If Not FloorIntersected.ContainsKey(item1) Then
                                        FloorIntersected.Add(item1, False)
                                    End If
                                    Continue For
                                End If
                            Else
                                ' A candidate already accepted for an earlier host is accepted
                                ' again without the height test.
                                If FloorIntersected.ContainsKey(item1) AndAlso solid4.Volume > 0 Then
                                    If FloorIntersected(item1) Then
                                        exColumnId.Add(item1)
                                        Continue For
                                    End If
                                End If
                            End If
                            rftemplist.Add(item1)
                            ' For "次梁" or "边梁" classes outside "集中标注", the corners of the
                            ' intersection's bounding box are mapped through its Transform into
                            ' model coordinates. The candidate is accepted only if the
                            ' intersection starts above the candidate's own bottom: zmin 10.250
                            ' against box.Min.Z 10.000 accepts it, while values equal to three
                            ' decimals reject it.
                            If typeName <> "集中标注" AndAlso (allClassName.Contains("次梁") OrElse allClassName.Contains("边梁")) Then
                                Dim maxpt = solid4.GetBoundingBox.Max
                                Dim minpt = solid4.GetBoundingBox.Min
                                Dim x1 = maxpt.X
                                Dim y1 = maxpt.Y
                                Dim z1 = maxpt.Z
                                Dim x2 = minpt.X
                                Dim y2 = minpt.Y
                                Dim z2 = minpt.Z
                                Dim tran = solid4.GetBoundingBox.Transform
                                Dim bs_X = tran.Basis(0)
                                Dim bs_Y = tran.Basis(1)
                                Dim bs_Z = tran.Basis(2)
                                Dim orig = tran.Origin
                                Dim xmax = x1 * bs_X.X + y1 * bs_Y.X + z1 * bs_Z.X + orig.X
                                Dim ymax = x1 * bs_X.Y + y1 * bs_Y.Y + z1 * bs_Z.Y + orig.Y
                                Dim zmax = x1 * bs_X.Z + y1 * bs_Y.Z + z1 * bs_Z.Z + orig.Z

                                Dim xmin = x2 * bs_X.X + y2 * bs_Y.X + z2 * bs_Z.X + orig.X
                                Dim ymin = x2 * bs_X.Y + y2 * bs_Y.Y + z2 * bs_Z.Y + orig.Y
                                Dim zmin = x2 * bs_X.Z + y2 * bs_Y.Z + z2 * bs_Z.Z + orig.Z

                                If Math.Round(zmin, 3) > Math.Round(box.Min.Z, 3) Then
                                    exColumnId.Add(item1)

                                End If
                            ElseIf solid4.Volume > 0 Then
                                exColumnId.Add(item1)
                            End If
                        Catch ex As Exception
                            ' A failed boolean operation still records the candidate in
                            ' rftemplist. "次梁" and "边梁" candidates then must pass
                            ' IsSolidIntersect's curve test, while other classes are accepted
                            ' outright. solid3 is Nothing here unless the nudge step was reached.
                            rftemplist.Add(item1)
                            If (allClassName.Contains("次梁") OrElse allClassName.Contains("边梁")) AndAlso typeName <> "集中标注" AndAlso Not IsSolidIntersect(solid3, solid1, hostCurve, thick, box) Then
                                Continue For
                            End If
                            exColumnId.Add(item1)
                        End Try
                        ' Only acceptances are remembered here; the False entries come from the
                        ' zero-volume branch.
                        If Not FloorIntersected.ContainsKey(item1) Then
                            If exColumnId.Contains(item1) Then
                                FloorIntersected.Add(item1, True)
                            End If
                        End If
                    Next
                    dicArchitecture.Add(allClassName, exColumnId)
                End If
            Next
            ' The host is cached even when no class found members, so later calls skip it.
            FloorClassDicEle.Add(ele.Id.ToString, dicArchitecture)
        Next
    End Sub
    ''' <summary>
    ''' Ignores both solids: it projects box1.Min onto the host curve and returns True when that
    ''' point lies more than height millimetres below the projected point. Example: a projected Z of
    ''' 12.0 ft and a height of 600 mm (1.9685 ft) give 10.03 ft, so a box bottom at 9.8 ft returns
    ''' True. Returns False when there is no curve or no projection.
    ''' </summary>
    Public Shared Function IsSolidIntersect(solid1 As Solid, solid2 As Solid, hostCurve As Curve, height As Double, box1 As BoundingBoxXYZ) As Boolean
        If hostCurve Is Nothing Then Return False
        Dim point1 As XYZ = box1.Min
        Dim intec As IntersectionResult = hostCurve.Project(point1)
        If intec IsNot Nothing Then
            If intec.XYZPoint.Z - height / 304.8 > point1.Z Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Collects into one Collection the faces that GetNeedDedctionFace selects from each face of
    ''' solid1 against solid2. Any exception stops the scan and returns what was collected so far. A
    ''' Nothing solid gives an empty Collection.
    ''' </summary>
    Public Shared Function IsSolidIntersect(solid1 As Solid, solid2 As Solid) As Collection
        If solid1 Is Nothing OrElse solid2 Is Nothing Then Return New Collection()
        Dim colFaces As New Collection
        Try
            For Each f As Face In solid1.Faces
                GetNeedDedctionFace(f, solid2, colFaces)
            Next
        Catch ex As Exception
        End Try
        Return colFaces
    End Function
#Region "获取减去面"
    ''' <summary>
    ''' Dispatches on the face's runtime type: planar faces go to the PlanarFace overload, ruled and
    ''' cylindrical faces go to GetNeedDedctionFace1, and any other type returns an empty
    ''' Collection. faceArr is passed along so that results accumulate in the caller's collection.
    ''' </summary>
    Private Shared Function GetNeedDedctionFace(f As Face,
                                         diffDljcSolid As Solid,
                                         ByRef faceArr As Collection) As Collection
        If f Is Nothing OrElse diffDljcSolid Is Nothing Then Return New Collection
        If TypeOf f Is PlanarFace Then
            Return GetNeedDedctionFace(TryCast(f, PlanarFace), diffDljcSolid, faceArr)
        ElseIf TypeOf f Is RuledFace Then
            Return GetNeedDedctionFace1(CType(f, RuledFace), diffDljcSolid, faceArr)
        ElseIf TypeOf f Is CylindricalFace Then
            Return GetNeedDedctionFace1(CType(f, CylindricalFace), diffDljcSolid, faceArr)
        Else
            Return New Collection
        End If
    End Function
#End Region

End Class
