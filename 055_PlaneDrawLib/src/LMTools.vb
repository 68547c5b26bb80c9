' Builds annotated building elevations in Revit. The command opens a SelectLM form, and the shared
' helpers create an elevation view from the plan crop box, pick the outer walls and the windows,
' doors and openings on them, isolate what should stay visible, and add level, opening-height and
' grid dimensions plus tags. The helpers pass their work through parameters: HideIns fills the
' wall, window, door and opening id lists; leveldata sets XorY, maxnum and minnum and seeds
' elelist with levels; GetWinAndLevelRef appends detail lines for opening heights to elelist;
' CreateDimensionsTag turns elelist into dimension references. Most helpers start and commit their
' own Transaction, so they must be called while no other transaction is open, whereas
' SetElementOverrides and DrawGridTag start none and need one already open. Several methods read
' FuncIxreVik.PubModule.doc or doc.ActiveView rather than their parameters, so their results
' depend on that shared document and on whichever view is active.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so every document
''' change below is wrapped in a Transaction that the code starts itself.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class LMTools : Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' Hands the active document, UI document and command data to a new SelectLM form before
    ''' anything is shown, because the form works through those fields. The command returns
    ''' Succeeded on every path without waiting for the form.
    ''' </summary>
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim ele1 As Element = doc.GetElement(New Autodesk.Revit.DB.ElementId(1711112))
        Dim e2 As Autodesk.Revit.DB.Element = doc.GetElement(New Autodesk.Revit.DB.ElementId(1711108))
        Dim LM As New SelectLM
        LM.doc = doc
        LM.uiDoc = uiDoc
        LM.commandData = commandData

        Dim iptr As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        ' When PlanDrawPublicClass.IsFromOpen reports true for this form, nothing is shown;
        ' otherwise the form is shown modelessly, and the Revit main window handle, converted by
        ' Control.FromHandle, is passed as the owner argument.
        If PlanDrawPublicClass.IsFromOpen(LM) Then
        Else
            LM.Show(System.Windows.Forms.Control.FromHandle(iptr))
        End If
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    '隐藏构件(做视图用)
    Public Shared Function HideIns(ByVal doc As Document, ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByVal sv As Autodesk.Revit.DB.View, ByVal listLevel As List(Of Element), ByRef wallidlist As List(Of ElementId), ByVal winlist1 As List(Of ElementId), ByVal dolist1 As List(Of ElementId), ByVal oplist As List(Of ElementId), ByVal owalllist As List(Of ElementId), ByVal high As Double, ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Despite its name, hideidlist collects the elements that stay visible: it is passed to
        ' IsolateElementsTemporary, which hides everything else in sv, and that isolation is then
        ' made permanent. The checked child rows of node decide which groups join the list, and
        ' node.Id is passed to GetOutWall as the direction value, which GetOutWall compares with 0
        ' to 3. wallidlist, winlist1, dolist1, oplist and owalllist are filled for the caller, and
        ' the result is the isolated ids with grids and levels taken out.
        Dim hideidlist As New List(Of ElementId)
        Dim winlist As New List(Of ElementId)

        Dim doorlist As New List(Of ElementId)

        Dim oplist1 As New List(Of Autodesk.Revit.DB.ElementId)
        Dim eledoor As New List(Of ElementId)
        Dim nowalllist As New List(Of ElementId)


        Dim ListWall As New List(Of Element)

        Dim needlist As New List(Of String)


        Dim strlist As New List(Of String)

        ' Stretches the crop region of sv before anything is collected: its top edge goes to high
        ' + 0.5 and its bottom edge to -0.4, in internal feet. For high = 30, the crop then spans
        ' Z from -0.4 to 30.5.
        SetCropHL(doc, sv, high + 0.5, -0.4)
        ' Only checked child rows count, and column 0 holds the name that is matched against the
        ' fixed names below.
        For Each ele As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes

            If ele.Checked Then
                needlist.Add(ele.GetValue(0))
            End If

        Next

        ' All doors in the view are collected whether or not 门 is checked; the check only decides
        ' whether the doors kept later are isolated. Each handled name is moved from needlist to
        ' strlist, so GetNeed sees only the names that remain.
        eledoor.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "门", sv))
        If needlist.Contains("门") Then
            needlist.Remove("门")
            strlist.Add("门")
        End If
        ' doorlist holds the 门联窗 and 窗 instances; it is the window candidate list handed to
        ' SelectOutWin.
        doorlist.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "门联窗", sv))
        doorlist.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "窗", sv))
        If needlist.Contains("窗") Then
            needlist.Remove("窗")
            strlist.Add("窗")
        End If

        oplist1.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "洞", sv))
        If needlist.Contains("洞") Then
            needlist.Remove("洞")
            strlist.Add("洞")
        End If
        nowalllist.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "外墙面", sv))
        If needlist.Contains("外墙面") Then
            needlist.Remove("外墙面")
            strlist.Add("外墙面")
        End If
        ' Names still left in needlist are resolved for this view by MethodPublicClass.GetNeed,
        ' and their ids are added directly.
        hideidlist.AddRange(MethodPublicClass.GetNeed(needlist, sv, False))
        ' GetOutWall replaces the caller's wallidlist, since the parameter is ByRef, and every
        ' wall it returns stays visible regardless of the check boxes.
        wallidlist = GetOutWall(doc, MethodPublicClass.GetViewPlane(doc, Nothing), node.Id)
        hideidlist.AddRange(wallidlist)
        ' Builds two 2000-foot projection axes through the origin, one along the view direction
        ' and one along the right direction. oxyz, the start of the right-direction axis, lies
        ' 1000 feet to the left of the origin, so for points within 1000 feet of the origin a
        ' larger distance from oxyz means further right across the view.
        Dim templine As Line = Line.CreateBound(New XYZ(0, 0, 0) - sv.ViewDirection * 1000, New XYZ(0, 0, 0) + sv.ViewDirection * 1000)
        Dim templine1 As Line = Line.CreateBound(New XYZ(0, 0, 0) - sv.RightDirection * 1000, New XYZ(0, 0, 0) + sv.RightDirection * 1000)
        Dim oxyz As XYZ = templine1.GetEndPoint(0)

        ' Keeps a 外墙面 element in owalllist when its location is an arc, or a line that is not
        ' parallel to the view direction; faces running across the view are kept and faces seen
        ' edge-on are dropped. Each element must have a curve location, otherwise the cast throws.
        For Each ele In nowalllist
            Dim l As Element = doc.GetElement(ele)
            If TypeOf (CType(l.Location, LocationCurve).Curve) Is Arc Then
                owalllist.Add(l.Id)
            Else
                If IsParallelLine(CType(l.Location, LocationCurve).Curve, templine) Then
                Else
                    owalllist.Add(l.Id)
                End If
            End If
        Next

        ' SelectOutWin adds to winlist1 only those windows on outer walls that are not covered by
        ' another outer wall between them and the viewer.
        SelectOutWin(doc, sv, doorlist, wallidlist, templine, templine1, oxyz, winlist1, ListWall)

        ' Doors and openings count only when a wall in wallidlist hosts them, and unhosted
        ' instances are skipped. Every id in eledoor and oplist1 must refer to a FamilyInstance,
        ' or the implicit conversion fails.
        For i As Integer = 0 To eledoor.Count - 1
            Dim fam As FamilyInstance = doc.GetElement(eledoor(i))
            If fam.Host Is Nothing Then
                Continue For
            Else
                If wallidlist.Contains(fam.Host.Id) Then
                    dolist1.Add(eledoor(i))
                End If
            End If
        Next
        For i As Integer = 0 To oplist1.Count - 1
            Dim fam As FamilyInstance = doc.GetElement(oplist1(i))
            If fam.Host Is Nothing Then
                Continue For
            Else
                If wallidlist.Contains(fam.Host.Id) Then
                    oplist.Add(oplist1(i))
                End If
            End If
        Next
        ' Checked groups join the isolated set; unchecked groups are still handed back to the
        ' caller through the list parameters.
        If strlist.Contains("门") Then
            hideidlist.AddRange(dolist1)
        End If
        If strlist.Contains("窗") Then
            hideidlist.AddRange(winlist1)
        End If
        If strlist.Contains("洞") Then
            hideidlist.AddRange(oplist)
        End If
        If strlist.Contains("外墙面") Then
            hideidlist.AddRange(owalllist)
        End If


        If strlist.Contains("砌体墙") Then


            For Each ele In wallidlist
                Dim str As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(ele), "构件类型", doc)
                If str.Contains("砌体") Then
                    hideidlist.Add(ele)
                End If
            Next

        End If

        If strlist.Contains("砼墙") Then


            For Each ele In wallidlist
                Dim str As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(ele), "构件类型", doc)
                If str.Contains("砼") Then
                    hideidlist.Add(ele)
                End If
            Next

        End If

        ' Footprint roofs and grids visible in sv, plus the given levels, are always isolated as
        ' well.
        hideidlist.AddRange(New FilteredElementCollector(doc, sv.Id).OfClass(GetType(FootPrintRoof)).OfCategory(BuiltInCategory.OST_Roofs).ToElementIds.ToList)
        Dim gridlist As List(Of ElementId) = (New FilteredElementCollector(doc, sv.Id).OfClass(GetType(Grid)).OfCategory(BuiltInCategory.OST_Grids).ToElementIds).ToList
        hideidlist.AddRange(gridlist)

        For Each ele As Element In listLevel
            hideidlist.Add(ele.Id)
        Next


        ' The grid-type change and the isolation share one transaction, so a failure in either
        ' rolls both back, and the exception is then rethrown to the caller.
        Dim t As New Transaction(doc, "Eventhing")
        Try
            t.Start()

            For Each ele As Autodesk.Revit.DB.ElementId In gridlist
                ' The value is written to each grid's GridType, so it applies to every grid of
                ' that type, not only to those in sv. The first parameter named 非平面视图符号(默认) must
                ' exist, or the indexing throws and the transaction rolls back.
                CType(doc.GetElement(doc.GetElement(ele).GetTypeId), Autodesk.Revit.DB.GridType).GetParameters("非平面视图符号(默认)")(0).Set(3)
            Next

            ' IsolateElementsTemporary hides every element of sv that is not in the list, and
            ' ConvertTemporaryHideIsolateToPermanent turns this into permanent hiding, so the view
            ' keeps the result after the command ends.
            sv.IsolateElementsTemporary(hideidlist)
            sv.ConvertTemporaryHideIsolateToPermanent()
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            Throw
        End Try
        ' Grids and levels are removed only after isolation, so they stay visible in the view but
        ' are absent from the returned list; each Remove call drops a single occurrence.
        For Each ele As Autodesk.Revit.DB.ElementId In gridlist
            hideidlist.Remove(ele)
        Next
        For Each ele In listLevel
            hideidlist.Remove(ele.Id)
        Next



        Return hideidlist
    End Function
    '左右或上下

    '获取剖面视图的右边或者上边所有轴网
    Private Shared Sub SelectOutWin(ByVal doc As Document, ByVal sv As Autodesk.Revit.DB.View, ByVal winlist As List(Of Autodesk.Revit.DB.ElementId), ByVal wallidlist As List(Of Autodesk.Revit.DB.ElementId), ByVal templine As Line, ByVal templine1 As Line, ByVal oxyz As XYZ, ByVal winlist1 As List(Of Autodesk.Revit.DB.ElementId), ByVal ListWall As List(Of Element))


        ' Decides, for each window hosted by a wall in wallidlist, whether another outer wall
        ' hides it. A box bb is built from the window's view bounding box and pushed along
        ' sv.ViewDirection, which points toward the viewer, so that candidate blockers are looked
        ' for in the space in front of the window. vbb1 starts as the window's own box and is
        ' narrowed as walls cover parts of it. A window goes into winlist1 when no wall is found,
        ' or when the blocking tests leave b true.
        For i As Integer = 0 To winlist.Count - 1
            Dim win As FamilyInstance = doc.GetElement(winlist(i))
            If win.Host Is Nothing Then
                Continue For
            Else
                If wallidlist.Contains(win.Host.Id) Then
                    Dim win1 As Element = doc.GetElement(winlist(i))
                    Dim wll As Element = doc.GetElement(win.Host.Id)
                    Dim wllthick As Double = 0

                    If doc.GetElement(wll.GetTypeId).GetParameters("厚度").Count <> 0 Then
                        wllthick = doc.GetElement(wll.GetTypeId).GetParameters("厚度")(0).AsValueString / 304.8
                    Else
                        wllthick = doc.GetElement(wll.GetTypeId).GetParameters("壁厚")(0).AsValueString / 304.8
                    End If

                    Dim bb As New BoundingBoxXYZ
                    Dim vbb1 As New BoundingBoxXYZ
                    Dim win1bb As BoundingBoxXYZ = win1.BoundingBox(sv)
                    bb.Transform = win1bb.Transform
                    vbb1.Max = win1bb.Max
                    vbb1.Min = win1bb.Min
                    ' The window's depth along the view direction is the distance between the
                    ' projections of its box corners on templine. Either branch starts bb 0.1 feet
                    ' beyond the window's corner nearest the viewer and ends it 1000 feet further
                    ' toward the viewer; the order of Max and Min along the view direction decides
                    ' which corner receives which offset. Example: with corners 0.8 feet apart,
                    ' the near face is offset 0.9 from the far corner, which is 0.1 past the near
                    ' corner.
                    Dim tempxyz As XYZ = templine.Project(win1bb.Max).XYZPoint
                    Dim tempxyz1 As XYZ = templine.Project(win1bb.Min).XYZPoint
                    If tempxyz.Subtract(tempxyz1).Normalize.IsAlmostEqualTo(sv.ViewDirection) Then
                        bb.Max = win1bb.Max + sv.ViewDirection * 1000
                        bb.Min = win1bb.Min + sv.ViewDirection * (tempxyz.DistanceTo(tempxyz1) + 0.1)
                    Else

                        bb.Max = win1bb.Max + sv.ViewDirection * (tempxyz.DistanceTo(tempxyz1) + 0.1)
                        bb.Min = win1bb.Min + sv.ViewDirection * 1000
                    End If

                    ' Walls of any kind inside the box are fetched; the window's own host is
                    ' skipped, and only walls in wallidlist are tested as blockers.
                    ListWall = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, bb)
                    If ListWall.Count = 0 Then
                        winlist1.Add(winlist(i))
                    Else
                        Dim b As Boolean = True
                        For Each ele2 In ListWall
                            If ele2.Id = win.Host.Id Then
                                Continue For
                            End If
                            If wallidlist.Contains(ele2.Id) Then
                                Dim bber As XYZ = ele2.BoundingBox(sv).Max
                                Dim bbeer As XYZ = ele2.BoundingBox(sv).Min
                                Dim tempxyzr As XYZ = templine1.Project(bber).XYZPoint
                                Dim tempxyzrr As XYZ = templine1.Project(bbeer).XYZPoint
                                Dim tempLiner As Line = Line.CreateBound(tempxyzr, tempxyzrr)
                                Dim tempxyz1r As XYZ = templine1.Project(vbb1.Max).XYZPoint
                                Dim tempxyz1r1 As XYZ = templine1.Project(vbb1.Min).XYZPoint
                                ' When the wall spans the box's full height, the test is
                                ' horizontal. The corners of the wall and of the window are
                                ' projected on the right-direction axis and compared by their
                                ' distance from oxyz. If the wall's range covers the window's
                                ' range, the window is hidden; otherwise vbb1's ends are moved
                                ' onto those wall ends that fall inside it, and later walls are
                                ' compared with the changed range. Example: wall ends at 2 and 12
                                ' and window ends at 4 and 6 give coverage, so b becomes false.
                                If bb.Max.Z <= bber.Z And bb.Min.Z >= bbeer.Z Then
                                    ' The two branches handle the wall's box corners projecting in
                                    ' either order along the axis.
                                    If tempxyzr.DistanceTo(oxyz) > tempxyzrr.DistanceTo(oxyz) Then
                                        If tempxyzr.DistanceTo(oxyz) >= tempxyz1r.DistanceTo(oxyz) And tempxyzrr.DistanceTo(oxyz) <= tempxyz1r1.DistanceTo(oxyz) Then
                                            b = False
                                            Exit For
                                        Else
                                            If (tempxyzr.DistanceTo(oxyz) <= tempxyz1r.DistanceTo(oxyz)) Then
                                                vbb1.Max = New XYZ(tempxyzr.X, tempxyzr.Y, vbb1.Max.Z)
                                            End If
                                            If (tempxyzrr.DistanceTo(oxyz) >= tempxyz1r1.DistanceTo(oxyz)) Then
                                                vbb1.Min = New XYZ(tempxyzrr.X, tempxyzrr.Y, vbb1.Min.Z)
                                            End If
                                        End If
                                    Else
                                        If tempxyzr.DistanceTo(oxyz) <= tempxyz1r.DistanceTo(oxyz) And tempxyzrr.DistanceTo(oxyz) >= tempxyz1r1.DistanceTo(oxyz) Then
                                            b = False
                                            Exit For
                                        Else
                                            If (tempxyzr.DistanceTo(oxyz) >= tempxyz1r.DistanceTo(oxyz)) Then
                                                vbb1.Min = New XYZ(tempxyzr.X, tempxyzr.Y, vbb1.Min.Z)
                                            End If
                                            If (tempxyzrr.DistanceTo(oxyz) <= tempxyz1r1.DistanceTo(oxyz)) Then
                                                vbb1.Max = New XYZ(tempxyzrr.X, tempxyzrr.Y, vbb1.Max.Z)
                                            End If
                                        End If

                                    End If
                                Else
                                    ' When the wall covers only part of the height, the box is cut
                                    ' back in Z. A wall top inside the box raises bb.Min to that
                                    ' Z, and a wall bottom inside the box lowers bb.Max to that Z,
                                    ' with X and Y taken as written. The window counts as hidden
                                    ' once less than 0.1 feet of height remains; for example, a
                                    ' box from Z 3 to 9 and a wall from 0 to 8.95 leave only 8.95
                                    ' to 9.
                                    If bb.Max.Z >= bber.Z And bb.Min.Z <= bber.Z Then
                                        bb.Min = New XYZ(bb.Max.X, bb.Max.Y, bber.Z)
                                    End If
                                    If bb.Min.Z <= bbeer.Z And bb.Max.Z >= bbeer.Z Then
                                        bb.Max = New XYZ(bb.Min.X, bb.Min.Y, bbeer.Z)
                                    End If
                                    If Math.Abs((bb.Max.Z - bb.Min.Z)) < 0.1 Then
                                        b = False
                                        Exit For
                                    End If

                                End If
                            End If
                        Next

                        If b Then
                            winlist1.Add(winlist(i))
                        End If
                    End If

                End If
            End If
        Next

    End Sub
    '避免墙扣墙⑦
    Private Shared Sub openhole(ByVal doc As Document, ByVal ListWall As List(Of Element), ByVal owalllist As List(Of ElementId), ByVal ele As Element)
        ' For each wall of ListWall that is also in owalllist, makes that wall join ele and cut
        ' it. A wall not yet joined to ele is first unjoined from every element joined to it
        ' inside its own active-view bounding box, and then joined to ele. The join order is
        ' switched when the wall is not the cutting element. Any failure rolls back the whole
        ' transaction and is swallowed, so no partial joins remain and the caller receives no
        ' error.
        Dim sgt As New Transaction(doc, "Everything")
        Try
            sgt.Start()
            For Each elec As Element In ListWall
                If owalllist.Contains(elec.Id) Then
                    If Not JoinGeometryUtils.AreElementsJoined(doc, elec, ele) Then

                        Dim ove As BoundingBoxXYZ = elec.BoundingBox(doc.ActiveView)


                        Dim elein As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(doc, ove)
                        For Each ele1 In elein
                            If JoinGeometryUtils.AreElementsJoined(doc, ele1, elec) Then
                                JoinGeometryUtils.UnjoinGeometry(doc, ele1, elec)
                            End If
                        Next

                        JoinGeometryUtils.JoinGeometry(doc, elec, ele)
                    End If
                    If Not JoinGeometryUtils.IsCuttingElementInJoin(doc, elec, ele) Then
                        JoinGeometryUtils.SwitchJoinOrder(doc, elec, ele)
                    End If
                End If


            Next
            sgt.Commit()
        Catch ex As Exception
            sgt.RollBack()
        End Try
    End Sub

    ''' <summary>
    ''' 获取数据
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="LevelList"></param>
    ''' <param name="XorY"></param>
    ''' <param name="maxnum"></param>
    ''' <param name="minnum"></param>
    ''' <param name="elelist"></param>
    ''' <param name="showEles"></param>
    ''' <param name="sv"></param>
    Public Shared Sub leveldata(ByVal doc As Document, ByVal LevelList As List(Of Element), ByRef XorY As String, ByRef maxnum As Double, ByRef minnum As Double, ByVal elelist As List(Of Element), ByVal showEles As List(Of Autodesk.Revit.DB.ElementId), ByVal sv As ViewSection)
        ' maxnum and minnum start at sentinel values that any real coordinate replaces; if no
        ' element qualifies, they fall back to the section box's X range.
        maxnum = -9999.0
        minnum = 9999.0
        Dim el As Element = Nothing
        ' The second level is the reference when more than one level is given, otherwise the only
        ' one; an empty LevelList makes the index fail.
        If LevelList.Count = 1 Then
            el = LevelList(0)
        Else
            el = LevelList(1)
        End If
        Dim elbb As BoundingBoxXYZ = el.BoundingBox(sv)
        Dim svbb As BoundingBoxXYZ = sv.BoundingBox(sv)
        ' A level whose box has the same X at both corners, to 3 decimals, lies in a plane of
        ' constant X, so the section runs along Y and the horizontal extent of the shown elements
        ' is measured in Y; the ElseIf does the same for X. Grids and levels are skipped, so only
        ' model elements set the range.
        If Math.Round(elbb.Max.X, 3) = Math.Round(elbb.Min.X, 3) Then
            XorY = "y"
            For Each ele As ElementId In showEles
                Dim tempele As Element = doc.GetElement(ele)
                If TypeOf tempele Is Grid Or TypeOf tempele Is Level Then

                Else


                    Dim bb As BoundingBoxXYZ = tempele.BoundingBox(sv)
                    If bb.Max.Y > maxnum Then
                        maxnum = bb.Max.Y

                    End If
                    If bb.Min.Y < minnum Then
                        minnum = bb.Min.Y
                    End If
                End If
            Next
        ElseIf Math.Round(elbb.Max.Y, 3) = Math.Round(elbb.Min.Y, 3) Then
            XorY = "x"
            For Each ele As ElementId In showEles
                Dim tempele As Element = doc.GetElement(ele)
                If TypeOf tempele Is Grid Or TypeOf tempele Is Level Then

                Else

                    Dim bb As BoundingBoxXYZ = tempele.BoundingBox(sv)
                    If bb.Max.X > maxnum Then
                        maxnum = bb.Max.X

                    End If
                    If bb.Min.X < minnum Then
                        minnum = bb.Min.X
                    End If

                End If
            Next
        End If
        If maxnum = -9999.0 Then
            maxnum = svbb.Max.X
        End If
        If minnum = 9999.0 Then
            minnum = svbb.Min.X
        End If
        ' Every entry in LevelList must be a Level for this cast. Each one is appended to elelist,
        ' which later supplies level references to CreateDimensionsTag.
        For Each ele As Level In LevelList
            Dim elc As Element = ele
            elelist.Add(elc)
        Next

        ' Adds a 5-foot margin on both sides. Example: shown elements spanning Y from 10 to 60
        ' give minnum 5 and maxnum 65, which place the dimension lines in CreateDimensionsTag and
        ' give the midpoint 35 used by GetWinAndLevelRef.
        maxnum = maxnum + 5
        minnum = minnum - 5
    End Sub
    '创建剖面视图
    Public Shared Function CreateElevationView(ByVal doc As Document, ByVal uidoc As UIDocument, ByVal direction As Integer, ByVal viewname As String) As ViewSection
        ' Returns a new elevation named viewname, looking in direction 0 to 3 (the order of the
        ' direction enum) from the plan that MethodPublicClass.GetViewPlane finds. It returns
        ' Nothing when no elevation type exists, when no plan is found or when creation fails. It
        ' uses the elevation ViewFamilyType named 立面图, and when none exists it duplicates the
        ' first elevation type under that name.
        Dim collector As New FilteredElementCollector(doc)
        collector.OfClass(GetType(ViewFamilyType))
        'Find an elevation view family type
        Dim vFamType As ViewFamilyType = Nothing

        Dim sgt As New Transaction(doc, "Create Elevation")
        sgt.Start()

        For Each type As ViewFamilyType In collector

            If (type.ViewFamily = ViewFamily.Elevation) Then

                If (type.Name = "立面图") Then
                    vFamType = type
                    Exit For
                End If
            End If
        Next

        If vFamType Is Nothing Then
            For Each type As ViewFamilyType In collector

                If (type.ViewFamily = ViewFamily.Elevation) Then

                    'Just pick the first one of these we find.

                    vFamType = type.Duplicate("立面图")
                    Exit For


                End If
            Next
        End If
        ' The type transaction is committed before uidoc.ActiveView changes, because Revit refuses
        ' to switch the active view while a transaction is open; the same Transaction object is
        ' then started again for the view work.
        sgt.Commit()
        If vFamType Is Nothing Then
            Return Nothing
        Else
            'Find the Plan view to add the elevation views:
            Dim pView As ViewPlan = MethodPublicClass.GetViewPlane(doc, Nothing)
            If pView Is Nothing Then
                Return Nothing
            End If
            uidoc.ActiveView = pView
            Dim newView1 As ViewSection = Nothing
            Try
                sgt.Start()
                ' The plan's crop region is made visible, and the marker is placed at the midpoint
                ' of one crop-box side at the box's top Z: 0 uses the max-X side, 1 the min-Y
                ' side, 2 the min-X side and 3 the max-Y side. Example: crop X from 0 to 100, Y
                ' from 0 to 60 and direction 1 put the marker at (50, 0, Max.Z).
                If pView.GetParameters("裁剪区域可见") IsNot Nothing AndAlso pView.GetParameters("裁剪区域可见").Count > 0 Then
                    pView.GetParameters("裁剪区域可见")(0).Set(1)
                End If

                Dim box As BoundingBoxXYZ
                box = pView.CropBox
                Dim hPtMax As XYZ = box.Max
                Dim hPtMin As XYZ = box.Min

                'first, set the location for the elevation mark
                Dim elevmarkpt As XYZ = Nothing

                If direction = 0 Then
                    elevmarkpt = New XYZ(hPtMax.X, (hPtMax.Y + hPtMin.Y) / 2, hPtMax.Z)
                ElseIf direction = 1 Then
                    elevmarkpt = New XYZ((hPtMax.X + hPtMin.X) / 2, hPtMin.Y, hPtMax.Z)
                ElseIf direction = 2 Then
                    elevmarkpt = New XYZ(hPtMin.X, (hPtMax.Y + hPtMin.Y) / 2, hPtMax.Z)
                ElseIf direction = 3 Then
                    elevmarkpt = New XYZ((hPtMax.X + hPtMin.X) / 2, hPtMax.Y, hPtMax.Z)
                End If
                ''Then, create the elevation marker in our document: 
                Dim mark1 As ElevationMarker = ElevationMarker.CreateElevationMarker(doc, vFamType.Id, elevmarkpt, 100)

                'Create the Elevation! 
                newView1 = mark1.CreateElevation(doc, pView.Id, direction)

                ' Every existing section or elevation already named viewname is deleted first,
                ' because view names must be unique and the rename below would otherwise throw.
                Dim colv As List(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(ViewSection))).ToList
                For Each eleview As ViewSection In colv
                    If eleview.Name = viewname Then
                        doc.Delete(eleview.Id)
                    End If
                Next

                newView1.Name = viewname
                If newView1.GetParameters("远剪裁").Count > 0 Then
                    newView1.GetParameters("远剪裁")(0).Set(0)
                End If
                sgt.Commit()
            Catch ex As Exception
                sgt.RollBack()
                Return Nothing
            End Try
            ' The new view is activated outside any transaction, and a separate regeneration
            ' transaction then runs; if it fails, the failure is ignored and the view is still
            ' returned.
            uidoc.ActiveView = newView1
            Try
                sgt.Start()
                doc.Regenerate()
                sgt.Commit()
            Catch ex As Exception
                sgt.RollBack()
            End Try
            Return newView1

        End If
    End Function
    '创建尺寸标注
    Public Shared Sub CreateDimensionsTag(ByVal sv As ViewSection, ByVal elelist As List(Of Element), ByVal XorY As String, ByRef max As Double, ByRef min As Double, ByVal DimensionTypeGrid As Autodesk.Revit.DB.DimensionType, Optional ByVal reflist As List(Of Reference) = Nothing)
        ' Draws two vertical level dimensions on sv, one at min and one at max along the
        ' horizontal axis that XorY names, both through the same references: first those in
        ' reflist, then one for each elelist entry. Detail lines are referenced directly. Any
        ' other entry must be a Level, and a 0.01-foot detail line is created at its elevation to
        ' dimension to. Everything is created through FuncIxreVik.PubModule.doc, which must be
        ' sv's document. Any failure, including an XorY other than x or y, rolls back everything
        ' without reporting.
        Dim lowxyzl As XYZ = Nothing
        Dim lowxyzr As XYZ = Nothing
        Dim uprxyzl As XYZ = Nothing
        Dim uprxyzr As XYZ = Nothing

        Dim sgt As New Transaction(FuncIxreVik.PubModule.doc, "Create Level Tag")

        Dim Ref As New ReferenceArray

        Try

            sgt.Start()
            If reflist IsNot Nothing AndAlso reflist.Count <> 0 Then
                For Each ele1 In reflist
                    Ref.Append(ele1)
                Next
            End If

            'how many elements were passed in?
            Dim n As Integer = elelist.Count
            Dim i As Integer
            For i = 0 To (n - 1)
                Dim ele As Element = elelist(i)
                If TypeOf (ele) Is DetailLine Then
                    Ref.Append(New Reference(ele))
                Else
                    Dim Xyz1 As New XYZ((max + min) / 2, (max + min) / 2, CType(ele, Level).Elevation)
                    Dim tempLine As Line = Line.CreateBound(Xyz1, Xyz1 + sv.RightDirection * 0.01)
                    Dim dl As Element = FuncIxreVik.PubModule.doc.Create.NewDetailCurve(sv, tempLine)
                    Ref.Append(New Reference(dl))
                End If

            Next
            Dim linel As Line
            ' The dimension lines are 1-foot segments parallel to Z, placed at the margins that
            ' leveldata computed. Example: XorY x, min 5 and max 65 run them from (5,0,0) to
            ' (5,0,1) and from (65,0,0) to (65,0,1).
            If XorY = "x" Then
                lowxyzl = New XYZ(min, 0, 0)
                lowxyzr = New XYZ(min, 0, 1)
                uprxyzl = New XYZ(max, 0, 0)
                uprxyzr = New XYZ(max, 0, 1)
            ElseIf XorY = "y" Then
                lowxyzl = New XYZ(0, min, 0)
                lowxyzr = New XYZ(0, min, 1)
                uprxyzl = New XYZ(0, max, 0)
                uprxyzr = New XYZ(0, max, 1)
            End If
            linel = Line.CreateBound(lowxyzl, lowxyzr)
            Dim cdl As Autodesk.Revit.DB.Dimension = FuncIxreVik.PubModule.doc.Create.NewDimension(sv, linel, Ref, DimensionTypeGrid)
            linel = Line.CreateBound(uprxyzl, uprxyzr)
            Dim cdr As Autodesk.Revit.DB.Dimension = FuncIxreVik.PubModule.doc.Create.NewDimension(sv, linel, Ref, DimensionTypeGrid)
            ' The first parameter named 引线 on each new dimension is set to 0; a dimension that
            ' lacks it makes the indexing throw, which rolls everything back.
            cdl.GetParameters("引线")(0).Set(0)
            cdr.GetParameters("引线")(0).Set(0)
            sgt.Commit()
        Catch ex As Exception
            sgt.RollBack()
        End Try

    End Sub
    '标高尺寸标注样式
    Public Shared Function DimensionTypeSet() As Autodesk.Revit.DB.DimensionType
        ' Looks up the level dimension type by a fixed name, and a tick mark type named 对角线 1.5mm
        ' in a family whose name contains 线性尺寸标注; when several match, the last one found wins.
        ' CreateDimen is always called, creates and styles the type only when the lookup failed,
        ' and returns it through its ByRef argument. The result can still be Nothing when no
        ' linear type exists to duplicate.
        Dim DimensionTypeEle As Autodesk.Revit.DB.DimensionType = Nothing
        Dim dimensionTypeList As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(Autodesk.Revit.DB.DimensionType)).ToElements
        Dim elementTypeList As List(Of Element) = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(ElementType)).ToElements
        Dim newEle As ElementType = Nothing
        For Each ele As Element In dimensionTypeList
            If ele.Name = "LORDAVIO-标高尺寸标记" Then
                DimensionTypeEle = ele
            End If
        Next
        For Each eleType As ElementType In elementTypeList
            If eleType.Name = "对角线 1.5mm" AndAlso eleType.FamilyName.Contains("线性尺寸标注") Then
                newEle = eleType
            End If
        Next
        CreateDimen(DimensionTypeEle, dimensionTypeList, newEle)
        Return DimensionTypeEle
    End Function
    '创建标高尺寸标注样式
    Public Shared Sub CreateDimen(ByRef DimensionTypeEle As Autodesk.Revit.DB.DimensionType, ByVal DimensionTypeList As List(Of Element), ByVal newEle As ElementType)
        ' Acts only when DimensionTypeEle is Nothing and some dimension types exist; otherwise it
        ' commits an empty transaction and leaves the argument unchanged. The new type duplicates
        ' the first linear type named 箭头 - 2.5mm Arial, or failing that the first type whose
        ' family is exactly 线性尺寸标注样式. When neither exists, the transaction is rolled back and the
        ' argument stays Nothing.
        Dim sgt As New Transaction(FuncIxreVik.PubModule.doc, "dimension")
        sgt.Start()
        If DimensionTypeEle Is Nothing AndAlso DimensionTypeList.Count > 0 Then
            For Each ele As Element In DimensionTypeList
                If ele.Name = "箭头 - 2.5mm Arial" AndAlso CType(ele, Autodesk.Revit.DB.DimensionType).FamilyName.Contains("线性") Then
                    DimensionTypeEle = CType(ele, Autodesk.Revit.DB.DimensionType).Duplicate("LORDAVIO-标高尺寸标记")
                    Exit For
                End If
            Next
            If DimensionTypeEle Is Nothing Then
                For i As Integer = 0 To DimensionTypeList.Count - 1
                    If CType(DimensionTypeList(i), Autodesk.Revit.DB.DimensionType).FamilyName <> "线性尺寸标注样式" Then
                        Continue For
                    End If
                    If CType(DimensionTypeList(i), Autodesk.Revit.DB.DimensionType).GetParameters("记号") Is Nothing Then
                        Continue For
                    End If
                    DimensionTypeEle = CType(DimensionTypeList(i), Autodesk.Revit.DB.DimensionType).Duplicate("LORDAVIO-标高尺寸标记")
                    Exit For
                Next
            End If
            If DimensionTypeEle Is Nothing Then
                sgt.RollBack()
                Return
            End If
            ' The 记号 parameter stores the tick mark type's ElementId. The tick is newEle when one
            ' was found; otherwise the current tick type is duplicated with Duplicate appended to
            ' its name. Either way, its 记号尺寸 is set through Set in internal feet before the
            ' dimension type points to it. Changing newEle this way alters a shared type for every
            ' dimension style that uses it.
            For Each par As Parameter In DimensionTypeEle.Parameters
                If par.Definition.Name = "记号" Then
                    Dim tickType As ElementType = FuncIxreVik.PubModule.doc.GetElement(par.AsElementId)
                    Dim newTick As ElementType = Nothing
                    If newEle Is Nothing Then
                        newTick = tickType.Duplicate(tickType.Name & "Duplicate")
                    Else
                        newTick = newEle
                    End If
                    For Each tickPar As Parameter In newTick.Parameters
                        If tickPar.Definition.Name = "记号尺寸" Then
                            tickPar.Set(0.004921259842519685)
                            Exit For
                        End If
                    Next
                    par.Set(newTick.Id)
                    Exit For
                End If
            Next
            ' Each style parameter is set only when present. Set writes raw internal integer or
            ' double values, while SetValueString parses text in the project's display units, so
            ' "6" means 6 of whatever length unit the project shows.
            If DimensionTypeEle.GetParameters("记号线宽") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("记号线宽").Count > 0 Then
                DimensionTypeEle.GetParameters("记号线宽")(0).Set(1)
            End If
            If DimensionTypeEle.GetParameters("尺寸界线控制点") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("尺寸界线控制点").Count > 0 Then
                DimensionTypeEle.GetParameters("尺寸界线控制点")(0).Set(1)
            End If
            If DimensionTypeEle.GetParameters("尺寸界线长度") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("尺寸界线长度").Count > 0 Then
                DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            End If
            If DimensionTypeEle.GetParameters("尺寸界线延伸") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("尺寸界线延伸").Count > 0 Then
                DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
            End If
            If DimensionTypeEle.GetParameters("尺寸标注线延长") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("尺寸标注线延长").Count > 0 Then
                DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
            End If
            If DimensionTypeEle.GetParameters("文字偏移") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("文字偏移").Count > 0 Then
                DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
            End If
            If DimensionTypeEle.GetParameters("文字字体") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("文字字体").Count > 0 Then
                ' 文字字体 takes a font name as a string.
                DimensionTypeEle.GetParameters("文字字体")(0).Set("RomanS")
            End If
            If DimensionTypeEle.GetParameters("文字背景") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("文字背景").Count > 0 Then
                DimensionTypeEle.GetParameters("文字背景")(0).Set(1)
            End If
            If DimensionTypeEle.GetParameters("粗体") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("粗体").Count > 0 Then
                DimensionTypeEle.GetParameters("粗体")(0).Set(1)
            End If
            If DimensionTypeEle.GetParameters("颜色") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("颜色").Count > 0 Then
                DimensionTypeEle.GetParameters("颜色")(0).Set(0)
            End If
            If DimensionTypeEle.GetParameters("文字大小") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("文字大小").Count > 0 Then
                DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("1")
            End If
            ' The width factor is looked up under two parameter names, 宽度系数 first and 宽度因子 second.
            If DimensionTypeEle.GetParameters("宽度系数") IsNot Nothing AndAlso DimensionTypeEle.GetParameters("宽度系数").Count > 0 Then
                DimensionTypeEle.GetParameters("宽度系数")(0).SetValueString("0.7")
            ElseIf DimensionTypeEle.LookupParameter("宽度因子") IsNot Nothing Then
                DimensionTypeEle.GetParameters("宽度因子")(0).SetValueString("0.7")
            End If
        End If
        sgt.Commit()
    End Sub
    '获取标高或门窗的标高信息

    '标注标高
    Public Shared Sub GetWinAndLevelRef(ByVal doc As Document, ByVal sv As ViewSection, ByRef max As Double, ByRef min As Double, ByVal XorY As String, ByVal elelist As List(Of Element), ByVal winlist1 As List(Of Autodesk.Revit.DB.ElementId), ByVal dolist1 As List(Of Autodesk.Revit.DB.ElementId))
        ' Adds to elelist a 0.01-foot detail line at each window top and bottom height not yet
        ' present, so that CreateDimensionsTag dimensions those heights along with the levels. dic
        ' maps each reference to a height rounded to 3 decimals. Levels use their 立面 value and
        ' entries of any other kind use 0, so a window height of exactly 0 is never added.
        Dim reflist As New List(Of ElementId)
        Dim level1 As New List(Of ElementId)
        Dim dic As New Dictionary(Of Reference, Double)
        Dim pfs As New List(Of ViewPlan)
        Dim levs As List(Of Level) = RevitLibIxreVik.RevitFloorClass.GetProjectFloorLevel(doc)
        Dim sgt As New Transaction(doc, "Create Level Tag")
        For Each ele As Element In elelist
            If TypeOf ele Is Level Then
                Dim high As Double = Math.Round(ele.GetParameters("立面")(0).AsDouble(), 3)
                dic.Add(New Reference(ele), high)
            Else
                dic.Add(New Reference(ele), 0)
            End If

        Next
        Dim eleid As String = ""
        Try
        sgt.Start()
        For Each ele As ElementId In winlist1
            Dim win As Element = doc.GetElement(ele)
            Dim win1 As FamilyInstance = win
            ' When the window has 顶高度, the heights come from 顶高度 and 底高度 added to the 立面 of the
            ' window's level; otherwise they come from its bounding box in sv. Example: level 立面
            ' 10, 底高度 3 and 顶高度 8 give 13 and 18.
            Dim win6 As Double = doc.GetElement(win1.LevelId).GetParameters("立面")(0).AsDouble
            Dim win2 As Double = 0
            Dim win3 As Double = 0

            If win.GetParameters("顶高度").Count = 0 Then
                Dim win7 As BoundingBoxXYZ = win.BoundingBox(sv)
                win2 = Math.Round(win7.Max.Z, 3)
                win3 = Math.Round(win7.Min.Z, 3)
            Else
                win2 = Math.Round(win.GetParameters("顶高度")(0).AsDouble() + win6, 3)
                win3 = Math.Round(win.GetParameters("底高度")(0).AsDouble() + win6, 3)
            End If
            ' Equal top and bottom heights call FindEleTop, which takes the highest point of an
            ' arc in the window's geometry; that height joins dic unless it is already present.
            If win2 = win3 Then
                Dim bb As BoundingBoxXYZ = win.BoundingBox(sv)
                Dim fheight As Double
                FindEleTop(win, fheight, bb.Max)
                If Not dic.ContainsValue(fheight) Then
                    Dim Xyz2 As XYZ
                    If XorY = "x" Then
                        Xyz2 = New XYZ((max + min) / 2, 0, fheight)
                    ElseIf XorY = "y" Then
                        Xyz2 = New XYZ(0, (max + min) / 2, fheight)
                    End If
                    Dim tempLine As Line = Line.CreateBound(Xyz2, Xyz2 + sv.RightDirection * 0.01)
                    Dim dl As Element = doc.Create.NewDetailCurve(sv, tempLine)
                    Dim temref0 As New Reference(dl)
                    elelist.Add(dl)
                    dic.Add(temref0, fheight)
                End If

            End If

            ' Duplicates are detected by exact value in dic, and the rounding above makes equal
            ' heights from different windows match, so each height is drawn only once. XorY must
            ' be x or y for the point to be set.
            If Not dic.ContainsValue(win2) Then
                Dim Xyz2 As XYZ
                If XorY = "x" Then
                    Xyz2 = New XYZ((max + min) / 2, 0, win2)
                ElseIf XorY = "y" Then
                    Xyz2 = New XYZ(0, (max + min) / 2, win2)
                End If
                Dim tempLine As Line = Line.CreateBound(Xyz2, Xyz2 + sv.RightDirection * 0.01)
                Dim dl As Element = doc.Create.NewDetailCurve(sv, tempLine)
                Dim temref0 As New Reference(dl)
                elelist.Add(dl)
                dic.Add(temref0, win2)
            End If
            If Not dic.ContainsValue(win3) Then
                Dim Xyz2 As XYZ
                If XorY = "x" Then
                    Xyz2 = New XYZ((max + min) / 2, 0, win3)
                ElseIf XorY = "y" Then
                    Xyz2 = New XYZ(0, (max + min) / 2, win3)
                End If
                Dim tempLine As Line = Line.CreateBound(Xyz2, Xyz2 + sv.RightDirection * 0.01)
                Dim dl As Element = doc.Create.NewDetailCurve(sv, tempLine)
                Dim temref0 As New Reference(dl)
                elelist.Add(dl)
                dic.Add(temref0, win3)
            End If

        Next

        sgt.Commit()
        Catch ex As Exception
            If sgt.GetStatus() = TransactionStatus.Started Then
                sgt.RollBack()
            End If
            Throw
        Finally
            sgt.Dispose()
        End Try

    End Sub
    '创建标记
    Public Shared Sub CreateTag(ByVal doc As Document, ByVal sv As Autodesk.Revit.DB.ViewSection, ByVal list As List(Of Autodesk.Revit.DB.ElementId))
        ' Tags each listed element at the centre of its bounding box in sv, horizontally and
        ' without a leader, and deletes any tag whose text is empty, so elements without a label
        ' leave nothing behind. Any parameter named 引线 on the tagged element itself is also set to
        ' 0.
        Dim sgt As New Transaction(doc, "creat tag")
        sgt.Start()
        For Each eleid As Autodesk.Revit.DB.ElementId In list
            Dim ele As Element = doc.GetElement(eleid)
            Dim bb As BoundingBoxXYZ = ele.BoundingBox(sv)
            Dim pt As XYZ = (bb.Max + bb.Min) / 2
            Dim tt As IndependentTag = RevitLibIxreVik.RevitVersionClass.IndependentTagCreate(doc, sv, ele, pt)
            tt.TagOrientation = TagOrientation.Horizontal
            For Each par As Parameter In ele.Parameters
                If par.Definition.Name = "引线" Then
                    par.Set(0)
                End If
            Next
            tt.HasLeader = False
            tt.TagHeadPosition = pt
            If tt.TagText.Equals("") Then
                doc.Delete(tt.Id)
            Else

            End If
        Next
        sgt.Commit()
    End Sub
    '颜色
    Public Shared Sub SetElementOverrides(ByVal view As Autodesk.Revit.DB.View, ByVal listElemId As IEnumerable(Of ElementId), ByVal color As Autodesk.Revit.DB.Color)
        ' Overrides both the projection and the cut line colour of each id in view. It reads
        ' GetElementOverrides first, so the other overrides the element already has are kept. It
        ' starts no transaction, so the caller must have one open; a Nothing colour makes it do
        ' nothing.
        If color IsNot Nothing Then
            For Each elemId As ElementId In listElemId
                Try
                    Dim ogs As OverrideGraphicSettings = view.GetElementOverrides(elemId)
                    Dim col As Autodesk.Revit.DB.Color = color
                    If color IsNot Nothing Then
                        ogs.SetProjectionLineColor(color)
                        ogs.SetCutLineColor(col)
                    End If
                    view.SetElementOverrides(elemId, ogs)
                Catch ex As Exception
                    Throw ex
                End Try
            Next
        End If
    End Sub
    '隐藏裁剪区域
    Public Shared Function SetCropHL(ByVal doc As Document, ByVal v As ViewSection, ByVal high As Double, ByVal low As Double)
        ' Moves the bottom and top edges of v's crop shape to the given Z values. For each loop it
        ' finds the lowest and highest endpoint Z, snaps endpoints within 0.1 feet of those values
        ' to low and high, and rebuilds every curve as a straight line, so arcs in the shape
        ' become chords. Example: a rectangle from Z -3 to 40, with high 30.5 and low -0.4,
        ' becomes one from -0.4 to 30.5 with shortened side edges.
        Dim t As New Transaction(doc, "hide underground")
        Dim vmanager As ViewCropRegionShapeManager = v.GetCropRegionShapeManager()
        Dim curveArrs As List(Of Autodesk.Revit.DB.CurveLoop) = vmanager.GetCropShape
        Dim Newloop As New CurveLoop
        Dim clist As New List(Of Curve)
        For Each ele In curveArrs
            Dim ll As Double = Double.MaxValue
            For Each curve1 As Curve In ele
                Dim ep1 As XYZ = curve1.GetEndPoint(0)
                Dim ep2 As XYZ = curve1.GetEndPoint(1)
                If ep1.Z < ll Then
                    ll = ep1.Z
                End If
                If ep2.Z < ll Then
                    ll = ep2.Z
                End If
            Next
            Dim hh As Double = Double.MinValue
            For Each curve1 As Curve In ele
                Dim ep1 As XYZ = curve1.GetEndPoint(0)
                Dim ep2 As XYZ = curve1.GetEndPoint(1)
                If ep1.Z > hh Then
                    hh = ep1.Z
                End If
                If ep2.Z > hh Then
                    hh = ep2.Z
                End If
            Next
            For Each curve1 As Curve In ele
                Dim ep1 As XYZ = curve1.GetEndPoint(0)
                Dim ep2 As XYZ = curve1.GetEndPoint(1)
                If Math.Abs(ep1.Z - ll) < 0.1 Then
                    ep1 = New XYZ(ep1.X, ep1.Y, low)
                End If
                If Math.Abs(ep2.Z - ll) < 0.1 Then
                    ep2 = New XYZ(ep2.X, ep2.Y, low)
                End If
                If Math.Abs(ep1.Z - hh) < 0.1 Then
                    ep1 = New XYZ(ep1.X, ep1.Y, high)
                End If
                If Math.Abs(ep2.Z - hh) < 0.1 Then
                    ep2 = New XYZ(ep2.X, ep2.Y, high)
                End If
                clist.Add(Line.CreateBound(ep1, ep2))
            Next
        Next
        ' All the rebuilt lines go into one CurveLoop, which requires them to join end to end. The
        ' crop box is switched on and the new shape applied within one transaction.
        Newloop = CurveLoop.Create(clist)
        t.Start()

        v.CropBoxActive = True

        vmanager.IsCropRegionShapeValid(Newloop)

        vmanager.SetCropShape(Newloop)

        t.Commit()
    End Function
    ''' <summary>
    ''' Points count as equal when each coordinate differs by less than 0.0001 feet; the test is per
    ''' axis, not by distance.
    ''' </summary>
    Public Shared Function IsSameXYZPt(ByVal xyz1 As XYZ, ByVal xyz2 As XYZ) As Boolean


        If Math.Abs(xyz1.X - xyz2.X) < 0.0001 AndAlso Math.Abs(xyz1.Y - xyz2.Y) < 0.0001 AndAlso Math.Abs(xyz1.Z - xyz2.Z) < 0.0001 Then
            Return True
        End If

        Return False
    End Function
    '轴网标注
    Public Shared Sub GridTag(ByVal doc As Document, ByVal sv As ViewSection, ByVal xory As String, ByVal DimensionTypeGrid As Autodesk.Revit.DB.DimensionType, ByVal high As Double, ByVal listGrids As List(Of Grid))
        ' Draws two rows of grid dimensions above the lowest grid geometry in sv: an overall row
        ' between the first and the last grid, and, when at least two grids remain, a chained row
        ' through all of them. The grids are ordered across their direction and near-duplicates
        ' are removed. The row heights come from the bubble radius that GeTheAxisR finds.
        Dim sgt As New Transaction(doc, "Tag Grids")
        If listGrids.Count = 0 Then
            Return
        End If

        ' The first grid must be straight. Grids are sorted by the dot product of their midpoint
        ' with that grid's horizontal normal, which orders parallel grids by their position across
        ' it; for a first grid running along +Y the normal is +X, so the grids are sorted by X.
        Dim tempLine As Line = CType(listGrids(0).Curve, Line)
        Dim theUpLinedir As XYZ = tempLine.Direction.CrossProduct(XYZ.BasisZ)
        listGrids = listGrids.OrderBy(Function(x) x.Curve.Evaluate(0.5, True).DotProduct(theUpLinedir)).ToList

        '同一轴网去除
        If xory = "x" Then
            ' The coordinate compared for near-duplicates follows xory: X when it is x, Y
            ' otherwise.
            listGrids = RemoveGrid(listGrids, True)
        Else
            listGrids = RemoveGrid(listGrids, False)
        End If
        Dim tempPt1 As XYZ = tempLine.GetEndPoint(0)
        Dim tempPt2 As XYZ = tempLine.GetEndPoint(1)
        ' lowxyz starts at the box minimum of the first remaining grid, and GeTheAxisR may replace
        ' it; qq keeps its fixed default unless an arc is found.
        Dim lowxyz As XYZ = listGrids(0).BoundingBox(sv).Min


        Dim listfl As New List(Of Grid)
        listfl.Add(listGrids.First)
        listfl.Add(listGrids.Last)

        Dim qq As Double = 3.149606299212598

        GeTheAxisR(listGrids.First, sv, lowxyz, qq)
        ' The overall row sits 2 * radius + 0.82 feet above lowxyz along sv.UpDirection, and the
        ' chained row sits 2.62 feet higher still. Example: a radius of 0.5 gives 1.82 and 4.44
        ' feet. Both rows run along sv.RightDirection.
        Dim gao As Double = qq * 2 + 0.8202099737532809

        sgt.Start()
        Dim tempLine1l As Line = Line.CreateBound(lowxyz + sv.UpDirection * gao, lowxyz + sv.UpDirection * gao + sv.RightDirection)
        If listfl.Count >= 2 Then
            DrawGridTag(doc, sv, DimensionTypeGrid, listfl, tempLine1l)
        End If

        Dim tempLine1f As Line = Line.CreateBound(lowxyz + sv.UpDirection * (gao + 2.6246719160104988), lowxyz + sv.UpDirection * (gao + 2.6246719160104988) + sv.RightDirection)
        If listGrids.Count >= 2 Then
            DrawGridTag(doc, sv, DimensionTypeGrid, listGrids, tempLine1f)
        End If

        sgt.Commit()


    End Sub
    ''' <summary>
    ''' lowxyz becomes the origin of the lowest line in the grid's view geometry, and r the radius
    ''' of the last arc found. With no line, lowxyz keeps its incoming value. Exceptions are swallowed.
    ''' </summary>
    Public Shared Sub GeTheAxisR(ByVal first As Grid, ByVal sv As ViewSection, ByRef lowxyz As XYZ, ByRef r As Double)
        ' Geometry is read for sv with non-visible objects included. Only curves inside
        ' GeometryInstance items are examined; curves at the top level of the grid's geometry are
        ' ignored.
        Dim op1Function As Options = FuncIxreVik.PubModule.doc.Application.Create.NewGeometryOptions
        op1Function.ComputeReferences = True
        op1Function.View = sv
        op1Function.IncludeNonVisibleObjects = True
        Dim faceList As List(Of Edge) = New List(Of Edge)
        Dim gmElem As GeometryElement
        gmElem = first.Geometry(op1Function)
        Dim gmItem As Autodesk.Revit.DB.GeometryObject
        Dim gi As GeometryInstance
        Dim transformGe As GeometryObject
        Dim gmElem2 As GeometryElement
        Dim lowxyz1 As New XYZ(0, 0, 999999)
        Try
            If gmElem IsNot Nothing And gmElem.Count > 0 Then
                For Each gmItem In gmElem

                    If TypeOf (gmItem) Is GeometryInstance Then
                        gi = CType(gmItem, Autodesk.Revit.DB.GeometryInstance)
                        gmElem2 = gi.GetInstanceGeometry
                        If gmElem2 IsNot Nothing Then
                            For Each transformGe In gmElem2
                                If TypeOf (transformGe) Is Line Then
                                    Dim tempLine As Line = CType(transformGe, Line)
                                    If tempLine.Origin.Z < lowxyz1.Z Then
                                        lowxyz1 = tempLine.Origin
                                    End If
                                End If
                                If TypeOf (transformGe) Is Arc Then
                                    Dim tempArc As Arc = CType(transformGe, Arc)
                                    r = tempArc.Radius
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        If lowxyz1.Z < 999999 Then
            lowxyz = lowxyz1
        End If

    End Sub
    ''' <summary>
    ''' Returns the last Line among the grid's top-level geometry objects as seen in the active
    ''' view, or Nothing for a Nothing grid or when no top-level line exists.
    ''' </summary>
    Private Shared Function GetTheGridLine(ByVal theLeft As Grid, ByVal doc As Document) As Line
        Dim tempLine As Line = Nothing

        If theLeft IsNot Nothing Then
            Dim op1Function As Options = doc.Application.Create.NewGeometryOptions

            op1Function.ComputeReferences = True
            op1Function.IncludeNonVisibleObjects = True
            '获取分组中的成员
            op1Function.View = doc.ActiveView
            Dim GeoE As GeometryElement
            GeoE = theLeft.Geometry(op1Function)
            For Each g As GeometryObject In GeoE
                '这些成员有的可能是线 有的可能是族实例
                If TypeOf (g) Is Line Then
                    tempLine = CType(g, Line)
                End If
            Next
        End If

        Return tempLine
    End Function
    ''' <summary>
    ''' Removes from the already sorted list each grid whose first endpoint lies within 3 / 304.8
    ''' feet in X or Y of the grid kept before it. The index advances only past a kept grid, so a
    ''' run of close grids collapses onto its first member. Every grid must be straight. The list is
    ''' changed in place and also returned. Example: start X values of 0, 0.005 and 1.0 keep the
    ''' grids at 0 and 1.0.
    ''' </summary>
    Private Shared Function RemoveGrid(ByRef listGrids As List(Of Grid), ByVal byX As Boolean) As List(Of Grid)

        Dim num As Integer = 0
        While num <= listGrids.Count - 2
            Dim leftLine As Line = listGrids(num).Curve
            Dim rightLine As Line = listGrids(num + 1).Curve
            If byX Then
                If Math.Abs(leftLine.GetEndPoint(0).X - rightLine.GetEndPoint(0).X) <= 3 / 304.8 Then
                    '删除
                    listGrids.RemoveAt(num + 1) '后面集合会自动向前移动
                Else
                    '向前走一步
                    num += 1
                End If
            Else
                If Math.Abs(leftLine.GetEndPoint(0).Y - rightLine.GetEndPoint(0).Y) <= 3 / 304.8 Then
                    '删除
                    listGrids.RemoveAt(num + 1) '后面集合会自动向前移动
                Else
                    '向前走一步
                    num += 1
                End If
            End If
        End While


        Return listGrids
    End Function
    ''' <summary>
    ''' Creates one dimension along tempLine that references every grid in listGrids, in list order.
    ''' It starts no transaction, so it must run inside one, as it does in GridTag.
    ''' </summary>
    Private Shared Sub DrawGridTag(ByVal doc As Document, ByVal Viewpm As Autodesk.Revit.DB.View, ByVal DimensionTypeGrid As Autodesk.Revit.DB.DimensionType, ByVal listGrids As List(Of Grid), ByVal tempLine As Line)

        Dim alRef As ReferenceArray = New ReferenceArray
        For i As Integer = 0 To listGrids.Count - 1
            Dim tempRef As Reference = New Reference(listGrids(i))
            alRef.Append(tempRef)
        Next
        doc.Create.NewDimension(Viewpm, tempLine, alRef, DimensionTypeGrid)
    End Sub
    '获取外墙范围
    Private Shared Function GetOutWall(ByVal doc As Document, ByVal vp As ViewPlan, ByVal direction As Integer) As List(Of ElementId)
        ' Collects the ids of outer walls for one elevation direction. line1 is a 10000-foot
        ' segment placed far from the model, with a position and orientation that depend on
        ' direction; it is converted to millimetres for the CadLib block that parallel walls are
        ' compared with. Walls are processed in height bands. In each band the parallel walls are
        ' ordered by a coordinate key and handed to GraphicsBlockDataClass.DrawObj, and its
        ' BlockInfoDic supplies the returned ids.
        Dim ewall As New List(Of ElementId)
        Dim block As CadLib.GraphicsBlock
        Dim line1 As Line = Nothing
        If direction = 0 Then
            line1 = Line.CreateBound(New XYZ(10000, 10000, 0), New XYZ(10000, 10000, 0) - vp.UpDirection * 10000)
        ElseIf direction = 1 Then
            line1 = Line.CreateBound(New XYZ(-10000, 10000, 0), New XYZ(-10000, 10000, 0) + vp.RightDirection * 10000)
        ElseIf direction = 2 Then
            line1 = Line.CreateBound(New XYZ(-10000, 10000, 0), New XYZ(-10000, 10000, 0) + vp.UpDirection * 10000)
        ElseIf direction = 3 Then
            line1 = Line.CreateBound(New XYZ(10000, 10000, 0), New XYZ(10000, 10000, 0) - vp.RightDirection * 10000)
        End If
        Dim lpt As XYZ = line1.GetEndPoint(0)
        Dim rpt As XYZ = line1.GetEndPoint(1)
        Dim lptL As New CadLib.PointDouble(lpt.X * 304.8, lpt.Y * 304.8)
        Dim rptR As New CadLib.PointDouble(rpt.X * 304.8, rpt.Y * 304.8)

        block = GraphicsMathLib.LayerObjectClass.ConstructGraphy(lptL, rptR)
        Dim collector As List(Of Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)).ToElements.ToList
        Dim highls As List(Of Double) = New List(Of Double)
        Dim lowsls As List(Of Double) = New List(Of Double)
        ' Height bands come from the walls visible in the active view that have 无连接高度. Each such
        ' wall contributes its base Z and its base plus that height, rounded to 3 decimals, when
        ' the value is positive.
        For Each ele As Element In collector
            Dim high As Double = Math.Round(CType(ele.Location, LocationCurve).Curve.GetEndPoint(0).Z, 3)
            Dim low As Double = 0
            If ele.GetParameters("无连接高度").Count <> 0 Then
                low = Math.Round(high + ele.GetParameters("无连接高度")(0).AsDouble, 3)
            Else
                Continue For
            End If
            If Not highls.Contains(low) And low > 0 Then
                highls.Add(low)
            End If
            If Not highls.Contains(high) And high > 0 Then
                highls.Add(high)
            End If

        Next
        ' The sorted heights become band limits starting at 0, and any height within 0.05 feet of
        ' the previous limit is skipped. Example: heights 10, 10.02 and 20 give limits 0, 10 and
        ' 20, and so the bands 0–10 and 10–20.
        highls.Sort()
        Dim low1 As Double = 0
        lowsls.Add(low1)
        For i As Integer = 0 To highls.Count - 1
            If highls(i) - low1 > 0.05 Then
                low1 = highls(i)
                lowsls.Add(low1)
            End If
        Next
        For i As Integer = 0 To lowsls.Count - 2
            Dim temp As New GraphicsMathLib.GraphicsBlockDataClass
            Dim bb As New BoundingBoxXYZ
            Dim bbtrans As BoundingBoxXYZ = vp.CropBox
            bb.Transform = bbtrans.Transform
            ' Each band box spans ±10000 feet in plan and is shrunk by 0.001 feet in Z, so a wall
            ' that only touches a band limit is not counted in the neighbouring band.
            bb.Max = New XYZ(10000, 10000, lowsls(i + 1) - 0.001)
            bb.Min = New XYZ(-10000, -10000, lowsls(i) + 0.001)
            Dim collector1 As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, bb)


            Dim walldic As New Dictionary(Of Double, List(Of Element))

            ' compare is a unit line along the active view's RightDirection, and only walls
            ' parallel to it are grouped, so the view that is active at call time decides which
            ' walls count.
            Dim compare As Line = Line.CreateBound(doc.ActiveView.RightDirection, doc.ActiveView.RightDirection * 2)
            For Each ele In collector1
                ' Only walls whose 构件类型 contains one of the five listed kinds are considered.
                Dim structuralType As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "构件类型", doc)
                If structuralType.Contains("砌体内墙") Or structuralType.Contains("砌体外墙") Or structuralType.Contains("砼内墙") Or structuralType.Contains("砼外墙") Or structuralType.Contains("幕墙") Then
                    If TypeOf (CType(ele.Location, LocationCurve).Curve) Is Line Then
                        Dim locationline As Line = CType(ele.Location, LocationCurve).Curve
                        If IsParallelLine(locationline, compare) Then
                            ' Walls are grouped by a rounded coordinate key whose sign and axis
                            ' depend on direction: -X for 0, Y for 1, X for 2 and -Y for 3. Walls
                            ' on the same line share a key.
                            If direction = LMTools.direction.east Then
                                Try
                                    If Not walldic.Keys.Contains(Math.Round(-locationline.GetEndPoint(0).X, 3)) Then
                                        walldic.Add(Math.Round(-locationline.GetEndPoint(0).X, 3), New List(Of Element))
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.Message & ex.StackTrace)
                                End Try


                                walldic(Math.Round(-locationline.GetEndPoint(0).X, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.south Then
                                If Not walldic.Keys.Contains(Math.Round(locationline.GetEndPoint(0).Y, 3)) Then
                                    walldic.Add(Math.Round(locationline.GetEndPoint(0).Y, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(locationline.GetEndPoint(0).Y, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.west Then
                                If Not walldic.Keys.Contains(Math.Round(locationline.GetEndPoint(0).X, 3)) Then
                                    walldic.Add(Math.Round(locationline.GetEndPoint(0).X, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(locationline.GetEndPoint(0).X, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.north Then
                                If Not walldic.Keys.Contains(Math.Round(-locationline.GetEndPoint(0).Y, 3)) Then
                                    walldic.Add(Math.Round(-locationline.GetEndPoint(0).Y, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(-locationline.GetEndPoint(0).Y, 3)).Add(ele)
                            End If

                        End If
                    End If
                    If TypeOf (CType(ele.Location, LocationCurve).Curve) Is Arc Then
                        Dim locationline As Arc = CType(ele.Location, LocationCurve).Curve
                        Dim pt0 As XYZ = locationline.GetEndPoint(0)
                        Dim pt1 As XYZ = locationline.GetEndPoint(1)
                        Dim locationl As Line = Nothing
                        ' An arc wall is tested through a straight segment. The segment runs from
                        ' the arc's endpoint nearer line1 to the projection of the other endpoint
                        ' onto the line through it along vp.RightDirection, and the wall is
                        ' grouped by that segment's start.
                        If line1.Distance(pt0) < line1.Distance(pt1) Then
                            Dim tempy0 As Line = Line.CreateBound(pt0 + vp.RightDirection * 1000, pt0 - vp.RightDirection * 1000)
                            Dim tempy0pt As XYZ = tempy0.Project(pt1).XYZPoint
                            locationl = Line.CreateBound(pt0, tempy0pt)
                        Else
                            Dim tempy1 As Line = Line.CreateBound(pt1 + vp.RightDirection * 1000, pt1 - vp.RightDirection * 1000)
                            Dim tempy1pt As XYZ = tempy1.Project(pt0).XYZPoint
                            locationl = Line.CreateBound(pt1, tempy1pt)
                        End If
                        If IsParallelLine(locationl, compare) Then
                            If direction = LMTools.direction.east Then
                                Try
                                    If Not walldic.Keys.Contains(Math.Round(-locationl.GetEndPoint(0).X, 3)) Then
                                        walldic.Add(Math.Round(-locationl.GetEndPoint(0).X, 3), New List(Of Element))
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.Message & ex.StackTrace)
                                End Try


                                walldic(Math.Round(-locationl.GetEndPoint(0).X, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.south Then
                                If Not walldic.Keys.Contains(Math.Round(locationl.GetEndPoint(0).Y, 3)) Then
                                    walldic.Add(Math.Round(locationl.GetEndPoint(0).Y, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(locationl.GetEndPoint(0).Y, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.west Then
                                If Not walldic.Keys.Contains(Math.Round(locationl.GetEndPoint(0).X, 3)) Then
                                    walldic.Add(Math.Round(locationl.GetEndPoint(0).X, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(locationl.GetEndPoint(0).X, 3)).Add(ele)
                            ElseIf direction = LMTools.direction.north Then
                                If Not walldic.Keys.Contains(Math.Round(-locationl.GetEndPoint(0).Y, 3)) Then
                                    walldic.Add(Math.Round(-locationl.GetEndPoint(0).Y, 3), New List(Of Element))
                                End If
                                walldic(Math.Round(-locationl.GetEndPoint(0).Y, 3)).Add(ele)
                            End If

                        End If
                    End If
                End If
            Next
            ' Groups are flattened in ascending key order and then visited from the last, so walls
            ' with the largest key reach DrawObj first. Example for direction 1: walls at Y 0 and
            ' at Y 20 are drawn at 20 first, then at 0.
            Dim vvv = From k In walldic
                      Order By k.Key
            collector1.Clear()
            For Each k In vvv
                collector1.AddRange(k.Value)
            Next
            For i1 As Integer = collector1.Count - 1 To 0 Step -1
                ' Each wall is converted to a CadLib block. Only blocks parallel to the line1
                ' block are moved by the rounded distance dif1 and drawn under the wall's integer
                ' id.
                Dim block1 As CadLib.GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(doc, doc.Application, collector1(i1))
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(block1, block) Then

                    Dim q1 As New CadLib.PointDouble
                    Dim q2 As New CadLib.PointDouble
                    block1.GetBegEndPoint(q1, q2)
                    Dim js As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(q1, lptL, rptR)
                    Dim dif1 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(q2, q1, js)
                    block1 = GraphicsMathLib.LayerObjectClass.GetMoveObj(block1, Math.Round(dif1, 5), rptR)
                    temp.DrawObj(block1, collector1(i1).Id.IntegerValue)
                End If
            Next
            ' Every id held by BlockInfoDic after this band is added to the result once.
            For Each obj1 In temp.BlockInfoDic
                Dim obj4 As GraphicsMathLib.BlockInfo = obj1.Value
                Dim obj5 As CadLib.GraphicsBlock = obj4.obj
                If ewall.Contains(New ElementId(obj1.Value.type)) = False Then
                    ewall.Add(New ElementId(obj1.Value.type))
                End If

            Next
        Next


        Return ewall

    End Function

    ''' <summary>
    ''' Curves of different runtime types never match. Lines match when their endpoint vectors are
    ''' within 0.001 radians of the same or the opposite direction, so (1,0,0) and (-2,0,0) match.
    ''' Arcs match when RevitClass.IsSameXYZ finds their centres equal, whatever their radii. Any
    ''' other curve type returns False.
    ''' </summary>
    Public Shared Function IsParallelLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        If curve1.GetType.ToString <> curve2.GetType.ToString Then
            Return False
        End If
        If TypeOf (curve1) Is Line Then
            Dim current1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim current2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            If double_equals(current1.AngleTo(current2), 0) OrElse double_equals(current1.AngleTo(current2), Math.PI) Then
                Return True
            End If
        ElseIf TypeOf (curve1) Is Arc Then
            Dim tempArc1 As Arc = CType(curve1, Arc)
            Dim tempArc2 As Arc = CType(curve2, Arc)
            If RevitLibIxreVik.RevitClass.IsSameXYZ(tempArc1.Center, tempArc2.Center) Then
                Return True
            End If
        End If
        Return False

    End Function
    ''' <summary>
    ''' Absolute tolerance of 0.001, applied in this file to angles in radians.
    ''' </summary>
    Public Shared Function double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        If Math.Abs(a - b) < 0.001 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sets top to the highest point of an arc in the element's instance geometry: the arc centre
    ''' raised by its radius along the active view's UpDirection. Only arcs whose top lies less than
    ''' 1 foot below maxXyz.Z, or above it, count, and the first one found is used. The first
    ''' geometry object must be a GeometryInstance, and when no arc qualifies the index fails.
    ''' Example: a centre at Z 7 with radius 1.5 gives 8.5, which is kept when the box top is 8.6.
    ''' </summary>
    Private Shared Sub FindEleTop(ByVal testDoor As Element, ByRef top As Double, ByVal maxXyz As XYZ)

        Dim opt As Options = New Options()
        opt.IncludeNonVisibleObjects = True
        opt.ComputeReferences = True
        Dim gmeDoor As GeometryElement = testDoor.Geometry(opt)

        Dim gi As GeometryInstance = CType(gmeDoor(0), GeometryInstance)
        Dim giGeo As GeometryElement = gi.GetInstanceGeometry

        Dim fheightList As New List(Of Double)
        For Each gobj As GeometryObject In giGeo

            If TypeOf gobj Is Arc Then

                Dim arcl As Arc = CType(gobj, Arc)
                Dim centerarc As XYZ = arcl.Center + FuncIxreVik.PubModule.doc.ActiveView.UpDirection * arcl.Radius
                Dim df As Double = maxXyz.Z - centerarc.Z
                If df < 1 Then
                    fheightList.Add(centerarc.Z)
                End If

            End If
        Next
        top = Math.Round(fheightList(0), 3)
    End Sub
    ''' <summary>
    ''' These values match the direction integers used by CreateElevationView to place the marker
    ''' and by GetOutWall to choose its key.
    ''' </summary>
    Public Enum direction
        east = 0
        south = 1
        west = 2
        north = 3
    End Enum

    Public Class MyDictionaryComparer
        Implements IEqualityComparer(Of Double)
        Public Function Equals1(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Try
                Return x <> y
            Catch ex As Exception

            End Try
        End Function

        Public Function GetHashCode1(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return obj.GetHashCode()
        End Function

    End Class
End Class
