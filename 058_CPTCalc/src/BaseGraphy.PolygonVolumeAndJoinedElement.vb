' Computes the pieces of quantity that arise when one member overlaps others. It splits a plan
' region among overlapping members by height band and class-name priority, deducts column, beam
' and floor solids from a combined solid in cubic millimetres, measures coplanar overlap area, and
' gathers joined or intersecting Revit elements by category. GetOverObjWithoutRepeatNew takes its
' sorted height breakpoints from GetHeight. The three volume functions share the ByRef
' colPoleSolid collection: the column step starts it, and the beam and floor steps subtract what
' is already in it before intersecting, then append their own pieces. Revit lengths in feet are
' scaled by 304.8 to millimetres.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports GraphicsMathLib
Imports CadLib

Imports CptLib
Imports CPTCalc.CalcGeometry3D

Partial Public Class BaseGraphy

    ''' <summary>
    ''' Splits the overlap between curOverObj and the objects in ObjParam into pieces, one per
    ''' closed plan region and run of height bands, each tagged with the id of a single owning
    ''' object. All outlines are drawn into one block set and closed regions are found. A region is
    ''' kept only when an interior point lies inside curOverObj, and then only candidates that also
    ''' contain and overlap it compete for it.
    ''' </summary>
    Public Sub GetOverObjWithoutRepeatNew(curOverObj As OverObjClass, colClassname1 As Collection, colClassname2 As Collection, colClassname3 As Collection _
                                          , colClassname4 As Collection, colClassname5 As Collection, ObjParam As List(Of OverObjClass), ByRef reObjParam As List(Of OverObjClass))
        ' With nothing to compare against, the method returns before reObjParam is reassigned, so
        ' the caller keeps whatever list it passed in.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Return
        ' Breakpoints come back sorted from highest to lowest and lie only within the current
        ' object's range, so each consecutive pair below is a band with its top first.
        Dim arrUpDownHeight As Double() = GetHeight(curOverObj, ObjParam)
        GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99)

        ' The current object is drawn first, then every candidate, so the region search sees all
        ' outlines together.
        Dim blockInfoDic As New GraphicsBlockDataClass
        blockInfoDic.DrawObj(curOverObj.obj, curOverObj.id)
        For Each nextOverObj In ObjParam
            blockInfoDic.DrawObj(nextOverObj.obj, nextOverObj.id)
        Next

        '        获取相交的图元
        reObjParam = New List(Of OverObjClass)

        '      去除重复的图元
        Dim cls As New CloseClassNew
        Dim allClose As Collection() = Nothing

        blockInfoDic.DelSameObj()

        ' SetData hands the key list and block dictionary to the region search; allClose stays
        ' Nothing when no region is found, which skips the whole loop.
        cls.SetData(blockInfoDic.Tkeylist, blockInfoDic.BlockInfoDic)
        cls.GetAllClose(allClose)

        If allClose IsNot Nothing Then
            For i = 0 To allClose.Length - 1
                Dim curUnionBlock As UnionBlock = Nothing
                Dim curElemId As Integer = 0
                ' Each closed region becomes one union block with a point inside it; visibility of
                ' that point serves as the containment test for the current object and for every
                ' candidate.
                cls.UnionPsToUnion(allClose(i), curUnionBlock)
                Dim tempPt = LayerObjectClass.GetUnionIntPt(curUnionBlock)
                If LayerObjectClass.IsVisible(curOverObj.obj, tempPt) Then
                    Dim ParamGraphy As OverObjClass() = Nothing

                    For Each curGraphBlock In ObjParam
                        ' A candidate qualifies only when the region lies fully inside it and it
                        ' either matches the region per IsSamegjGraphy or overlaps it per
                        ' IsOverGraphy1. Qualifying candidates keep their ObjParam order, which
                        ' later decides ties.
                        If LayerObjectClass.IsVisible(curGraphBlock.obj, tempPt) AndAlso LayerObjectClass.IsFullContain(curGraphBlock.obj, curUnionBlock) Then
                            If LayerObjectClass.IsSamegjGraphy(curGraphBlock.obj, curUnionBlock) _
                               OrElse OverlayClass.IsOverGraphy1(curGraphBlock.obj, curUnionBlock) Then
                                ' The array grows by one slot for each qualifying candidate.
                                If ParamGraphy Is Nothing Then
                                    Array.Resize(ParamGraphy, 1)
                                Else
                                    Array.Resize(ParamGraphy, ParamGraphy.Length + 1)
                                End If
                                ParamGraphy(ParamGraphy.Length - 1) = curGraphBlock
                            End If
                        End If
                    Next

                    ' Regions covered by no candidate produce no output.
                    If ParamGraphy Is Nothing Then Continue For

                    ' Keyed by the winning candidate's index in ParamGraphy, so the bands one
                    ' candidate wins are grouped together and can be merged.
                    Dim dic As New Dictionary(Of Integer, List(Of OverObjClass))
                    For j = 0 To arrUpDownHeight.Count - 2
                        ' Stored as Integer, so the Double breakpoints are rounded to whole
                        ' numbers here and compared as whole numbers below.
                        Dim upHeight As Integer = arrUpDownHeight(j)
                        Dim downHeight As Integer = arrUpDownHeight(j + 1)

                        ' miniIndex holds the priority level of the best class match so far (1 to
                        ' 5, lower wins); Integer.MaxValue means no match yet.
                        Dim flag As Boolean = False
                        Dim miniIndex As Integer = Integer.MaxValue
                        Dim curSelIndex As Integer = -1
                        curElemId = 0
                        For m = 0 To ParamGraphy.Length - 1
                            Dim x1 As OverObjClass = ParamGraphy(m)

                            Dim dpArea As Double = 0.0

                            ' Only candidates whose own height range crosses this band with a
                            ' positive dpArea can win it.
                            If IsCross(upHeight, downHeight, x1.upHeight, x1.downHeight, dpArea) AndAlso dpArea > 0 Then
                                flag = True

                                ' The class name is read from the element's ConstUserObjectClass
                                ' parameter. An empty name skips the priority lists and leaves
                                ' only the fallback below.
                                Dim curName As String = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(x1.id)), m_doc,
                                                                                              RevitLib.CptPara.ConstUserObjectClass)
                                If curName.Length > 0 Then

                                    ' A name in list 1 wins at once and ends the search. Names in
                                    ' lists 2 to 5 replace the current choice only when their
                                    ' level beats the best so far, so the earliest candidate at
                                    ' the best level wins. Lists are tested in order, so a name in
                                    ' several lists counts at the lowest-numbered one. Example: A
                                    ' in list 3 then B in list 2 gives B; A and B both in list 2
                                    ' gives A.
                                    If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(curName) Then
                                        curElemId = x1.id
                                        miniIndex = 1
                                        curSelIndex = m
                                        Exit For
                                    ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(curName) Then
                                        If miniIndex > 2 Then
                                            curElemId = x1.id
                                            miniIndex = 2
                                            curSelIndex = m
                                        End If
                                    ElseIf colClassname3 IsNot Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(curName) Then
                                        If miniIndex > 3 Then
                                            curElemId = x1.id
                                            miniIndex = 3
                                            curSelIndex = m
                                        End If
                                    ElseIf colClassname4 IsNot Nothing AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(curName) Then
                                        If miniIndex > 4 Then
                                            curElemId = x1.id
                                            miniIndex = 4
                                            curSelIndex = m
                                        End If
                                    ElseIf colClassname5 IsNot Nothing AndAlso colClassname5.Count > 0 AndAlso colClassname5.Contains(curName) Then
                                        If miniIndex > 5 Then
                                            curElemId = x1.id
                                            miniIndex = 5
                                            curSelIndex = m
                                        End If
                                    End If
                                End If

                                ' With no class match yet, the first crossing candidate is chosen.
                                ' A later class match still replaces it, because miniIndex is
                                ' still Integer.MaxValue.
                                If curElemId = 0 Then
                                    curElemId = x1.id
                                    curSelIndex = m
                                End If

                            End If
                        Next

                        ' flag and curSelIndex are set together, so a band with no crossing
                        ' candidate adds nothing.
                        If flag AndAlso curSelIndex <> -1 Then
                            ' When the winner already owns a piece ending exactly at this band's
                            ' top, that piece is stretched down to this band's bottom instead of a
                            ' new one being added. Example: breakpoints 3000, 2000, 1000, 0 with
                            ' winners A, A, B give A one piece 3000 to 1000. Winners A, B, A
                            ' instead give A two pieces, 3000 to 2000 and 1000 to 0.
                            If dic.ContainsKey(curSelIndex) Then
                                Dim tempList = dic.Item(curSelIndex)
                                Dim isExist As Boolean = False
                                For k = 0 To tempList.Count - 1
                                    If tempList(k).downHeight = upHeight Then
                                        tempList(k).downHeight = downHeight
                                        isExist = True
                                        Exit For
                                    End If
                                Next
                                If Not isExist Then
                                    ' Each piece carries the region outline rather than the
                                    ' winner's own outline, together with the winner's element id
                                    ' and the band bounds.
                                    Dim kk As New OverObjClass
                                    kk.obj = curUnionBlock
                                    kk.id = curElemId
                                    kk.upHeight = upHeight
                                    kk.downHeight = downHeight
                                    tempList.Add(kk)
                                End If
                            Else
                                Dim tempList As New List(Of OverObjClass)
                                Dim kk As New OverObjClass
                                kk.obj = curUnionBlock
                                kk.id = curElemId
                                kk.upHeight = upHeight
                                kk.downHeight = downHeight
                                tempList.Add(kk)
                                dic.Add(curSelIndex, tempList)
                            End If
                        End If
                    Next

                    For Each x In dic.Values
                        For Each xx In x
                            reObjParam.Add(xx)
                        Next
                    Next

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the distinct height breakpoints for the current object: its own top and bottom, plus
    ''' each other object's top or bottom that falls within that range, bounds included, sorted from
    ''' highest to lowest. Example: current 3000/0 with others 4000/2000 and 1500/-500 gives 3000,
    ''' 2000, 1500, 0, because 4000 and -500 lie outside and are dropped.
    ''' </summary>
    Public Function GetHeight(curOverObj As OverObjClass, colLevelGraphy As List(Of OverObjClass)) As Double()
        Dim arrHeight As Double() = Nothing
        ReDim arrHeight(1)
        arrHeight(0) = curOverObj.upHeight
        arrHeight(1) = curOverObj.downHeight

        For Each aa In colLevelGraphy
            If arrHeight Is Nothing Then
                ReDim arrHeight(1)
                arrHeight(0) = aa.upHeight
                arrHeight(1) = aa.downHeight
            Else

                Dim isExistUpHeight As Boolean = False
                Dim isExistDownHeight As Boolean = False
                ' A value outside the current range is flagged as already present, so it is not
                ' added.
                If aa.upHeight > curOverObj.upHeight Or aa.upHeight < curOverObj.downHeight Then isExistUpHeight = True
                If aa.downHeight > curOverObj.upHeight Or aa.downHeight < curOverObj.downHeight Then isExistDownHeight = True

                ' The scan stops early once both values are known to be present or excluded.
                For Each ab In arrHeight
                    If isExistUpHeight AndAlso isExistDownHeight Then Exit For
                    If ab = aa.upHeight Then isExistUpHeight = True
                    If ab = aa.downHeight Then isExistDownHeight = True
                Next

                If isExistUpHeight = False Then
                    ' ReDim Preserve with the old length as the new upper bound grows the array by
                    ' one slot, which then receives the value.
                    ReDim Preserve arrHeight(arrHeight.Length)
                    arrHeight(arrHeight.Length - 1) = aa.upHeight
                End If
                If isExistDownHeight = False Then
                    ReDim Preserve arrHeight(arrHeight.Length)
                    arrHeight(arrHeight.Length - 1) = aa.downHeight
                End If
            End If
        Next

        '清除重复的
        Dim arrList As ArrayList = New ArrayList '创建集合
        Dim arrReturn As Double() = Nothing

        ' A second pass keeps the first occurrence of each exact value; this also covers an object
        ' whose top equals its bottom, which is stored twice at the start.
        If Not arrHeight Is Nothing Then
            For i As Integer = 0 To arrHeight.Length - 1
                If Not arrList.Contains(arrHeight(i)) Then
                    arrList.Add(arrHeight(i))  '循环添加数组到集合
                    If arrReturn Is Nothing Then
                        ReDim arrReturn(0)
                    Else
                        ReDim Preserve arrReturn(arrReturn.Length)
                    End If
                    arrReturn(arrReturn.Length - 1) = arrHeight(i)
                End If
            Next
        End If

        arrHeight = arrReturn

        '排序下
        If Not arrHeight Is Nothing Then
            ' Exchange sort in descending order, so index 0 is the highest breakpoint and the
            ' caller's pairs (j, j+1) read top then bottom.
            For i = 0 To arrHeight.Length - 2
                For j = i + 1 To arrHeight.Length - 1
                    Dim temp As Double = Nothing
                    If arrHeight(i) < arrHeight(j) Then
                        temp = arrHeight(i)
                        arrHeight(i) = arrHeight(j)
                        arrHeight(j) = temp
                    End If
                Next
            Next
        End If

        Return arrHeight
    End Function

    ''' <summary>
    ''' Returns the volume, in cubic millimetres, of the parts of unionSolid shared with the solids
    ''' in colCrossKQZ, and starts colPoleSolid with those parts so the beam and floor steps can
    ''' exclude them. When isDeduction is False, colPoleSolid is still reset to empty, so those
    ''' later steps intersect the whole solid.
    ''' </summary>
    Public Function GetPolygonPoleVolume(unionSolid As Solid, colCrossKQZ As Collection, isDeduction As Boolean, ByRef colPoleSolid As Collection) As Double
        Dim sum As Double = 0
        colPoleSolid = New Collection
        If Not isDeduction Then Return 0

        Dim colSolid As Collection = Intersect.GetSolidIntersectSolid(unionSolid, colCrossKQZ)
        If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0

        For Each curSolid As Solid In colSolid
            ' Pieces of 0.01 cubic feet or less are ignored. Multiplying by 304.8 three times
            ' converts cubic feet to cubic millimetres, so one cubic foot becomes about
            ' 28,316,846.6.
            If Not curSolid Is Nothing AndAlso curSolid.Volume > 0.01 Then
                sum += curSolid.Volume * 304.8 * 304.8 * 304.8
                colPoleSolid.Add(curSolid)
            End If
        Next

        Return sum
    End Function

    ''' <summary>
    ''' Returns the beam volume inside unionSolid in cubic millimetres, excluding whatever is
    ''' already in colPoleSolid, and records the beam pieces in both colGirderSolid and
    ''' colPoleSolid. With no beams, it returns before colGirderSolid is reset, so the caller's
    ''' collection is left as it was.
    ''' </summary>
    Public Function GetPolygonGirderVolume(unionSolid As Solid, isDeduction As Boolean, ByRef colPoleSolid As Collection, colGirder As Collection, ByRef colGirderSolid As Collection) As Double
        Dim sum As Double = 0
        If colGirder Is Nothing OrElse colGirder.Count = 0 Then Return 0

        colGirderSolid = New Collection
        If Not isDeduction Then Return 0

        ' If nothing has been deducted yet, beams are intersected with the whole solid. Otherwise
        ' the deducted solids are subtracted first, and a remainder under 0.01 cubic feet means
        ' nothing is left to deduct.
        If colPoleSolid Is Nothing OrElse colPoleSolid.Count = 0 Then
            colPoleSolid = New Collection
            Dim colSolid As Collection = Intersect.GetSolidIntersectSolid(unionSolid, colGirder)
            If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0
            ' No minimum volume is applied in this step, so every intersection piece is counted.
            For Each curSolid As Solid In colSolid
                colGirderSolid.Add(curSolid)
                colPoleSolid.Add(curSolid)
                sum += curSolid.Volume * 304.8 * 304.8 * 304.8
            Next
        Else
            Dim curFaceSolid As Solid = Intersect.GetDifferenceSolid(unionSolid, colPoleSolid)
            If curFaceSolid Is Nothing OrElse curFaceSolid.Volume < 0.01 Then Return 0

            Dim colSolid As Collection = Intersect.GetSolidIntersectSolid(curFaceSolid, colGirder)
            If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0

            For Each curSolid As Solid In colSolid
                colGirderSolid.Add(curSolid)
                colPoleSolid.Add(curSolid)
                sum += curSolid.Volume * 304.8 * 304.8 * 304.8
            Next
        End If

        Return sum
    End Function

    ''' <summary>
    ''' Follows the same pattern for floors, but has no isDeduction check, so the floor volume is
    ''' computed whenever floors are given. The floor pieces also join colPoleSolid, so any step
    ''' that reads it afterwards excludes them.
    ''' </summary>
    Public Function GetPolygonBoardVolume(unionSolid As Solid, colFloor As Collection, isDeduction As Boolean, ByRef colPoleSolid As Collection, ByRef colFloorSolid As Collection) As Double
        Dim sum As Double = 0
        If colFloor Is Nothing OrElse colFloor.Count = 0 Then Return 0
        colFloorSolid = New Collection
        If colPoleSolid Is Nothing OrElse colPoleSolid.Count = 0 Then
            colPoleSolid = New Collection
            Dim colSolid As Collection = Intersect.GetSolidIntersectSolid(unionSolid, colFloor)
            If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0
            For Each curSolid As Solid In colSolid
                If Not curSolid Is Nothing AndAlso curSolid.Volume > 0.01 Then
                    colPoleSolid.Add(curSolid)
                    colFloorSolid.Add(curSolid)
                    sum += curSolid.Volume * 304.8 * 304.8 * 304.8
                End If
            Next
        Else
            Dim curFaceSolid As Solid = Intersect.GetDifferenceSolid(unionSolid, colPoleSolid)
            If curFaceSolid Is Nothing OrElse curFaceSolid.Volume < 0.01 Then Return 0
            Dim colSolid As Collection = Intersect.GetSolidIntersectSolid(curFaceSolid, colFloor)
            If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0
            For Each curSolid As Solid In colSolid
                ' Not < 0.01 keeps pieces of exactly 0.01, whereas the first branch needs more
                ' than 0.01.
                If Not curSolid Is Nothing AndAlso Not curSolid.Volume < 0.01 Then
                    colPoleSolid.Add(curSolid)
                    colFloorSolid.Add(curSolid)
                    sum += curSolid.Volume * 304.8 * 304.8 * 304.8
                End If
            Next
        End If

        Return sum
    End Function

    ''' <summary>
    ''' Sums the overlap area between each face in colFace and every coplanar face of the solids in
    ''' colSolid, with both faces projected to 2D graphics blocks; the result measures how much of
    ''' each face the solids cover.
    ''' </summary>
    Public Function GetPolygonOverlayMouldArea(elem As Element, colFace As Collection, colSolid As Collection) As Double

        If colFace Is Nothing OrElse colFace.Count = 0 Then Return 0
        If colSolid Is Nothing OrElse colSolid.Count = 0 Then Return 0

        Dim sum As Double = 0

        Dim arrGraphys As GraphicsBlock() = Nothing

        For Each curFace As Autodesk.Revit.DB.Face In colFace
            '将Face转换成GraphicsBlock
            Dim faceGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(curFace)
            If faceGraphy Is Nothing Then Continue For

            For Each curSolid As Autodesk.Revit.DB.Solid In colSolid
                If curSolid Is Nothing Then Continue For
                ' Solids with near-zero volume or no faces are skipped.
                If Math.Abs(curSolid.Volume) < PRECISION OrElse curSolid.Faces.Size = 0 Then Continue For

                For Each nextFace As Face In curSolid.Faces
                    '判断curFace与nextFace是否共面
                    If CalcGeometry3D.IsCoplanar(curFace, nextFace) Then
                        '将nextFace转换成GraphicsBlock
                        Try
                            ' Only faces coplanar with curFace reach this point. An exception
                            ' while projecting or overlaying one face pair is caught, and the loop
                            ' moves on to the next face.
                            Dim nextFaceGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(nextFace)
                            If nextFaceGraphy Is Nothing Then Continue For
                            '将union及提取的块与classgraph求交
                            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, faceGraphy, nextFaceGraphy, arrGraphys)
                            If arrGraphys Is Nothing Then Continue For
                            ' Each overlap piece adds its CalcArea, so a face touching several
                            ' coplanar solid faces is counted once per overlap.
                            For Each CurGraphy As GraphicsBlock In arrGraphys
                                sum += CurGraphy.CalcArea
                            Next
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Next


        Next

        Return sum
    End Function

    ''' <summary>
    ''' Returns the elements joined to curElem by Join Geometry whose runtime type is exactly
    ''' classtype (a subclass does not match) and whose category is blc. An empty list, not Nothing,
    ''' is returned when none match.
    ''' </summary>
    Public Shared Function GetCurrJoinedElement(doc As Document, curElem As Element, classtype As Type, blc As BuiltInCategory) As List(Of Element)
        Dim colJoinedElemIds As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, curElem)
        Dim colInterelem As List(Of Element) = New List(Of Element)
        If Not colJoinedElemIds Is Nothing Then
            For Each curElemId As ElementId In colJoinedElemIds
                If classtype.Equals(doc.GetElement(curElemId).GetType()) _
                   AndAlso doc.GetElement(curElemId).Category.Id.IntegerValue = blc Then
                    colInterelem.Add(doc.GetElement(curElemId))
                End If
            Next
        End If
        Return colInterelem
    End Function

    ''' <summary>
    ''' Combines two sources. The first is elements of classtype in either category whose geometry
    ''' intersects element, found by a collector that excludes element itself. The second is
    ''' elements joined to element in either category, whatever their type. The joined elements come
    ''' first, and the two lists are appended as they are.
    ''' </summary>
    Public Shared Function GetAllLinkElementWithTwoCategory(doc As Document, classtype As Type, category1 As BuiltInCategory,
                                                            category2 As BuiltInCategory, element As Element) As List(Of Element)
        Dim colInterElems As IList(Of Element) = Nothing
        Dim fliter As ElementIntersectsElementFilter = New ElementIntersectsElementFilter(element, False)
        Dim fliter1 As ElementCategoryFilter = New ElementCategoryFilter(category1)
        Dim fliter2 As ElementCategoryFilter = New ElementCategoryFilter(category2)
        Dim fliter3 As LogicalOrFilter = New LogicalOrFilter(fliter1, fliter2)
        Dim fliter4 As LogicalAndFilter = New LogicalAndFilter(fliter, fliter3)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        collector.OfClass(classtype).WherePasses(fliter4)
        Dim ids As List(Of ElementId) = New List(Of ElementId)
        ids.Add(element.Id)
        colInterElems = collector.Excluding(ids).ToElements()

        Dim cjoin As List(Of Element) = GetJoinedElementWithTwoCategory(doc, element, category1, category2)
        ' When either list is empty, the other is returned as it is; when both have items, cjoin
        ' is extended in place and returned.
        If colInterElems Is Nothing OrElse colInterElems.Count = 0 Then
            Return cjoin
        Else
            If cjoin Is Nothing OrElse cjoin.Count = 0 Then
                Return colInterElems
            Else
                For Each x In colInterElems
                    cjoin.Add(x)
                Next
                Return cjoin
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the elements joined to curElem whose category is either given category, whatever
    ''' their type; an empty list is returned when there are none.
    ''' </summary>
    Public Shared Function GetJoinedElementWithTwoCategory(doc As Document, curElem As Element, category1 As BuiltInCategory,
                                                           category2 As BuiltInCategory) As List(Of Element)
        Dim colJoinedElemIds As ICollection(Of ElementId) = JoinGeometryUtils.GetJoinedElements(doc, curElem)
        Dim colInterelem As List(Of Element) = New List(Of Element)
        If Not colJoinedElemIds Is Nothing Then
            For Each curElemId As ElementId In colJoinedElemIds
                Dim catid As BuiltInCategory = doc.GetElement(curElemId).Category.Id.IntegerValue
                If catid = category1 OrElse catid = category2 Then
                    colInterelem.Add(doc.GetElement(curElemId))
                End If
            Next
        End If
        Return colInterelem
    End Function

    ''' <summary>
    ''' Logs a failure line only for a whole-project run: nothing is recorded when colErrorCpt is
    ''' empty or when a single component or selected components are being calculated. The line gives
    ''' the element name, its integer id, the calculation item and each failed expression id
    ''' followed by a comma, so ids 12 and 15 end it with "12,15,".
    ''' </summary>
    Public Sub AddErrorInfo(curEle As Element, colErrorCpt As Collection, calcItem As String)
        If colErrorCpt.Count > 0 AndAlso Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
            Dim curString As String = "构件名称：" & curEle.Name.ToString() & ",构件ID:" & curEle.Id.IntegerValue.ToString() & ",计算项目：" & calcItem & ",未计算成功表达式:"
            For Each curId As Integer In colErrorCpt
                curString += curId.ToString() & ","
            Next
            projCalcErrorString.Add(curString)
        End If
    End Sub

    ''' <summary>
    ''' Builds the plan outline of a point-located element. The location point is converted from
    ''' feet to millimetres and the rotation from radians to degrees (π/2 gives 90), then passed to
    ''' GetAreaObj with the given width and height. The element's Location must be a LocationPoint
    ''' for the assignment to succeed.
    ''' </summary>
    Public Function ConstructPoleAreaObj(ByVal curEle As Element, width As Double, height As Double) As GraphicsBlock
        Dim loc As LocationPoint = curEle.Location
        Return GetAreaObj(New PointDouble(loc.Point.X * 304.8, loc.Point.Y * 304.8), loc.Rotation / Math.PI * 180, width,
                          height)
    End Function

End Class
