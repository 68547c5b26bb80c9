' Builds a locked, fine-detail, shaded 3D view for a set of selected host elements, then tags
' their rebar and draws tables, with an option to lay the results out as drawings. CreateIntag
' runs in fixed phases, each inside its own start/commit of one reused Transaction: set up the
' view, delete old tags, make rebar visible, then create tags and tables per host. The phases
' share dictionaryHostRebar, which maps each host id to its rebar ids. CreateView is separate: it
' creates a fresh isometric view with the same display settings and makes it active.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitLib

Partial Public Class PublicClass
    ''' <summary>
    ''' Requires the active view to be a View3D, because the cast below sits outside any Try and
    ''' throws for other view kinds.
    ''' </summary>
    Public Shared Sub CreateIntag(doc As Document, uiDoc As UIDocument, selectIdList As List(Of ElementId), isdrawing As Boolean, tkValue As String, scale As Integer)
        ' Rebar is collected from the view that is active on entry, before any duplicate replaces
        ' it.
        Dim allRebarids As List(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Rebar)).ToElementIds()

        ' An empty frame size is first read from "图纸框大小" on the first "出图设置" element and falls
        ' back to "A2", so "" becomes "A2" when no setting exists.
        If tkValue = "" Then
            Dim modelsettinglist As List(Of Element) = GetRevitElementClass.GetElementType(doc, "出图设置")
            If modelsettinglist.Count > 0 Then
                tkValue = RevitDBOClass.GetPropertyValue(modelsettinglist(0), "图纸框大小", doc)
            End If
            If tkValue = "" Then
                tkValue = "A2"
            End If
        End If

        ' This check runs after the frame-size lookup, so an empty selection returns before any
        ' transaction is started.
        If selectIdList Is Nothing OrElse selectIdList.Count = 0 Then
            Return
        End If
        ' This one Transaction is started and closed again in each phase; every Start depends on
        ' the previous phase having committed or rolled back.
        Dim transGroup As Transaction = New Transaction(doc, "EvenThing")
        Dim allFamilySym As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).ToElements()
        Dim ingTextNoteType As ElementId = Nothing

        ' The search keeps the first ViewFamilyType whose family is ThreeDimensional and returns
        ' before any change if the document has none.
        Dim dimTypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()
        Dim viewTypes As ViewFamilyType = Nothing
        For Each item In dimTypeList
            If TypeOf item Is ViewFamilyType = False Then
                Continue For
            End If
            If CType(item, ViewFamilyType).ViewFamily <> ViewFamily.ThreeDimensional Then
                Continue For
            End If
            viewTypes = CType(item, ViewFamilyType)
            Exit For
        Next
        If viewTypes Is Nothing Then Return

        Dim view As View3D = CType(uiDoc.ActiveView, View3D)
        Dim hasChange As Boolean = False
        Try
            transGroup.Start()
            Dim orignViewName = view.Name

            ' JudgeViewName decides, through hasChange, whether the current view is edited in
            ' place or duplicated under a new name.
            Dim newViewName = JudgeViewName(orignViewName, hasChange)

            If hasChange = True Then
                ' The names of all existing 3D views go to the dialog as ListName.
                Dim viewNameList As New List(Of String)
                Dim allView3D = New List(Of Element)
                allView3D.AddRange(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements())
                If Not allView3D Is Nothing Then
                    For Each newView In allView3D
                        Dim newView3d As View = CType(newView, View)
                        viewNameList.Add(newView3d.Name)
                    Next
                End If
                view = doc.GetElement(CType(uiDoc.ActiveView.Duplicate(ViewDuplicateOption.Duplicate), ElementId))
                Dim viewNameFrm = New ViewNameFrm
                viewNameFrm.doc = doc
                viewNameFrm.ListName = viewNameList
                ' If the dialog is not confirmed with OK, the duplicate keeps the name
                ' JudgeViewName proposed.
                If viewNameFrm.ShowDialog() = DialogResult.OK Then
                    newViewName = viewNameFrm.TextBox1.Text.ToString()
                End If
                view.Name = newViewName
            End If
            ' Locking the orientation lets tags be placed in this 3D view later.
            view.SaveOrientationAndLock()
            view.DetailLevel = ViewDetailLevel.Fine
            view.DisplayStyle = DisplayStyle.ShadingWithEdges

            ' A scale of zero or less leaves the view scale as it is; otherwise the parameter is
            ' located by its name "视图比例".
            If scale > 0 Then
                For Each param As Parameter In view.Parameters
                    If param.Definition.Name = "视图比例" Then
                        param.Set(scale)
                    End If
                Next
            End If

            transGroup.Commit()
        Catch ex As Exception
            ' Rolling back discards any duplicate, and the method stops before tags are touched.
            MsgBox("新建视图出错", MsgBoxStyle.OkOnly, "提示")
            transGroup.RollBack()
            Return
        End Try

        ' The active view switches only after the commit, because Revit refuses to change the
        ' active view while a transaction is open.
        If hasChange Then
            uiDoc.ActiveView = view
        End If
        '删除之前创建的标记
        Dim deletids = New List(Of ElementId)
        deletids.AddRange(New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElementIds())
        Dim rebarIntersecthostidList As New HashSet(Of ElementId)
        ' The HashSet merges ids when several selected elements intersect the same element.
        For Each selid In selectIdList
            Dim rebarlist As New List(Of Element)
            Call RevitIntersectClass.GetElementByInteserct(doc, doc.ActiveView.Id, doc.GetElement(selid), rebarlist)
            For Each item In rebarlist
                rebarIntersecthostidList.Add(item.Id)
            Next
        Next

        Dim deltagids = New List(Of ElementId)
        Dim alltags As List(Of Element) = New FilteredElementCollector(doc, uiDoc.ActiveView.Id).OfClass(GetType(IndependentTag)).ToElements()
        For i = 0 To alltags.Count - 1
            Dim tag As IndependentTag = alltags(i)
            ' Tags on selected elements are removed so that running the command again does not
            ' stack duplicate tags.
            If selectIdList.Contains(RevitVersionClass.TaggedLoaclElementid(tag)) Then
                deltagids.Add(tag.Id)
            End If
        Next
        '开始删除标记
        Try
            transGroup.Start()
            If deltagids.Count > 0 Then
                doc.Delete(deltagids)
            End If
            transGroup.Commit()
        Catch ex As Exception
            ' A failed delete is rolled back with no message, and processing continues.
            transGroup.RollBack()
        End Try

        Dim dictionaryHostRebar As New Dictionary(Of ElementId, List(Of ElementId))

        ' hostRebarids starts as the same list object as allRebarids; each Rebar id is filed under
        ' its host, for example rebars r1 and r2 in beam B give B → [r1, r2].
        Dim hostRebarids As List(Of ElementId) = allRebarids
        For Each rebarid In hostRebarids
            Dim rebar As Rebar = doc.GetElement(rebarid)
            If dictionaryHostRebar.ContainsKey(rebar.GetHostId()) = False Then
                dictionaryHostRebar.Add(rebar.GetHostId, New List(Of ElementId))
            End If
            dictionaryHostRebar(rebar.GetHostId()).Add(rebarid)

            ' A rebar whose host is in the intersect set joins that set too.
            If rebarIntersecthostidList.Contains(rebar.GetHostId()) Then
                rebarIntersecthostidList.Add(rebarid)
            End If
        Next

        ' RebarInSystem ids come from the now-active view and are added to the same map, so one
        ' host's list can hold both kinds.
        hostRebarids = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(RebarInSystem)).ToElementIds()
        For Each rebarid In hostRebarids
            Dim rebar As RebarInSystem = doc.GetElement(rebarid)
            If dictionaryHostRebar.ContainsKey(rebar.GetHostId()) = False Then
                dictionaryHostRebar.Add(rebar.GetHostId, New List(Of ElementId))
            End If
            dictionaryHostRebar(rebar.GetHostId()).Add(rebarid)
        Next

        Dim modelsetlist As List(Of Element) = GetRevitElementClass.GetElementType(doc, "出图设置")
        Dim catego4 As New List(Of BuiltInCategory)
        If modelsetlist.Count > 0 Then
            Dim boxxyz = RevitDBOClass.GetPropertyValue(modelsetlist(0), "可设置的支座", doc)
            ' The setting is split on commas with no trimming, so only exact entries map to
            ' categories; "结构柱,墙" yields columns and walls, and unknown entries are ignored.
            Dim boxxyzarrary = boxxyz.Split(","c)
            For Each item In boxxyzarrary
                Select Case item
                    Case "结构基础"
                        catego4.Add(BuiltInCategory.OST_StructuralFoundation)
                    Case "结构柱"
                        catego4.Add(BuiltInCategory.OST_StructuralColumns)
                    Case "结构墙", "墙"
                        catego4.Add(BuiltInCategory.OST_Walls)
                    Case "结构框架"
                        catego4.Add(BuiltInCategory.OST_StructuralFraming)
                    Case "常规模型"
                        catego4.Add(BuiltInCategory.OST_GenericModel)
                End Select
            Next
        End If


        For Each item In selectIdList
            Dim element = doc.GetElement(item)

            ' Only selected elements whose category hash equals that of the framing enum value get
            ' a support search.
            If BuiltInCategory.OST_StructuralFraming.GetHashCode = element.Category.GetHashCode() Then
                Dim box = doc.GetElement(item).get_BoundingBox(doc.ActiveView)

                ' The box grows by 0.03 feet in X and Y but not Z, so supports that only touch the
                ' beam's sides or ends are still caught.
                box.Max = box.Max + New XYZ(0.03, 0.03, 0.0)
                box.Min = box.Min - New XYZ(0.03, 0.03, 0.0)

                For i = 0 To catego4.Count - 1
                    Dim boxxyzlist As List(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(doc, catego4(i), box)
                    If catego4(i) = BuiltInCategory.OST_Walls Then
                        ' The loop walks backwards so that RemoveAt does not shift items not yet
                        ' visited; a wall is dropped when its first "结构" parameter is 0.
                        For m = boxxyzlist.Count - 1 To 0 Step -1
                            For Each param As Parameter In boxxyzlist.Item(m).Parameters
                                If param.Definition.Name = "结构" Then
                                    If param.AsInteger = 0 Then
                                        boxxyzlist.RemoveAt(m)
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                Next
            End If
        Next
        ' This appends the RebarInSystem ids to the list collected at entry, so the next loop
        ' covers both rebar kinds.
        allRebarids.AddRange(hostRebarids)
        Try
            transGroup.Start()
            ' Each rebar is set solid and unobscured in the active view so it shows through host
            ' faces in the shaded display.
            For Each item In allRebarids
                Dim element = doc.GetElement(item)
                If TypeOf element Is Rebar Then
                    CType(element, Rebar).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf element Is Rebar Then
                    CType(element, Rebar).SetUnobscuredInView(doc.ActiveView, True)
                End If
                If TypeOf element Is RebarInSystem Then
                    CType(element, RebarInSystem).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf element Is RebarInSystem Then
                    CType(element, RebarInSystem).SetUnobscuredInView(doc.ActiveView, True)
                End If
            Next
            transGroup.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
            transGroup.RollBack()
        End Try

        Dim textNoteTypes As List(Of TextNoteType) = GetTableTextNoteType(doc)
        Dim newCreateviewids = New List(Of ElementId)
        Try
            transGroup.Start()
            Dim deleterebarids = New List(Of ElementId)
            ' GetRebarTag supplies the type id that is applied below to every id CreateRebarTag
            ' gathers in deleterebarids.
            ingTextNoteType = GetRebarTag(doc) '类型
            For Each selectid In selectIdList
                ' Selected elements with no rebar in the map are skipped completely: no tag, no
                ' table, and no view id is added.
                If dictionaryHostRebar.ContainsKey(selectid) = False Then
                    Continue For
                End If
                CreateRebarTag(doc, dictionaryHostRebar, selectid, deleterebarids)

                DrawingTable(doc, selectIdList, selectid, newCreateviewids, textNoteTypes)
                ' The active view id is appended once per host processed, after whatever
                ' DrawingTable adds to the list, so it can appear more than once.
                newCreateviewids.Add(doc.ActiveView.Id)
                CreateHostTag(selectid)
            Next
            ' All collected tag ids change type in one call, inside the same transaction as their
            ' creation.
            FamilyInstance.ChangeTypeId(doc, deleterebarids, ingTextNoteType)
            transGroup.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
            transGroup.RollBack()
        End Try

        ' Drawing uses the view ids gathered above and the resolved frame size, even when an
        ' earlier phase rolled back.
        If isdrawing Then
            Call DesinDrawing.CreateDraw(doc, newCreateviewids, tkValue)
        End If
    End Sub

    ''' <summary>
    ''' Creates and activates a new isometric 3D view; a name already in use makes the assignment
    ''' throw, which rolls back the new view.
    ''' </summary>
    Public Shared Sub CreateView(doc As Document, uiDoc As UIDocument, viewName As String, scale As Integer)
        Dim transGroup As Transaction = New Transaction(doc, "EvenThing")
        Dim dimTypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()
        Dim viewTypes As ViewFamilyType = Nothing
        For Each item In dimTypeList
            If TypeOf item Is ViewFamilyType = False Then
                Continue For
            End If
            If CType(item, ViewFamilyType).ViewFamily <> ViewFamily.ThreeDimensional Then
                Continue For
            End If
            viewTypes = CType(item, ViewFamilyType)
            Exit For
        Next
        If viewTypes Is Nothing Then Return

        Dim view As View3D = Nothing
        Try
            transGroup.Start()
            view = View3D.CreateIsometric(doc, viewTypes.Id)
            view.SaveOrientationAndLock()
            view.DetailLevel = ViewDetailLevel.Fine
            view.DisplayStyle = DisplayStyle.ShadingWithEdges
            view.Name = viewName
            If scale > 0 Then
                For Each param As Parameter In view.Parameters
                    If param.Definition.Name = "视图比例" Then
                        param.Set(scale)
                    End If
                Next
            End If
            transGroup.Commit()
        Catch ex As Exception
            MsgBox("新建视图出错", MsgBoxStyle.OkOnly, "提示")
            transGroup.RollBack()
            Return
        End Try
        ' The new view is activated only after a successful commit; every failure path returns
        ' before this line.
        uiDoc.ActiveView = view
    End Sub

End Class
