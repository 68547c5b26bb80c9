' Measures how much of the element's two side faces is covered by crossing poles and walls, and
' splits that covered area into pole area and wall area. The routine first gathers the crossing
' footprints and cuts each side line against them. It then groups the cut pieces by elevation,
' passes each group to GetOrderObjParamByPole, and multiplies each returned piece's length by its
' vertical overlap with the element. Footprints that reach the element's bottom are also
' collected, so that, when asked, their area measured against the girder outline can be added as
' well. Every counted id lands once in col3DCheckId.
Imports System.Collections.Generic
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.Elements
Imports CPTCalc.LBQHJDClass
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Results accumulate into the ByRef arguments, so poleArea, wallArea, poleObjs and
    ''' col3DCheckId keep whatever the caller passed in and grow from there. col3DCheckId is used
    ''' without a null check, so it must already exist. sideLineGraphys needs at least two entries,
    ''' the first and second side lines, or nothing is computed. objParam receives every accepted
    ''' footprint, while objParam1 and objParam2 receive pole footprints reaching the bottom plus
    ''' walls per piece cut from side one or side two.
    ''' </summary>
    Private Sub CalcModulePoleWallArea(elem As Element, GriderMidLine As GraphicsBlock, sideLineGraphys() As GraphicsBlock, _
                                       girderAreaGraphy As GraphicsBlock, isAddBottom As Boolean, colCrossKQZ As Collection, _
                                       colCrossWall As Collection, ByRef poleObjs() As GraphicsBlock, ByRef poleArea As Double, _
                                       ByRef wallArea As Double, ByRef objParam As Collection, ByRef objParam1 As Collection, _
                                       ByRef objParam2 As Collection, ByRef col3DCheckId As Collection)
        ' Created only when missing, so the caller can pass Nothing or an existing collection to
        ' keep appending to.
        If objParam Is Nothing Then objParam = New Collection
        If objParam1 Is Nothing Then objParam1 = New Collection
        If objParam2 Is Nothing Then objParam2 = New Collection
        ' Proceeds only when at least one of the crossing-pole or crossing-wall collections has
        ' members; with both empty or Nothing, every output stays as it was passed in.
        If Not (colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0) OrElse Not (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            Dim curJzUpHeight As Integer = 0
            Dim curJzDownHeight As Integer = 0
            ' Vertical range of the element itself; every crossing test below compares against
            ' this pair, and curJzDownHeight alone decides which footprints count for the bottom
            ' face.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, curJzDownHeight, curJzUpHeight)
            Dim UD As Double = 0
            Dim D As Double = 0
            ' Of these two values only D is read further down, as the depth handed to IsAnGirder
            ' for walls parallel to the girder midline.
            MemoryProperDataClass.GetGriderHeight(m_doc, elem, UD, D, m_app)
            ' The two side lines are cut separately: pieces from the first go to totalls and
            ' objParam1, pieces from the second to totalls2 and objParam2.
            If sideLineGraphys IsNot Nothing AndAlso sideLineGraphys.Length >= 2 Then
                Dim sidgraphy As GraphicsBlock = sideLineGraphys(0)
                Dim sidgraphy1 As GraphicsBlock = sideLineGraphys(1)
                ' objls collects the footprints whose height range reaches the element's bottom;
                ' only the bottom-area step at the end reads it.
                Dim objls As New Collection
                ' Reused as the output of every overlay call below, for poles and walls alike.
                Dim crossobjs As GraphicsBlock() = Nothing
                Dim totalls As Collection = New Collection
                Dim totalls1 As Collection = New Collection
                Dim totalls2 As Collection = New Collection
                If Not colCrossKQZ Is Nothing AndAlso colCrossKQZ.Count > 0 Then
                    For Each elest As Element In colCrossKQZ
                        Dim upHei As Integer = 0
                        Dim DownHei As Integer = 0
                        Dim len As Double = 0
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elest, upHei, DownHei)
                        ' A pole counts only when IsCross reports its height range crossing the
                        ' element's; the len returned here is not read, because the overlap is
                        ' taken again per piece later.
                        If IsCross(upHei, DownHei, curJzUpHeight, curJzDownHeight, len) Then
                            Dim poleObj As GraphicsBlock = Nothing
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elest, poleObj)
                            If Not poleObj Is Nothing Then
                                ' Pieces of the first side line lying over the pole footprint
                                ' become LevelLineGraphy entries that carry the pole's heights and
                                ' element, so the later grouping by elevation and the id lookup
                                ' work per piece.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidgraphy, poleObj, crossobjs)
                                If Not crossobjs Is Nothing Then
                                    For Each obj As GraphicsBlock In crossobjs
                                        Dim obj1 As New LevelLineGraphy
                                        obj1.lineGraphy = obj
                                        obj1.upheight = upHei
                                        obj1.downheight = DownHei
                                        obj1.elem = elest
                                        totalls.Add(obj1)
                                    Next
                                End If
                                ' The same pole footprint is now cut with the second side line,
                                ' and the pieces go to totalls2; this call overwrites crossobjs.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidgraphy1, poleObj, crossobjs)
                                If Not crossobjs Is Nothing Then
                                    For Each obj As GraphicsBlock In crossobjs
                                        Dim obj1 As New LevelLineGraphy
                                        obj1.lineGraphy = obj
                                        obj1.upheight = upHei
                                        obj1.downheight = DownHei
                                        obj1.elem = elest
                                        totalls2.Add(obj1)
                                    Next
                                End If
                                ' Keeps the pole when its range spans the element's bottom,
                                ' meaning DownHei is at most and upHei at least curJzDownHeight
                                ' within 0.00001. With curJzDownHeight 3000, a pole from 0 to 3500
                                ' passes, while one from 3200 to 4000 fails because 3200 - 3000 >
                                ' 0.00001.
                                If Not (DownHei - curJzDownHeight > 0.00001 OrElse curJzDownHeight - upHei > 0.00001) Then
                                    Dim overObj As New OverObjClass
                                    overObj.obj = poleObj
                                    overObj.id = elest.Id.IntegerValue()
                                    overObj.upHeight = upHei
                                    overObj.downHeight = DownHei
                                    ' Priority 1 marks pole footprints; wall outlines get priority
                                    ' 2 further down.
                                    overObj.priority = 1
                                    objls.Add(overObj)
                                    objParam.Add(overObj)
                                    objParam1.Add(overObj)
                                    objParam2.Add(overObj)
                                    ' poleObjs grows by one slot per accepted footprint, and ReDim
                                    ' Preserve keeps the earlier entries, so the array holds poles
                                    ' first, then walls, in the order they were accepted.
                                    If poleObjs Is Nothing Then
                                        ReDim poleObjs(0)
                                    Else
                                        ReDim Preserve poleObjs(poleObjs.Length)
                                    End If
                                    poleObjs(poleObjs.Length - 1) = poleObj
                                End If
                            End If
                        End If
                    Next
                End If
                ' Judgement supplies IsTWall, which filters the neighbours used to extend each
                ' wall's midline.
                Dim jduo As New Judgement
                If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                    For Each elest As Element In colCrossWall
                        ' Members of colCrossWall that are not Wall instances are passed over.
                        If TypeOf elest Is Wall Then
                            Dim upHei As Integer = 0
                            Dim DownHei As Integer = 0
                            MemoryProperDataClass.GetWallAbsoluteUDHeight(elest.Document, elest, upHei, DownHei)
                            Dim len As Integer = 0
                            ' The argument order is the reverse of the pole test: the element's
                            ' own heights come first here.
                            If IsCross(curJzUpHeight, curJzDownHeight, upHei, DownHei, len) Then
                                Dim MidLine As GraphicsBlock = GetWallMidlineObj(elest)
                                Dim exdelim2 As New Collection
                                Dim allelijson As List(Of Element) = Nothing
                                ' When only one or a few components are being calculated,
                                ' neighbours come from GetIntersectElementWithoutExpend restricted
                                ' to walls; otherwise they come from GetAllIntersectElemInBox.
                                If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                                    allelijson = Intersect.GetIntersectElementWithoutExpend(m_doc, elest, GetType(Wall), BuiltInCategory.OST_Walls)
                                Else
                                    allelijson = Intersect.GetAllIntersectElemInBox(elest.Document, elest, False, False, False)
                                End If
                                If Not allelijson Is Nothing Then
                                    For Each elei As Element In allelijson
                                        ' Only neighbours accepted by IsTWall are passed on to
                                        ' lengthen the midline.
                                        If Not jduo.IsTWall(m_doc, elei) Then Continue For
                                        exdelim2.Add(elei)
                                    Next
                                End If
                                ' If the extended midline comes back as Nothing, the wall is
                                ' dropped entirely and adds nothing to any output.
                                MidLine = GetExtendWallLocation(MidLine, elest, exdelim2)
                                If Not MidLine Is Nothing Then
                                    Dim plythk As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elest)
                                    ' GetAreaObj receives half of the thickness from
                                    ' GetWallPlyByType; for a thickness of 200, it receives 100.
                                    Dim areaobj As GraphicsBlock = GetAreaObj(MidLine, plythk / 2)
                                    If Not areaobj Is Nothing Then
                                        Dim isCalgir As Boolean = False
                                        Dim addLine As Boolean = False
                                        Dim betGir As GraphicsBlock() = Nothing
                                        ' Both branches set isCalgir, so every wall with an
                                        ' outline is cut against the side lines; parallelism only
                                        ' decides addLine.
                                        If LayerObjectClass.IsParallelObj(GriderMidLine, MidLine) Then
                                            isCalgir = True
                                            ' Assigning the Double thickness to an Integer rounds
                                            ' it to a whole number before IsAnGirder sees it.
                                            Dim plyhts As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, elest)
                                            ' addLine is set only for a parallel wall that
                                            ' IsAnGirder rejects against the girder midline and
                                            ' the depth D.
                                            If Not IsAnGirder(MidLine, plyhts, GriderMidLine, D) Then addLine = True
                                        Else
                                            isCalgir = True
                                        End If
                                        Dim overObj As New OverObjClass
                                        overObj.obj = areaobj
                                        overObj.id = elest.Id.IntegerValue()
                                        overObj.upHeight = upHei
                                        overObj.downHeight = DownHei
                                        overObj.priority = 2
                                        ' Every wall outline built here is added to objParam,
                                        ' whether or not it cuts either side line.
                                        objParam.Add(overObj)
                                        If isCalgir Then
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidgraphy, areaobj, crossobjs)
                                            If Not crossobjs Is Nothing Then
                                                ' When addLine is set and the wall outline overlaps
                                                ' the girder outline, pieces lying on the outline's
                                                ' own path are filtered; in every other case all
                                                ' pieces are kept.
                                                If addLine AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaobj, girderAreaGraphy) Then
                                                    For Each cpobj As GraphicsBlock In crossobjs
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(areaobj, cpobj) Then
                                                            ' A piece on the path survives only if it crosses
                                                            ' some segment of betGir with positive length;
                                                            ' betGir stays Nothing within this method, so each
                                                            ' on-path piece reaches the Else branch and is
                                                            ' skipped.
                                                            If Not betGir Is Nothing AndAlso betGir.Length > 0 Then
                                                                Dim findgir1 As Boolean = True
                                                                For Each vbgir As GraphicsBlock In betGir
                                                                    If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(cpobj, vbgir) > 0 Then
                                                                        findgir1 = False
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If findgir1 Then
                                                                    Continue For
                                                                End If
                                                            Else
                                                                Continue For
                                                            End If
                                                        End If
                                                        Dim obj1 As New LevelLineGraphy
                                                        obj1.lineGraphy = cpobj
                                                        obj1.upheight = upHei
                                                        obj1.downheight = DownHei
                                                        obj1.elem = elest
                                                        totalls.Add(obj1)
                                                        ' overObj is added once per kept piece, so a wall
                                                        ' cut into several pieces appears several times in
                                                        ' objParam1.
                                                        objParam1.Add(overObj)
                                                    Next
                                                Else
                                                    ' Without the filter, every piece of the first side
                                                    ' line over the wall outline is kept.
                                                    For Each cpobj As GraphicsBlock In crossobjs
                                                        Dim obj1 As New LevelLineGraphy
                                                        obj1.lineGraphy = cpobj
                                                        obj1.upheight = upHei
                                                        obj1.downheight = DownHei
                                                        obj1.elem = elest
                                                        totalls.Add(obj1)
                                                        objParam1.Add(overObj)
                                                    Next
                                                End If
                                            End If
                                            ' Same filtering for the second side line, with the
                                            ' kept pieces feeding totalls2 and objParam2.
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidgraphy1, areaobj, crossobjs)
                                            If Not crossobjs Is Nothing Then
                                                If addLine AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaobj, girderAreaGraphy) Then
                                                    For Each cpobj As GraphicsBlock In crossobjs
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(areaobj, cpobj) Then
                                                            If Not betGir Is Nothing AndAlso betGir.Length > 0 Then
                                                                Dim findgir1 As Boolean = True
                                                                For Each vbgir As GraphicsBlock In betGir
                                                                    If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(cpobj, vbgir) > 0 Then
                                                                        findgir1 = False
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If findgir1 Then
                                                                    Continue For
                                                                End If
                                                            Else
                                                                Continue For
                                                            End If
                                                        End If
                                                        Dim obj1 As New LevelLineGraphy
                                                        obj1.lineGraphy = cpobj
                                                        obj1.upheight = upHei
                                                        obj1.downheight = DownHei
                                                        obj1.elem = elest
                                                        totalls2.Add(obj1)
                                                        objParam2.Add(overObj)
                                                    Next
                                                Else
                                                    For Each cpobj As GraphicsBlock In crossobjs
                                                        Dim obj1 As New LevelLineGraphy
                                                        obj1.lineGraphy = cpobj
                                                        obj1.upheight = upHei
                                                        obj1.downheight = DownHei
                                                        obj1.elem = elest
                                                        totalls2.Add(obj1)
                                                        objParam2.Add(overObj)
                                                    Next
                                                End If
                                            End If
                                        End If
                                        ' Same bottom-spanning test as for poles; wall outlines
                                        ' that pass join objls and poleObjs.
                                        If Not (DownHei - curJzDownHeight > 0.00001 OrElse curJzDownHeight - upHei > 0.00001) Then
                                            objls.Add(overObj)
                                            If poleObjs Is Nothing Then
                                                ReDim poleObjs(0)
                                            Else
                                                ReDim Preserve poleObjs(poleObjs.Length)
                                            End If
                                            poleObjs(poleObjs.Length - 1) = areaobj
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' OrderLineGraphysByElevation returns a collection of groups. Each non-empty group
                ' is flattened into four-value records (piece, up height, down height, element id)
                ' for GetOrderObjParamByPole.
                Dim totalls3 As Collection = OrderLineGraphysByElevation(totalls)
                If Not totalls3 Is Nothing Then
                    For Each calls As Collection In totalls3
                        If calls.Count = 0 Then Continue For
                        Dim calls2 As New Collection
                        For Each vest As LevelLineGraphy In calls
                            calls2.Add(vest.lineGraphy)
                            calls2.Add(vest.upheight)
                            calls2.Add(vest.downheight)
                            calls2.Add(vest.elem.Id.IntegerValue())
                        Next
                        Dim objparams As Collection = Nothing
                        ' The result uses the same four-value layout. It is read with Step 4 from
                        ' index 1 because Collection is 1-based: item i is the piece, i+1 and i+2
                        ' are the heights, and i+3 is the id.
                        GetOrderObjParamByPole(sidgraphy, calls2, objparams)
                        If Not objparams Is Nothing AndAlso objparams.Count > 0 Then
                            For i As Integer = 1 To objparams.Count Step 4
                                ' A DBNull or 0 id cannot name an element, so that record is
                                ' skipped before GetElement is reached.
                                If IsDBNull(objparams(i + 3)) OrElse objparams(i + 3) = 0 Then Continue For
                                Dim typs As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(objparams(i + 3)))), m_doc)
                                Dim curLen As Integer = 0
                                ' Records whose range does not cross the element's add nothing and
                                ' are not recorded.
                                If IsCross(curJzUpHeight, curJzDownHeight, CInt(objparams(i + 1)), CInt(objparams(i + 2)), curLen) Then
                                    ' The area is the piece length times curLen from IsCross; for
                                    ' example, a piece with CalcLen 600 and curLen 2800 adds
                                    ' 1,680,000.
                                    Dim Area As Double = CType(objparams(i), GraphicsBlock).CalcLen * curLen
                                    ' Class names in the first list add to poleArea and those in
                                    ' the second add to wallArea; any other class name adds to
                                    ' neither, but its id is still recorded below.
                                    If typs = "树木" OrElse typs = "RO_TREE" OrElse typs = "超宽" OrElse typs = "装饰柱" OrElse typs = "DKGL_ZSZ" OrElse typs = "DWQ_01" Then
                                        poleArea += Area
                                    ElseIf typs = "建筑面" OrElse typs = "NewC_JZM" Then
                                        wallArea += Area
                                    End If
                                    ' col3DCheckId is keyed by the id string, so each id is stored
                                    ' once even when it covers several pieces or both sides.
                                    If Not col3DCheckId.Contains(objparams(i + 3).ToString) Then
                                        col3DCheckId.Add(objparams(i + 3), objparams(i + 3).ToString)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' The second side line repeats the same grouping and summing over totalls2 against
                ' sidgraphy1.
                totalls3 = OrderLineGraphysByElevation(totalls2)
                If Not totalls3 Is Nothing Then
                    For Each calls As Collection In totalls3
                        If calls.Count = 0 Then Continue For
                        Dim calls2 As New Collection
                        For Each vest1 As LevelLineGraphy In calls
                            Dim vest As LevelLineGraphy = vest1
                            calls2.Add(vest.lineGraphy)
                            calls2.Add(vest.upheight)
                            calls2.Add(vest.downheight)
                            calls2.Add(vest.elem.Id.IntegerValue())
                        Next
                        Dim objparams As Collection = Nothing
                        GetOrderObjParamByPole(sidgraphy1, calls2, objparams)
                        If Not objparams Is Nothing AndAlso objparams.Count > 0 Then
                            For i As Integer = 1 To objparams.Count Step 4
                                If IsDBNull(objparams(i + 3)) OrElse objparams(i + 3) = 0 Then Continue For
                                Dim typs As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(objparams(i + 3)))), m_doc)
                                Dim curLen As Integer = 0
                                If IsCross(curJzUpHeight, curJzDownHeight, CInt(objparams(i + 1)), CInt(objparams(i + 2)), curLen) Then
                                    Dim Area As Double = CType(objparams(i), GraphicsBlock).CalcLen * curLen
                                    If typs = "树木" OrElse typs = "RO_TREE" OrElse typs = "超宽" OrElse typs = "装饰柱" OrElse typs = "DKGL_ZSZ" OrElse typs = "DWQ_01" Then
                                        poleArea += Area
                                    ElseIf typs = "建筑面" OrElse typs = "NewC_JZM" Then
                                        wallArea += Area
                                    End If
                                    If Not col3DCheckId.Contains(objparams(i + 3).ToString) Then
                                        col3DCheckId.Add(objparams(i + 3), objparams(i + 3).ToString)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' The bottom face is added only on request, and only when some footprint reached
                ' the element's bottom.
                If isAddBottom Then
                    If objls.Count > 0 Then
                        Dim girder As New OverObjClass
                        girder.obj = girderAreaGraphy
                        ' The girder record takes its id from curEle rather than elem, and its
                        ' heights from the element's own range.
                        girder.id = curEle.Id.IntegerValue()
                        girder.upHeight = curJzUpHeight
                        girder.downHeight = curJzDownHeight
                        Dim cls4 As Collection = Nothing
                        ' GetOverObjWithoutRepeat fills cls4 with the OverObjClass entries
                        ' measured against the girder record; each entry's CalcArea may be counted
                        ' below.
                        GetOverObjWithoutRepeat(girder, objls, cls4)
                        If Not cls4 Is Nothing AndAlso cls4.Count > 0 Then
                            For i As Integer = 1 To cls4.Count
                                Dim vest As OverObjClass = cls4(i)
                                Dim typs As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(vest.id)), m_doc)
                                ' An entry counts when curJzDownHeight lies strictly inside its
                                ' range or within 0.00001 of either end. For example, a bottom of
                                ' 3000 with an entry from 0 to 3000 counts through the upper-end
                                ' equality.
                                If ((curJzDownHeight > vest.downHeight AndAlso curJzDownHeight < vest.upHeight) OrElse (Math.Abs(curJzDownHeight - vest.downHeight) < 0.00001 OrElse Math.Abs(curJzDownHeight - vest.upHeight) < 0.00001)) Then
                                    ' Here the whole area of the returned object is added, rather
                                    ' than a length times a height, and the class name lists are
                                    ' the same as on the sides.
                                    If typs = "树木" OrElse typs = "RO_TREE" OrElse typs = "超宽" OrElse typs = "装饰柱" OrElse typs = "DKGL_ZSZ" OrElse typs = "DWQ_01" Then
                                        poleArea += vest.obj.CalcArea
                                    ElseIf typs = "建筑面" OrElse typs = "NewC_JZM" Then
                                        wallArea += vest.obj.CalcArea
                                    End If
                                    If Not col3DCheckId.Contains(vest.id.ToString) Then
                                        col3DCheckId.Add(vest.id, vest.id.ToString)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
