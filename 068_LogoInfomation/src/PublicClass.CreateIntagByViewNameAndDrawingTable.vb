' Builds a rebar detail view and schedule for selected host elements. CreateIntag prepares the
' view, clears the selection's old tags, groups the active view's Rebar and RebarInSystem ids by
' host, and isolates hosts, their rebar and nearby support elements. It then tags the rebar
' through CreateRebarTag, draws a schedule view through DrawingTable, and optionally places both
' views on a sheet. CreateRebarTag, GetTableTextNoteType and DelViewTag open their own
' transactions, so CreateIntag calls them only while its own transaction is closed. DrawingTable
' reads coll, newhostAndElem1 and bhList from ThreeDViewData.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports GraphicsMathLib.GetSolid
Imports RevitDevHelper
Imports RevitExtension
Imports System

Partial Public Class PublicClass

    ''' <summary>
    ''' tkValue is the sheet frame size handed to DesinDrawing.CreateDraw, scale goes only to
    ''' CreateView, and isdrawing decides whether a sheet is made at the end.
    ''' </summary>
    Public Shared Sub CreateIntag(ByVal doc As Document, ByVal uiDoc As UIDocument, ByVal selectIdList As List(Of ElementId), viewName As String, isdrawing As Boolean, tkValue As String, scale As Integer)
        Dim trans = New Transaction(doc, "EvenThing")
        ' CreateView runs before the empty-selection check below, so it happens even when nothing
        ' is selected.
        CreateView(doc, uiDoc, viewName, scale)
        '获取图纸框
        If tkValue = "" Then
            ' With no frame size given, the first element of the "出图设置" type supplies it, and "A2"
            ' is used when that element is missing or its value is blank.
            Dim tklist As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
            If tklist.Count > 0 Then
                tkValue = RevitLib.RevitDBOClass.GetPropertyValue(tklist(0), "图纸框大小", doc)
            End If
            If tkValue = "" Then
                tkValue = "A2"
            End If
        End If

        ' A Nothing or empty selection stops here, after the view and frame size are already
        ' prepared.
        If selectIdList Is Nothing OrElse selectIdList.Count = 0 Then
            Return
        End If
        '删除当前视图中所选构件的标记
        DelViewTag(doc, selectIdList)

        ' Keys are selected host ids and values are the rebar ids in the active view hosted by
        ' them; a host with no rebar gets no key.
        Dim hostRebarDic = New Dictionary(Of ElementId, List(Of ElementId))
        ' Collecting with the active view id limits the search to rebar visible in that view.
        Dim RebarIdList As List(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Rebar)).ToElementIds()
        For Each rebarId In RebarIdList
            Dim tempRebar = CType(doc.GetElement(rebarId), Rebar)
            If Not selectIdList.Contains(tempRebar.GetHostId()) Then
                Continue For
            End If

            If Not hostRebarDic.ContainsKey(tempRebar.GetHostId()) Then
                hostRebarDic.Add(tempRebar.GetHostId(), New List(Of ElementId))
            End If

            hostRebarDic(tempRebar.GetHostId()).Add(rebarId)
        Next
        ' A second pass adds RebarInSystem ids to the same lists, so each host's list holds its
        ' Rebar ids first, then its RebarInSystem ids.
        RebarIdList = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(RebarInSystem)).ToElementIds()
        For Each rebarId In RebarIdList
            Dim tempRebar = CType(doc.GetElement(rebarId), RebarInSystem)
            If Not selectIdList.Contains(tempRebar.GetHostId()) Then
                Continue For
            End If

            If Not hostRebarDic.ContainsKey(tempRebar.GetHostId()) Then
                hostRebarDic.Add(tempRebar.GetHostId(), New List(Of ElementId))
            End If

            hostRebarDic(tempRebar.GetHostId()).Add(rebarId)
        Next
        ' The "可设置的支座" value is split on commas and each known name maps to a category, so "结构柱,墙"
        ' yields StructuralColumns then Walls. Unknown names are ignored, and with no settings
        ' element the list stays empty and no supports are searched.
        Dim elem As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
        Dim categroylist As List(Of BuiltInCategory) = New List(Of BuiltInCategory)()
        If elem.Count > 0 Then
            Dim value As String = RevitLib.RevitDBOClass.GetPropertyValue(elem(0), "可设置的支座", doc)
            Dim valueArr = value.Split(","c)
            For Each item In valueArr
                Select Case item
                    Case "结构基础"
                        categroylist.Add(BuiltInCategory.OST_StructuralFoundation)
                    Case "结构柱"
                        categroylist.Add(BuiltInCategory.OST_StructuralColumns)
                    Case "结构墙", "墙"
                        categroylist.Add(BuiltInCategory.OST_Walls)
                    Case "结构框架"
                        categroylist.Add(BuiltInCategory.OST_StructuralFraming)
                    Case "常规模型"
                        categroylist.Add(BuiltInCategory.OST_GenericModel)
                End Select
            Next
        End If

        Dim newIdList = New List(Of ElementId)()
        RebarIdList = New List(Of ElementId)()
        For Each selectId In selectIdList
            Dim tempElem = doc.GetElement(selectId)
            ' Only structural framing hosts get the support search, tested by comparing the
            ' category's hash code with the enum value.
            If BuiltInCategory.OST_StructuralFraming.GetHashCode = tempElem.Category.GetHashCode Then
                ' The view bounding box is widened by 0.03 on each side in X and Y only, so
                ' elements touching the beam's sides or ends fall inside while the height range is
                ' unchanged.
                Dim box = doc.GetElement(selectId).BoundingBox(doc.ActiveView)
                box.Max += New XYZ(0.03, 0.03, 0)
                box.Min -= New XYZ(0.03, 0.03, 0)
                For i = 0 To categroylist.Count - 1 Step 1
                    Dim templist As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBoxAndCategory(doc, categroylist(i), box)
                    Dim tempResultlist = New List(Of ElementId)()
                    For Each temp In templist
                        tempResultlist.Add(temp.Id)
                    Next

                    ' Walls whose "结构" parameter is 0 are dropped. The loop runs backwards so
                    ' RemoveAt does not shift entries not yet visited, and walls without that
                    ' parameter are kept.
                    If categroylist(i) = BuiltInCategory.OST_Walls Then
                        For j = tempResultlist.Count - 1 To 0 Step -1
                            Dim Wall = doc.GetElement(tempResultlist(j))
                            For Each p As Parameter In Wall.Parameters
                                If p.Definition.Name = "结构" Then
                                    If p.AsInteger() = 0 Then
                                        tempResultlist.RemoveAt(j)
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                    ' Nothing removes duplicates, so an element near two beams, or found under two
                    ' names for walls, is added more than once.
                    newIdList.AddRange(tempResultlist)
                Next
            End If
            ' The host itself is always kept visible, and its rebar ids also go into RebarIdList
            ' for the display settings below.
            newIdList.Add(selectId)
            If Not hostRebarDic.ContainsKey(selectId) Then
                Continue For
            End If

            RebarIdList.AddRange(hostRebarDic(selectId))
            newIdList.AddRange(hostRebarDic(selectId))
        Next

        Try
            trans.Start()
            ' Converting the temporary isolation to permanent leaves every other element hidden in
            ' the view after the command ends.
            doc.ActiveView.IsolateElementsTemporary(newIdList)
            doc.ActiveView.ConvertTemporaryHideIsolateToPermanent()
            For Each rebarId In RebarIdList
                Dim temp = doc.GetElement(rebarId)
                If TypeOf (temp) Is Rebar Then
                    ' The active view must be a View3D here; otherwise the cast throws and the
                    ' catch rolls back the isolation as well.
                    CType(temp, Rebar).SetSolidInView(CType(doc.ActiveView, View3D), True)
                End If
                If TypeOf (temp) Is Rebar Then
                    CType(temp, Rebar).SetUnobscuredInView(doc.ActiveView, True)
                End If

                If TypeOf (temp) Is RebarInSystem Then
                    CType(temp, RebarInSystem).SetSolidInView(CType(doc.ActiveView, View3D), True)
                End If
                If TypeOf (temp) Is RebarInSystem Then
                    CType(temp, RebarInSystem).SetUnobscuredInView(doc.ActiveView, True)
                End If
            Next

            trans.Commit()
        Catch ex As Exception
            ' After a failure the stack trace is shown and the work is rolled back, but execution
            ' still goes on to tagging.
            MsgBox(ex.StackTrace, vbOKOnly, "提示")

            trans.RollBack()
        End Try

        ' Tagging runs only after the transaction above is closed, because CreateRebarTag starts
        ' its own.
        CreateRebarTag(doc, hostRebarDic)

        '创建明细表
        Dim viewlist = New List(Of String)()
        Dim viewIdList = New List(Of ElementId)()
        ' The text types are prepared before trans.Start, because GetTableTextNoteType opens its
        ' own transaction.
        Dim typelist = GetTableTextNoteType(doc)
        Try
            trans.Start()
            Dim tempIdList = New List(Of ElementId)()
            For Each item In hostRebarDic.Keys.ToList()
                Dim viewname1 = doc.GetElement(item).Name
                If viewlist.Contains(viewname1) Then
                    Continue For
                End If

                Call viewlist.Add(viewname1)
                Call tempIdList.Add(item)
            Next

            If tempIdList.Count > 0 Then
                Call DrawingTable(doc, tempIdList, Nothing, viewIdList, typelist)
            End If

            ' viewIdList ends up holding the schedule view from DrawingTable first, followed by
            ' the active view, and that order is what CreateDraw receives.
            Call viewIdList.Add(doc.ActiveView.Id)
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, vbOKOnly, "提示")

            trans.RollBack()
            ' A schedule failure returns early, so no sheet is created.
            Return
        End Try

        If isdrawing Then
            '创建图纸
            DesinDrawing.CreateDraw(doc, viewIdList, tkValue)
        End If

    End Sub

    ''' <summary>
    ''' For each host, the four-argument overload adds its tags to taglist and adds to newIdList the
    ''' ids to retype. All of them are then switched to GetRebarTag's type in one ChangeTypeId call.
    ''' On any exception everything is rolled back and an empty list is returned, so callers get
    ''' either all the tags or none.
    ''' </summary>
    Public Shared Function CreateRebarTag(doc As Document, hostRebarDic As Dictionary(Of ElementId, List(Of ElementId))) As List(Of Element)
        Dim taglist As List(Of Element)
        taglist = New List(Of Element)()
        Dim newtrans As Transaction = New Transaction(doc, "eventhing")
        Try
            newtrans.Start()
            Dim rebarTagTypeId As ElementId = GetRebarTag(doc)
            Dim newIdList As List(Of ElementId) = New List(Of ElementId)()
            ' ToList takes a snapshot of the keys before the overload is called with the same
            ' dictionary.
            For Each item In hostRebarDic.Keys.ToList()
                If Not hostRebarDic.ContainsKey(item) Then
                Else
                    taglist.AddRange(CreateRebarTag(doc, hostRebarDic, item, newIdList))
                End If
            Next

            Call Element.ChangeTypeId(doc, newIdList, rebarTagTypeId)
            newtrans.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, vbOKOnly, "提示")

            newtrans.RollBack()
            taglist.Clear()
        End Try

        Return taglist
    End Function

    ''' <summary>
    ''' Returns four text types in a fixed order: the header type, "tagcreatetext", "tagcreatetitle"
    ''' and "tagspecifications". They are added only after every edit succeeds, so an earlier
    ''' failure returns an empty list.
    ''' </summary>
    Public Shared Function GetTableTextNoteType(doc As Document) As List(Of TextNoteType)
        Dim newtrans As Transaction = New Transaction(doc, "Create TextNoteType")
        Dim typelist = New List(Of TextNoteType)()
        Try
            newtrans.Start()
            '标头
            Dim texttype As TextNoteType = CType(New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()(0), TextNoteType)
            ' Each parameter is set only when the type exposes it, so a missing one is skipped
            ' instead of throwing.
            If texttype.get_Parameter(CType(-1006314, BuiltInParameter)) IsNot Nothing Then
                Call texttype.get_Parameter(CType(-1006314, BuiltInParameter)).[Set](1)
            End If

            If texttype.get_Parameter(CType(-1006301, BuiltInParameter)) IsNot Nothing Then
                Call texttype.get_Parameter(CType(-1006301, BuiltInParameter)).[Set](0.015)
            End If

            If texttype.get_Parameter(CType(-1006501, BuiltInParameter)) IsNot Nothing Then
                Call texttype.get_Parameter(CType(-1006501, BuiltInParameter)).[Set](0)
            End If

            Dim elemlist As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()
            Dim rebartagtexttype As TextNoteType = Nothing
            For Each item In elemlist
                ' An existing type with this name is reused, and its size is reset on every run;
                ' otherwise the first text type is duplicated, so the new type starts from that
                ' type's settings.
                If item.Name = "tagcreatetext" Then
                    rebartagtexttype = CType(item, TextNoteType)
                    Exit For
                End If
            Next

            If rebartagtexttype Is Nothing Then
                rebartagtexttype = CType(CType(elemlist(0), TextNoteType).Duplicate("tagcreatetext"), TextNoteType)
            End If

            If rebartagtexttype.get_Parameter(CType(-1006301, BuiltInParameter)) IsNot Nothing Then
                Call rebartagtexttype.get_Parameter(CType(-1006301, BuiltInParameter)).[Set](0.01)
            End If

            Dim sptypetitle As TextNoteType = Nothing
            For Each item In elemlist
                If item.Name = "tagcreatetitle" Then
                    sptypetitle = CType(item, TextNoteType)
                    Exit For
                End If
            Next

            If sptypetitle Is Nothing Then
                sptypetitle = CType(CType(elemlist(0), TextNoteType).Duplicate("tagcreatetitle"), TextNoteType)
            End If

            If sptypetitle.get_Parameter(CType(-1006301, BuiltInParameter)) IsNot Nothing Then
                Call sptypetitle.get_Parameter(CType(-1006301, BuiltInParameter)).[Set](0.013)
            End If

            Dim sptype As TextNoteType = Nothing
            For Each item In elemlist
                If item.Name = "tagspecifications" Then
                    sptype = CType(item, TextNoteType)
                    Exit For
                End If
            Next

            If sptype Is Nothing Then
                sptype = CType(CType(elemlist(0), TextNoteType).Duplicate("tagspecifications"), TextNoteType)
            End If

            If sptype.get_Parameter(CType(-1006301, BuiltInParameter)) IsNot Nothing Then
                Call sptype.get_Parameter(CType(-1006301, BuiltInParameter)).[Set](0.01)
            End If

            If sptype.get_Parameter(CType(-1006300, BuiltInParameter)) IsNot Nothing Then
                ' Besides its size, the specifications type also gets its font string set to
                ' "RomanS_cx".
                Call sptype.get_Parameter(CType(-1006300, BuiltInParameter)).[Set]("RomanS_cx")
            End If

            Call typelist.Add(texttype)
            Call typelist.Add(rebartagtexttype)
            Call typelist.Add(sptypetitle)
            Call typelist.Add(sptype)
            newtrans.Commit()
        Catch ex As Exception
            MsgBox(ex.StackTrace, vbOKOnly, "提示")

            newtrans.RollBack()
        End Try

        Return typelist
    End Function

    ''' <summary>
    ''' Finds IndependentTags in the active view whose tagged element, as resolved by the
    ''' RevitVersionClass helper, is in the selection, and deletes them in one call. A failure is
    ''' rolled back silently with no message.
    ''' </summary>
    Public Shared Sub DelViewTag(doc As Document, selectIdList As List(Of ElementId))
        Dim trans = New Transaction(doc, "evenThing")
        Dim delIdList = New List(Of ElementId)
        Dim list As List(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(IndependentTag)).ToElements()
        For i = 0 To list.Count - 1
            Dim tag = CType(list(i), IndependentTag)
            If selectIdList.Contains(RevitLib.RevitVersionClass.TaggedLoaclElementid(tag)) Then
                Call delIdList.Add(tag.Id)
            End If
        Next

        Try
            trans.Start()
            If delIdList.Count > 0 Then
                Call doc.Delete(delIdList)
            End If

            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try
    End Sub

    ''' <summary>
    ''' Strips every character found in the list, so "A:B[1]" returns "AB1" and an empty name
    ''' returns "". includeillegal is only ever set to True and never reset, so the caller must
    ''' initialise it.
    ''' </summary>
    Public Shared Function JudgeViewName(name As String, ByRef includeillegal As Boolean) As String
        Dim illegallist = New List(Of String) From {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
        Dim newViewName = ""
        For Each item As String In name
            If Not illegallist.Contains(item) Then
                newViewName += item
            Else
                includeillegal = True
            End If
        Next

        Return newViewName
    End Function


    ''' <summary>
    ''' selectId, when not Nothing, becomes the first table entry, ahead of selectIdList;
    ''' CreateIntag passes Nothing. The new schedule view's id is appended to viewList.
    ''' </summary>
    Private Shared Sub DrawingTable(doc As Document, selectIdList As List(Of ElementId), selectId As ElementId, ByRef viewList As List(Of ElementId), typelist As List(Of TextNoteType))
        '钢筋明细表
        Dim titlelist = New List(Of String)()
        titlelist.Add("构件名称")
        titlelist.Add("钢筋编号")
        titlelist.Add("规格")
        titlelist.Add("钢筋简图(mm)")
        titlelist.Add("下料长度(mm)")
        titlelist.Add("根数")
        titlelist.Add("总重(Kg)")

        Dim vpoption As ViewDuplicateOption
        vpoption = New ViewDuplicateOption()
        Dim newview As View = Nothing
        ' Each view in ThreeDViewData.coll is tried in turn, and the first whose duplicate casts
        ' to ViewPlan is used. At least one must succeed, or newview stays Nothing and the
        ' collector below throws into the caller's Try.
        For Each item In ThreeDViewData.coll
            Try
                newview = CType(doc.GetElement(CType(item, View).Duplicate(vpoption)), ViewPlan)
                Exit For
            Catch ex As Exception

            End Try
        Next

        ' Every element in the duplicated view that can be hidden is hidden, so the view shows
        ' only what DrawTable draws into it afterwards.
        Dim idlist As List(Of ElementId) = New FilteredElementCollector(doc, newview.Id).ToElementIds()
        Dim hidelist As List(Of ElementId) = New List(Of ElementId)()
        For Each item In idlist
            Dim elem = doc.GetElement(item)
            If elem.CanBeHidden(newview) Then
                hidelist.Add(item)
            End If
        Next

        '隐藏
        newview.HideElements(hidelist)

        Dim tableIdList = New List(Of ElementId)()
        If selectId IsNot Nothing Then
            tableIdList.Add(selectId)
        End If

        If selectIdList IsNot Nothing Then
            tableIdList.AddRange(selectIdList)
        End If

        '获取钢筋信息
        Dim listdata As List(Of RebarDataClass) = New List(Of RebarDataClass)()
        ' GetReabrInfo fills listdata for the chosen hosts using newhostAndElem1. DrawTable then
        ' draws the "钢筋明细表" table starting at (0, 0) in the new view, with the prepared text
        ' types, headers and bhList.
        GetReabrInfo(doc, tableIdList, ThreeDViewData.newhostAndElem1, listdata)
        DrawTable(0, 0, listdata, doc, newview, "钢筋明细表", typelist, titlelist, ThreeDViewData.bhList)
        viewList.Add(newview.Id)
    End Sub

End Class
