' Rebar girder helpers for Revit elements. They test whether a girder outline overlaps
' neighbouring elements, and keep only the columns (poles) a girder really passes through,
' settling overlapping pairs by height or covered length. They flatten nested NewGriderInfo
' collections into element or id lists and move the Girdernum = -1 record to the end of a list.
' They also split a girder's centre line into segments between the cross members that touch it.
' The column filter caches each element's graphic by Id and may remove entries from the caller's
' allLinkList.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.CadOperators
Imports CxGeometryLib
Imports CxGeometryLib.Cx2DGeometry
Imports CxGeometryLib.Cx3DGeometry
Imports CxRevitGeoCvtLib.CADGeoCvt
Imports DataStructureLib
Imports ElevationLib.ElevationOperators
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports Graphics2DLib
Imports Graphics2DLib.Graphics2D
Imports RevitFunc
Imports RevitFunc.RevitFunClass
Imports RebarEngine.CRebarEngine
Imports RevitCXConversionLib.CADGeoCvt
Imports RevitCXConversionLib.CADRevitConversion
Imports RebarFunc.RebarGeometry
Imports CXSolidClass
Imports SqlDbOperating
Imports RebarFunc.BeamClass
Imports RevitLib
Partial Public Class RebarGriderClass


    ''' <summary>
    ''' Returns True when some element of temEleList other than temEle overlaps obj after its
    ''' graphic is pushed 10 units along the line between the two outline centres; girderLocation
    ''' supplies only the two end points used in the path test.
    ''' </summary>
    Private Shared Function GetIsOverGraghy(m_doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, temEleList As List(Of Element), temEle As Element, obj As GraphicsBlock, objAre As GraphicsBlock, girderLocation As GraphicsBlock) As Boolean
        GetIsOverGraghy = False
        Dim pt1 As PointDouble = New PointDouble()
        Dim pt2 As PointDouble = New PointDouble()
        ' Girder end points, fetched once and reused for every candidate in the loop.
        girderLocation.GetBegEndPoint(pt1, pt2)
        For m = 0 To temEleList.Count - 1
            ' Skips the element under test by Id, so temEle may itself be in temEleList.
            If temEleList(m).Id = temEle.Id Then Continue For
            Dim temGraphy As GraphicsBlock = Nothing
            ' The level text chooses how the candidate's outline is built: either ConstructGirder
            ' with zero offset or the element's own graphic from GetGraphy.
            Dim temLevels As String = RevitDBOClass.GetPropertyValue(temEleList(m), "Revit.Property.Builtin.Floor.Level", m_doc)
            If temLevels.Contains("") OrElse temLevels.Contains("") Then
                If Not temLevels = "" Then
                    temGraphy = ConstructGirder(m_doc, m_app, temEleList(m), 0)
                Else
                    GetGraphy(m_doc, m_app, temEleList(m), temGraphy)
                End If
            Else
                GetGraphy(m_doc, m_app, temEleList(m), temGraphy)
            End If

            ' Centres of the two bounding rectangles (DblMbr); they give the direction for the
            ' nudge below.
            Dim center1 As Double = (temGraphy.DblMbr.XMin + temGraphy.DblMbr.XMax) / 2.0
            Dim center2 As Double = (temGraphy.DblMbr.YMin + temGraphy.DblMbr.YMax) / 2.0
            Dim center3 As Double = (obj.DblMbr.XMin + obj.DblMbr.XMax) / 2.0
            Dim center4 As Double = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2.0
            Dim pt01 As PointDouble = New PointDouble(center1, center2)
            Dim pt02 As PointDouble = New PointDouble(center3, center4)
            ' Angle of the line joining obj's centre and the candidate's centre, as computed by
            ' GetLineAngle.
            Dim moveAngle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt02, pt01)
            ' Moves the candidate 10 units along that angle and writes the result back into
            ' temGraphy, so the overlap tests below see the moved outline.
            GraphicsMathLib.LayerObjectClass.GetMoveObj(temGraphy, 10.0, moveAngle, temGraphy)
            ' Only an overlap with obj after the move can make the result True.
            If GraphicsMathLib.OverlayClass.IsOverGraphy(temGraphy, obj) Then
                Dim unionBlocksObj As UnionBlock() = Nothing
                ' Collects the overlap pieces of the candidate and obj into unionBlocksObj.
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, temGraphy, obj, unionBlocksObj)
                ' When no overlap pieces come back, the bare overlap is enough and the candidate
                ' counts as a hit.
                If unionBlocksObj IsNot Nothing Then
                    Dim over As Boolean = False
                    For a = 0 To unionBlocksObj.Length - 1
                        ' A piece counts when it overlaps objAre, or when either girder end point
                        ' lies on obj's path. The path tests do not depend on a, so any non-empty
                        ' array passes on its first pass when an end point is on the path.
                        If GraphicsMathLib.OverlayClass.IsOverGraphy(unionBlocksObj(a), objAre) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(obj, pt1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(obj, pt2) Then
                            over = True
                            Exit For
                        End If
                    Next
                    ' An empty or non-matching piece array rejects this candidate only; the search
                    ' goes on with the next element.
                    If over = False Then Continue For
                End If
                ' The first accepted candidate ends the search, so the result reports existence,
                ' not a count.
                GetIsOverGraghy = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' 获取没有相交的柱子
    ''' </summary>
    Private Shared Sub GetNoOverGraghyPole(m_doc As Document, m_app As Autodesk.Revit.ApplicationServices.Application, ele As Element, key As String,
                                           allLinkList As List(Of Element), ByRef PoleList As List(Of Element),
                                           listCol As Collection,
                                           lineObj1 As GraphicsBlock, ZzListObj As Dictionary(Of String, GraphicsBlock))
        ' Appends every linked element to PoleList, which keeps its existing entries. Then it
        ' filters in two passes: first by level key and overlap with the offset girder outline,
        ' then by settling pairs of overlapping columns so only one of each pair stays.
        For Each temEle In allLinkList
            PoleList.Add(temEle)
        Next
        ' A girder with no level text uses its location text instead, and that text later decides
        ' overlapping pairs.
        Dim eleLocation As String = RevitDBOClass.GetPropertyValue(ele, "Revit.Property.Builtin.Floor.Level", m_doc)
        Dim Location As String = ""
        If eleLocation.Equals("") Then
            Location = RevitDBOClass.GetPropertyValue(ele, "Revit.Property.Builtin.ElementLocation", m_doc)
        End If
        ' De-duplicates the ids in listCol, using each id as its own Collection key. Columns whose
        ' id is in this set are never removed by either pass.
        Dim newListCol As Collection = New Collection
        For i = 1 To listCol.Count
            Dim eleId = listCol(i).ToString()
            If newListCol.Contains(eleId) = False Then
                newListCol.Add(eleId, eleId)
            End If
        Next
        ' The girder outline is built with an offset of 10, so column overlap tests run against
        ' the widened outline.
        Dim girderObj As GraphicsBlock = ConstructGirder(m_doc, m_app, ele, 10) '获取（梁）基准线--移动了偏移量
        Dim PoleRemoveList As List(Of Element) = New List(Of Element)
        Dim GraphysDic As Dictionary(Of String, GraphicsBlock) = New Dictionary(Of String, GraphicsBlock)
        For k = 0 To PoleList.Count - 1
            Dim temEle As Element = PoleList(k)
            Dim poleKey As String = RevitDBOClass.GetPropertyValue(temEle, "Revit.Property.Builtin.Floor.Level", m_doc)
            ' Drops columns that have no level, or whose level text is not a substring of key.
            If poleKey.Equals("") OrElse key.Contains(poleKey) = False Then
                PoleRemoveList.Add(temEle)
                Continue For
            End If
            Dim elekey As String = temEle.Id.ToString()
            ' Listed columns are kept, and the rest of the first pass is skipped for them.
            If newListCol.Contains(temEle.Id.ToString()) Then
                Continue For
            End If
            Dim temGraphy As GraphicsBlock = Nothing
            ' Caches each column's graphic by Id string, so the pairwise pass below does not
            ' rebuild it.
            If GraphysDic.ContainsKey(temEle.Id.ToString()) Then
                temGraphy = GraphysDic.Item(temEle.Id.ToString())
            Else
                GetGraphy(m_doc, m_app, temEle, temGraphy) '获取柱子实际图形
                GraphysDic.Add(temEle.Id.ToString(), temGraphy)
            End If
            ' A column that does not touch the widened girder outline is removed.
            If Not OverlayClass.IsOverGraphy(temGraphy, girderObj) Then
                PoleRemoveList.Add(temEle)
                Continue For
            Else
                ' A column whose own Id is a key of ZzListObj leaves the loop at once and is kept.
                ' Any other column is removed if it overlaps any ZzListObj outline; it may be
                ' queued once per outline hit.
                For Each kvp In ZzListObj
                    If ZzListObj.ContainsKey(temEle.Id.ToString()) = True Then
                        Exit For
                    End If
                    If OverlayClass.IsOverGraphy(temGraphy, kvp.Value) Then
                        PoleRemoveList.Add(temEle)
                        Dim zzText As String = ""
                        If zzText.Contains(kvp.Key) = False Then
                            zzText = zzText & "、" & kvp.Key
                        End If
                    End If
                Next
            End If
        Next
        ' Removal is deferred until after the loop so that PoleList is not changed while it is
        ' indexed. Extra queued copies simply find nothing left to remove.
        For i = 0 To PoleRemoveList.Count - 1
            PoleList.Remove(PoleRemoveList(i))
        Next
        ' The removal list is reset so the pairwise pass can use it to skip columns already
        ' discarded.
        PoleRemoveList = New List(Of Element)
        Dim RemovePolr As List(Of Element) = New List(Of Element)
        For k = 0 To PoleList.Count - 1
            Dim temEle As Element = PoleList(k)
            ' Column k is skipped if an earlier pair has already discarded it.
            If PoleRemoveList.Contains(temEle) Then Continue For
            If newListCol.Contains(temEle.Id.ToString()) Then Continue For
            Dim elekey As String = temEle.Id.ToString()
            Dim GirderPoleGraphy As GraphicsBlock = Nothing
            If GraphysDic.ContainsKey(temEle.Id.ToString()) Then
                GirderPoleGraphy = GraphysDic.Item(temEle.Id.ToString())
            Else
                GetGraphy(m_doc, m_app, temEle, GirderPoleGraphy) '获取柱子实际图形
                GraphysDic.Add(temEle.Id.ToString(), GirderPoleGraphy)
            End If
            ' Compares column k only with columns after it, so each unordered pair is handled at
            ' most once.
            For i = k + 1 To PoleList.Count - 1
                If PoleList(k).Id = PoleList(i).Id Then Continue For
                If PoleRemoveList.Contains(PoleList(i)) Then Continue For
                If newListCol.Contains(PoleList(i).Id.ToString()) Then Continue For
                Dim GPGraphy As GraphicsBlock = Nothing
                If GraphysDic.ContainsKey(PoleList(i).Id.ToString()) Then
                    GPGraphy = GraphysDic.Item(PoleList(i).Id.ToString())
                Else
                    GetGraphy(m_doc, m_app, PoleList(i), GPGraphy) '获取柱子实际图形
                    GraphysDic.Add(PoleList(i).Id.ToString(), GPGraphy)
                End If
                ' Only pairs of columns whose outlines overlap each other are settled; others are
                ' left alone.
                If OverlayClass.IsOverGraphy(GirderPoleGraphy, GPGraphy) Then
                    Dim temNUnionBlocks2 As GraphicsBlock() = Nothing
                    ''----------Ele 和 i 都与 girderObj 重叠----------begin-------------
                    Dim unionBlocksObj2 As UnionBlock() = Nothing '重叠属性的图形Block
                    ' Each column must also overlap the girder. It uses the union pieces when
                    ' there are any, otherwise the part of the column inside the girder outline;
                    ' if both are empty, the pair is skipped.
                    OverlayClass.GetOverGraphy(PubModule.CadObj, GirderPoleGraphy, girderObj, unionBlocksObj2)
                    If unionBlocksObj2 Is Nothing Then
                        OverlayClass.GetOverObj1Graphy(PubModule.CadObj, GirderPoleGraphy, girderObj, temNUnionBlocks2)
                        If temNUnionBlocks2 Is Nothing Then Continue For
                    End If
                    Dim temNUnionBlocks22 As GraphicsBlock() = Nothing
                    Dim unionBlocksObj22 As UnionBlock() = Nothing '重叠属性的图形Block
                    OverlayClass.GetOverGraphy(PubModule.CadObj, GPGraphy, girderObj, unionBlocksObj22)
                    If unionBlocksObj22 Is Nothing Then
                        OverlayClass.GetOverObj1Graphy(PubModule.CadObj, GPGraphy, girderObj, temNUnionBlocks22)
                        If temNUnionBlocks22 Is Nothing Then Continue For
                    End If
                    ' Girder without a level: location text decides first. Girder with a level:
                    ' the absolute heights of the two columns decide.
                    If eleLocation.Equals("") Then
                        ' If the location text contains one column's Id string, that column stays
                        ' and the other is discarded. This is a plain substring test on the text.
                        If Not Location = "" AndAlso Location.Contains(PoleList(k).Id.ToString()) Then
                            PoleRemoveList.Add(PoleList(i))
                        ElseIf Not Location = "" AndAlso Location.Contains(PoleList(i).Id.ToString()) Then
                            PoleRemoveList.Add(PoleList(k))
                        Else
                            ' Otherwise compares how much of lineObj1 falls inside each column,
                            ' measured on the column graphic or, failing that, on its first union
                            ' piece. A column with no result scores 0.
                            Dim temArc As Double = 0
                            Dim temObj() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(PubModule.CadObj, lineObj1, GirderPoleGraphy, temObj)
                            If temObj IsNot Nothing AndAlso temObj.Count > 0 Then
                                ' CInt rounds each length to the nearest integer before the
                                ' comparison.
                                temArc = CInt(temObj(0).CalcLen())
                            ElseIf unionBlocksObj2 IsNot Nothing AndAlso unionBlocksObj2.Count > 0 Then
                                OverlayClass.GetOverObj1Graphy(PubModule.CadObj, lineObj1, unionBlocksObj2(0), temObj)
                                If temObj IsNot Nothing AndAlso temObj.Count > 0 Then
                                    temArc = CInt(temObj(0).CalcLen())
                                End If
                            End If
                            Dim temArc2 As Double = 0
                            Dim temObj2() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(PubModule.CadObj, lineObj1, GPGraphy, temObj2)
                            If temObj2 IsNot Nothing AndAlso temObj2.Count > 0 Then
                                temArc2 = CInt(temObj2(0).CalcLen())
                            ElseIf unionBlocksObj22 IsNot Nothing AndAlso unionBlocksObj22.Count > 0 Then
                                OverlayClass.GetOverObj1Graphy(PubModule.CadObj, lineObj1, unionBlocksObj22(0), temObj2)
                                If temObj2 IsNot Nothing AndAlso temObj2.Count > 0 Then
                                    temArc2 = CInt(temObj2(0).CalcLen())
                                End If
                            End If
                            ' The column covering more of lineObj1 stays, and ties keep column k.
                            ' Only these length-based losers go to RemovePolr and so also leave
                            ' allLinkList. Example: lengths 450 and 300 discard column i.
                            If temArc >= temArc2 Then
                                PoleRemoveList.Add(PoleList(i))
                                RemovePolr.Add(PoleList(i))
                            Else
                                PoleRemoveList.Add(PoleList(k))
                                RemovePolr.Add(PoleList(k))
                            End If
                        End If
                    Else
                        ' Height is read with the third argument 0 for both columns, so their
                        ' values are comparable.
                        Dim zeKey1 As Double = 0
                        GetPoleAbsoluteUDHeight(m_doc, PoleList(k), 0, zeKey1)
                        Dim zeKey2 As Double = 0
                        GetPoleAbsoluteUDHeight(m_doc, PoleList(i), 0, zeKey2)
                        ' Strictly higher column i is discarded; otherwise, ties included, column
                        ' k goes. Example: zeKey1 = 3000, zeKey2 = 3500 discards column i.
                        If zeKey2 > zeKey1 Then
                            PoleRemoveList.Add(PoleList(i))
                        Else
                            PoleRemoveList.Add(PoleList(k))
                        End If
                    End If
                Else
                    Continue For
                End If
            Next
        Next
        ' Applies the pairwise removals to PoleList.
        For i = 0 To PoleRemoveList.Count - 1
            PoleList.Remove(PoleRemoveList(i))
        Next
        ' allLinkList is the caller's list object, so removing the length-based losers here
        ' changes what the caller sees.
        For Each temEle In RemovePolr
            allLinkList.Remove(temEle)
        Next
    End Sub
    ''' <summary>
    ''' Depth-first walk over NewGriderInfo trees. Each element is added once in pre-order, and the
    ''' Id is recorded before recursing, so a repeated element is not walked again.
    ''' </summary>
    Private Shared Sub GetObjEleList(col As Collection, ByRef hasId As HashSet(Of Integer), ByRef listEl As List(Of Element))
        For Each objG As NewGriderInfo In col
            ' IntegerValue is the de-duplication key, so two entries holding the same element
            ' produce one list item.
            If hasId.Contains(objG.Obj.element.Id.IntegerValue) Then Continue For
            hasId.Add(objG.Obj.element.Id.IntegerValue)
            listEl.Add(objG.Obj.element)
            ' Recursion goes into the child collection ObjCol of every newly seen entry.
            GetObjEleList(objG.ObjCol, hasId, listEl)
        Next
    End Sub

    ''' <summary>
    ''' Collects element ids from the 1-based Collection and all nested ObjCol collections, keeping
    ''' first-seen order without duplicates.
    ''' </summary>
    Public Shared Sub GetObjEleList(col As Collection, ByRef girderIdList As List(Of ElementId))
        For i = 1 To col.Count
            Dim objG As NewGriderInfo = col.Item(i)
            If girderIdList.Contains(objG.Obj.element.Id) = False Then
                girderIdList.Add(objG.Obj.element.Id)
            End If
            ' Recursion happens only for a non-empty ObjCol; the recursive call adds to the same
            ' girderIdList.
            If objG.ObjCol.Count > 0 Then
                GetObjEleList(objG.ObjCol, girderIdList)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Entry point for the element walk: starts with a fresh seen-set and list, and returns
    ''' elements in depth-first pre-order.
    ''' </summary>
    Public Shared Function GetObjEleList(col As Collection) As List(Of Element)
        Dim hasId As HashSet(Of Integer) = New HashSet(Of Integer)
        Dim listEl As List(Of Element) = New List(Of Element)
        GetObjEleList(col, hasId, listEl)
        Return listEl
    End Function

    ''' <summary>
    ''' Same as the two-list overload, but it also records the ids of each top-level entry's leftObj
    ''' and rightObj in griderZZList.
    ''' </summary>
    Public Shared Sub GetObjEleList(col As Collection, ByRef girderIdList As List(Of ElementId), ByRef griderZZList As List(Of ElementId))
        For i = 1 To col.Count
            Dim objG As NewGriderInfo = col.Item(i)
            If girderIdList.Contains(objG.Obj.element.Id) = False Then
                girderIdList.Add(objG.Obj.element.Id)
            End If
            ' Missing side objects are skipped. Ids already present are not added again.
            If objG.leftObj IsNot Nothing AndAlso griderZZList.Contains(objG.leftObj.element.Id) = False Then griderZZList.Add(objG.leftObj.element.Id)
            If objG.rightObj IsNot Nothing AndAlso griderZZList.Contains(objG.rightObj.element.Id) = False Then griderZZList.Add(objG.rightObj.element.Id)
            ' Nested levels go through the two-argument overload, so only top-level side objects
            ' reach griderZZList.
            If objG.ObjCol.Count > 0 Then
                GetObjEleList(objG.ObjCol, girderIdList)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns a new list with all GirderFKModel entries in their original order and the Girdernum
    ''' = -1 entry moved to the end. Example: A(1), B(-1), C(2) gives A, C, B.
    ''' </summary>
    Public Shared Function OrderKDData(KDCol As ArrayList) As ArrayList
        Dim reArr As ArrayList = New ArrayList()
        Dim tempData As GirderFKModel = New GirderFKModel()
        Dim bData As GirderFKModel = Nothing
        For i = 0 To KDCol.Count - 1
            tempData = KDCol(i)
            ' Each -1 entry overwrites bData, so if several exist only the last of them is
            ' returned.
            If tempData.Girdernum = -1 Then
                bData = tempData
            Else
                reArr.Add(tempData)
            End If
        Next
        ' No -1 entry means the result is an ordered copy of the input.
        If Not bData Is Nothing Then reArr.Add(bData)
        Return reArr
    End Function
    ''' <summary>
    ''' Splits the girder line GraphyObj at the end points of the cross members in ObjParam. For
    ''' each gap that touches at least one member it adds a NewGriderInfo segment for ele. Output
    ''' always starts as a new Collection.
    ''' </summary>
    Public Shared Sub OrderObjParam(GraphyObj As GraphicsBlock, ObjParam As Collection, ByRef reObjParam As Collection, ele As Element)
        reObjParam = New Collection()
        ' Empty or missing input gives an empty reObjParam.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Return
        ' Slots 0 and 1 hold the girder's own left/right end points. Each cross member appends its
        ' pair after them.
        Dim reobjOtherPT(1) As PointDouble
        Dim begPointbase As PointDouble = New PointDouble()
        Dim endPointbase As PointDouble = New PointDouble()
        GraphyObj.GetBegEndPoint(begPointbase, endPointbase)
        ' Pairs are taken as left/right by GetLocationLeftAndRight, and the segment matching below
        ' relies on this orientation.
        Cx2DGeometry.GetLocationLeftAndRight(begPointbase, endPointbase, reobjOtherPT(0), reobjOtherPT(1))
        For i = 1 To ObjParam.Count
            Dim temKSGriderData As KSGriderData = ObjParam(i)
            Dim objOtherPT(1) As PointDouble
            Dim begPoint As PointDouble = New PointDouble()
            Dim endPoint As PointDouble = New PointDouble()
            temKSGriderData.lineObj.GetBegEndPoint(begPoint, endPoint)
            Cx2DGeometry.GetLocationLeftAndRight(begPoint, endPoint, objOtherPT(0), objOtherPT(1))
            ' Skips members on the same line as the girder itself; the comparison is always
            ' against slots 0 and 1.
            If ComponentMath.IsSameLine(reobjOtherPT(0), reobjOtherPT(1), objOtherPT(0), objOtherPT(1)) Then Continue For
            If reobjOtherPT Is Nothing Then
                ReDim reobjOtherPT(1)
            Else
                ' ReDim Preserve to upper bound Length+1 grows the array by two. Example: length 2
                ' becomes 4, and slots 2 and 3 take the new pair.
                ReDim Preserve reobjOtherPT(reobjOtherPT.Length + 1)
            End If
            reobjOtherPT(reobjOtherPT.Length - 2) = objOtherPT(0)
            reobjOtherPT(reobjOtherPT.Length - 1) = objOtherPT(1)
        Next
        If reobjOtherPT Is Nothing OrElse reobjOtherPT.Length = 0 Then Return
        ' Arcs are extended by 1000 before sorting so that points near or past the ends can still
        ' be ordered along the curve.
        Dim ExtentGraphyObj As GraphicsBlock = GraphyObj
        If TypeOf GraphyObj Is ArcBlock Then
            ExtentGraphyObj = RebarGeometry.ExtendLine(GraphyObj, 1000)
        End If
        ' Sorts all collected points along the (extended) girder so consecutive points bound a
        ' segment.
        ComponentMath.OrderLineArc(reobjOtherPT, ExtentGraphyObj) '对点进行排序
        ' Arcs get a second ordering by OrderArc, after which the array is reversed into
        ' newOtherPT.
        If TypeOf GraphyObj Is ArcBlock Then
            Dim newOtherPT() As PointDouble = Nothing
            OverlayClass.OrderArc(reobjOtherPT, ExtentGraphyObj)
            ' Copies from last to first, growing the new array by one slot each step, which yields
            ' the reverse order.
            For i = reobjOtherPT.Length - 1 To 0 Step -1
                If newOtherPT Is Nothing Then
                    ReDim newOtherPT(0)
                Else
                    ReDim Preserve newOtherPT(newOtherPT.Length - 1 + 1)
                End If
                newOtherPT(newOtherPT.Length - 1) = reobjOtherPT(i)
            Next
            reobjOtherPT = newOtherPT
        End If
        '-------begin 遍历有序的reobjOtherPT---------
        If TypeOf GraphyObj Is PolyLineBlock Then '是折线类型的梁
            ' Straight or polyline girder: each consecutive pair of sorted points is a candidate
            ' segment, and coincident pairs are skipped. Example: sorted A, B1, B2, C1, D, where
            ' B1 and B2 are member M's ends and C1 is member N's left end. Segment B2–C1 gets
            ' leftObj M and rightObj N.
            For k = 0 To reobjOtherPT.Length - 2
                Dim leftObj As KSGriderData = Nothing
                Dim rightObj As KSGriderData = Nothing
                If ComponentMath.IsSamePoint(reobjOtherPT(k), reobjOtherPT(k + 1)) Then Continue For
                ' A member whose right point equals the segment start becomes leftObj; one whose
                ' left point equals the segment end becomes rightObj. Later matches overwrite
                ' earlier ones.
                For i = 1 To ObjParam.Count
                    Dim temKSGriderData As KSGriderData = ObjParam(i)
                    Dim objOtherPT(1) As PointDouble
                    Dim begPoint As PointDouble = New PointDouble()
                    Dim endPoint As PointDouble = New PointDouble()
                    temKSGriderData.lineObj.GetBegEndPoint(begPoint, endPoint)
                    Cx2DGeometry.GetLocationLeftAndRight(begPoint, endPoint, objOtherPT(0), objOtherPT(1))
                    If ComponentMath.IsSamePoint(reobjOtherPT(k), objOtherPT(1)) Then
                        leftObj = temKSGriderData
                    ElseIf ComponentMath.IsSamePoint(reobjOtherPT(k + 1), objOtherPT(0)) Then
                        rightObj = temKSGriderData
                    Else
                        Continue For
                    End If
                Next
                '--------------开始构建Girder数据
                If Not leftObj Is Nothing OrElse Not rightObj Is Nothing Then
                    Dim tempGirderInfo As NewGriderInfo = New NewGriderInfo()
                    ' Chained setters fill the id, element and both neighbours in one statement.
                    ' The Union fields keep the neighbour Ids as strings.
                    tempGirderInfo.ObjeleIdSet(ele.Id.IntegerValue).ObjelementSet(ele).leftObjSet(leftObj).rightObjSet(rightObj)
                    If Not leftObj Is Nothing Then
                        tempGirderInfo.leftObjUnion = leftObj.element.Id.IntegerValue.ToString()
                    End If
                    If Not rightObj Is Nothing Then
                        tempGirderInfo.rightObjUnion = rightObj.element.Id.IntegerValue.ToString()
                    End If
                    ' The segment is a straight line between the two sorted points. The full
                    ' girder line stays in GirderMidLine.
                    Dim temObjPlane As GraphicsBlock = LayerObjectClass.ConstructGraphy(reobjOtherPT(k), reobjOtherPT(k + 1))
                    tempGirderInfo.GirderMidLine = GraphyObj
                    tempGirderInfo.GirderMidLineAngle = Cx2DGeometry.GetLineAngle(tempGirderInfo.GirderMidLine, True)
                    tempGirderInfo.Obj.lineObj = temObjPlane
                    ' Lengths are rounded with CInt, and the "original" length starts equal to the
                    ' current one.
                    tempGirderInfo.ObjLength = CInt(temObjPlane.CalcLen())
                    tempGirderInfo.ObjLengthStr = tempGirderInfo.ObjLength.ToString()
                    tempGirderInfo.ObjOriginalLength = tempGirderInfo.ObjLength
                    tempGirderInfo.ObjOriginalLengthStr = tempGirderInfo.ObjLengthStr
                    '----------结束构建Girder数据
                    reObjParam.Add(tempGirderInfo)
                End If
            Next
        Else '是弧线类型的梁
            ' Every graphic that is not a PolyLineBlock takes this branch. It derives the arc
            ' centre and radius from the girder's bounding rectangle.
            Dim originPT = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim reS = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            ' Uses the same segment matching as the polyline branch; only the segment shape
            ' differs.
            For k = 0 To reobjOtherPT.Length - 2
                Dim leftObj As KSGriderData = Nothing
                Dim rightObj As KSGriderData = Nothing
                If ComponentMath.IsSamePoint(reobjOtherPT(k), reobjOtherPT(k + 1)) Then Continue For
                For i = 1 To ObjParam.Count
                    Dim temKSGriderData As KSGriderData = ObjParam(i)
                    Dim objOtherPT(1) As PointDouble
                    Dim begPoint As PointDouble = New PointDouble()
                    Dim endPoint As PointDouble = New PointDouble()
                    temKSGriderData.lineObj.GetBegEndPoint(begPoint, endPoint)
                    Cx2DGeometry.GetLocationLeftAndRight(begPoint, endPoint, objOtherPT(0), objOtherPT(1))
                    If ComponentMath.IsSamePoint(reobjOtherPT(k), objOtherPT(1)) Then
                        leftObj = temKSGriderData
                    ElseIf ComponentMath.IsSamePoint(reobjOtherPT(k + 1), objOtherPT(0)) Then
                        rightObj = temKSGriderData
                    Else
                        Continue For
                    End If
                Next
                '--------------开始构建Girder数据
                If Not leftObj Is Nothing OrElse Not rightObj Is Nothing Then
                    Dim tempGirderInfo As NewGriderInfo = New NewGriderInfo()
                    tempGirderInfo.ObjeleIdSet(ele.Id.IntegerValue).ObjelementSet(ele).leftObjSet(leftObj).rightObjSet(rightObj)
                    If Not leftObj Is Nothing Then
                        tempGirderInfo.leftObjUnion = leftObj.element.Id.IntegerValue.ToString()
                    End If
                    If Not rightObj Is Nothing Then
                        tempGirderInfo.rightObjUnion = rightObj.element.Id.IntegerValue.ToString()
                    End If
                    Dim radiusAngle As Double = 0
                    Dim resAngle As Double = 0
                    ' Converts the two segment points to start and sweep angles on GraphyObj, then
                    ' builds the arc piece from the centre and radius.
                    LayerObjectClass.GetBegEndPtAngle(reobjOtherPT(k), reobjOtherPT(k + 1), GraphyObj, radiusAngle, resAngle)
                    Dim temObjPlane As GraphicsBlock = LayerObjectClass.ConstructGraphy(originPT, reS, radiusAngle, resAngle)
                    tempGirderInfo.GirderMidLine = GraphyObj
                    tempGirderInfo.GirderMidLineAngle = Cx2DGeometry.GetLineAngle(tempGirderInfo.GirderMidLine, True)
                    tempGirderInfo.Obj.lineObj = temObjPlane
                    tempGirderInfo.ObjLength = CInt(temObjPlane.CalcLen())
                    tempGirderInfo.ObjLengthStr = tempGirderInfo.ObjLength.ToString()
                    tempGirderInfo.ObjOriginalLength = tempGirderInfo.ObjLength
                    tempGirderInfo.ObjOriginalLengthStr = tempGirderInfo.ObjLengthStr
                    '----------结束构建Girder数据
                    reObjParam.Add(tempGirderInfo)
                End If
            Next
        End If
        '-------end 遍历有序的reobjOtherPT---------
    End Sub
    ''' <summary>
    ''' Starts the id search from the first id of eleIdList. An empty list makes index 0 throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Sub GetKDGirderIds(m_doc As Document, ByRef reIds As ElementId(), eleIdList As List(Of ElementId))
        Dim reList As List(Of ElementId) = Nothing
        ' The secondary list reList is filled by the overload but not returned; only reIds reaches
        ' the caller.
        GetKDGirderIds(m_doc, eleIdList(0), eleIdList, reIds, reList)
    End Sub
End Class
