' Creates rebar and host annotation in the active Revit view for structural elements the user
' picks. GetSelectIdList lets the user pick elements, checks the pick against the set of rebar
' hosts, and returns the picked ids. GetViewConfigure asks for a view name through a dialog that
' receives the existing view names. CreateRebarTag groups a host's rebar by number and class,
' colours each group, writes summed quantities into marks and places leadered tags fanned out
' around the host, while CreateHostTag puts one category-specific tag at the host's centre. The
' methods that create tags or change parameters or overrides modify the document, so they must run
' inside an open transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib
Imports SqlDbOperating

Partial Public Class PublicClass
    ''' <summary>
    ''' Returns the picked ids, or an empty list in three cases: picking is cancelled, picking
    ''' fails, or logoViewClass.PDisHaveRaber returns False for the pick against the rebar host ids.
    ''' </summary>
    Public Shared Function GetSelectIdList(doc As Document, uidoc As UIDocument, typeIdList As List(Of Integer)) As List(Of ElementId)
        Dim reList As New List(Of Reference)
        Dim selType As New SelectEleType
        selType.CategoryIdList = typeIdList
        ' PickObjects throws when the user presses Esc, so the catch turns a cancelled pick into
        ' an empty result rather than an error.
        Try
            reList = uidoc.Selection.PickObjects(ObjectType.Element, selType, "请选择需要出图的构件")
        Catch ex As Exception
            Return New List(Of ElementId)
        End Try

        ' Builds the distinct host ids of every Rebar element in the document; the Contains check
        ' keeps each host once even when it carries many bars.
        Dim rebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
        Dim HostRegionIdList As New List(Of ElementId)
        For i As Integer = 0 To rebarList.Count - 1
            Dim tmprebar As Rebar = rebarList(i)
            If Not HostRegionIdList.Contains(tmprebar.GetHostId()) Then
                HostRegionIdList.Add(tmprebar.GetHostId())
            End If
        Next
        If Not logoViewClass.PDisHaveRaber(doc, HostRegionIdList, reList, 0, True) Then
            Return New List(Of ElementId)
        Else
            Dim relist2 As New List(Of ElementId)
            For Each re As Reference In reList
                relist2.Add(re.ElementId)
            Next
            Return relist2
        End If

    End Function
    ''' <summary>
    ''' Only viewName is written, and only when the dialog closes with OK; otherwise the caller's
    ''' value is left unchanged.
    ''' </summary>
    Public Shared Sub GetViewConfigure(doc As Document, key As String, ByRef viewName As String, ByRef isdrawing As Boolean)

        Dim selectid As New List(Of ElementId)
        Dim ViewNamelist As New List(Of String)
        ' The names of every 3D, plan and section view are handed to the dialog as ListName,
        ' together with doc and the key as ComponentType.
        Dim currentView As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements()
        currentView.AddRange((New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToElements()))
        currentView.AddRange((New FilteredElementCollector(doc).OfClass(GetType(ViewSection)).ToElements()))
        For Each ee In currentView
            Dim item As View = ee
            ViewNamelist.Add(item.Name)
        Next

        Dim handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle

        Dim rebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
        Dim HostRegionIdList As New List(Of ElementId)
        For i As Integer = 0 To rebarList.Count - 1
            Dim tmprebar As Rebar = rebarList(i)
            If Not HostRegionIdList.Contains(tmprebar.GetHostId()) Then
                HostRegionIdList.Add(tmprebar.GetHostId())
            End If
        Next
        Dim nameFrm As New ViewNameFrm
        nameFrm.doc = doc
        nameFrm.ListName = ViewNamelist
        nameFrm.ComponentType = key
        If nameFrm.ShowDialog() = DialogResult.OK Then
            viewName = nameFrm.TextBox1.Text.ToString
        End If
        nameFrm.Dispose()

    End Sub
    ''' <summary>
    ''' Tags every rebar group of the host selectId in the active view and returns the tags. Each
    ''' new tag id is also appended to IndependtagList, which the caller sees because the list
    ''' object is shared even though it is passed ByVal. hostRebarDic must contain selectId or the
    ''' lookup below throws.
    ''' </summary>
    Private Shared Function CreateRebarTag(doc As Document, hostRebarDic As Dictionary(Of ElementId, List(Of ElementId)), selectId As ElementId, ByVal IndependtagList As List(Of ElementId)) As List(Of Element)

        Dim TagList As New List(Of Element)
        ' Stays at -1 when no fill pattern name contains the solid-fill text, and the overrides
        ' below then receive that id.
        Dim filledID As ElementId = New ElementId(-1)
        Dim filledlist = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
        For i As Integer = 0 To filledlist.Count - 1
            If filledlist(i).Name.Contains("实体填充") Then
                filledID = filledlist(i).Id
                Exit For
            End If
        Next

        Dim ele = doc.GetElement(selectId)
        ' Centre of the host's box in the active view; each group is placed left or right of xstar
        ' and above or below zstar.
        Dim box = ele.BoundingBox(doc.ActiveView)
        Dim xstar = (box.Max.X + box.Min.X) / 2
        Dim ystar = (box.Max.Y + box.Min.Y) / 2
        Dim zstar = (box.Max.Z + box.Min.Z) / 2
        ' The host kind (column, wall, beam or slab) is passed to GetRebarClassName; other
        ' categories leave it empty.
        Dim type = ""
        Select Case ele.Category.Id.IntegerValue
            Case BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns
                type = "柱"
            Case BuiltInCategory.OST_Walls
                type = "墙"
            Case BuiltInCategory.OST_StructuralFraming
                type = "梁"
            Case BuiltInCategory.OST_Floors
                type = "板"
            Case Else

        End Select
        ' Each RebarInSystem gets its own key from its id plus the mesh suffix, so those elements
        ' are never merged. Other bars that share the same "钢筋编号" value and class name share one
        ' key of the form "number,class".
        Dim hostRebardic2 As New Dictionary(Of String, List(Of ElementId))
        For Each tmpid In hostRebarDic(selectId)
            Dim tmpele As Element = doc.GetElement(tmpid)
            If TypeOf tmpele Is RebarInSystem Then
                If Not hostRebardic2.ContainsKey(tmpele.Id.ToString() & "钢筋网") Then
                    hostRebardic2.Add(tmpele.Id.ToString() & "钢筋网", New List(Of ElementId))
                End If
                hostRebardic2(tmpele.Id.ToString() & "钢筋网").Add(tmpid)
            Else
                Dim ISIsHoop As Boolean = GetIsHoop(tmpele)
                Dim rebarNum As String = ""
                For Each tmppara As Parameter In tmpele.Parameters
                    If tmppara.Definition.Name = "钢筋编号" Then
                        rebarNum = tmppara.AsString()
                        Exit For
                    End If
                Next
                Dim RebarClassName = GetRebarClassName(doc, tmpele, ISIsHoop, type)
                RebarClassName = rebarNum & "," & RebarClassName
                If Not hostRebardic2.ContainsKey(RebarClassName) Then
                    hostRebardic2.Add(RebarClassName, New List(Of ElementId))
                End If
                hostRebardic2(RebarClassName).Add(tmpid)
            End If
        Next

        Dim colorlist As New List(Of Color)
        colorlist.Add(New Color(255, 0, 255))
        colorlist.Add(New Color(0, 255, 0))
        colorlist.Add(New Color(0, 128, 255))
        colorlist.Add(New Color(255, 128, 0))
        colorlist.Add(New Color(255, 0, 0))
        colorlist.Add(New Color(193, 164, 62))
        colorlist.Add(New Color(128, 0, 128))
        colorlist.Add(New Color(0, 64, 64))
        colorlist.Add(New Color(0, 251, 251))
        colorlist.Add(New Color(0, 0, 255))

        Dim independtag As IndependentTag = Nothing
        Dim viewColor = New Color(0, 255, 0)
        Dim LinColor = New Color(255, 128, 64)
        Dim tmpnum = 0, scmax = 0, xzmax = 0, scmin = 0, xzmin = 0, IsHorZizhu As Boolean
        Dim index = 0
        For Each kvp As KeyValuePair(Of String, List(Of ElementId)) In hostRebardic2
            '这个是主体填充颜色
            Dim overideGraph = New OverrideGraphicSettings()
            IsHorZizhu = False
            ' Each group's rebar lines, fill and tag take the same colour from the list. With ten
            ' colours, the eleventh group (index 10) cycles back to the first.
            LinColor = colorlist(index Mod colorlist.Count)
            overideGraph.SetProjectionLineColor(LinColor)
            viewColor = colorlist(index Mod colorlist.Count)
            Call RevitVersionClass.SetProjectionFillColor(overideGraph, LinColor)
            Call RevitVersionClass.SetProjectionFillPatternId(overideGraph, filledID)
            Dim overideGraphSolid = New OverrideGraphicSettings()
            overideGraphSolid.SetProjectionLineColor(viewColor)
            Call RevitVersionClass.SetProjectionFillColor(overideGraphSolid, viewColor)
            Call RevitVersionClass.SetProjectionFillPatternId(overideGraphSolid, filledID)
            ' Sums the "数量" (quantity) parameter over the group, so bars of 4 and 6 give 10. That
            ' total is written as text into the "标记" mark of every member.
            Dim sumc = 0
            For Each tmpid As ElementId In kvp.Value
                For Each tmppara As Parameter In doc.GetElement(tmpid).Parameters
                    If tmppara.Definition.Name = "数量" Then
                        sumc += tmppara.AsInteger()
                        Exit For
                    End If
                Next
            Next
            For Each tmpid As ElementId In kvp.Value
                For Each tmppara As Parameter In doc.GetElement(tmpid).Parameters
                    If tmppara.Definition.Name = "标记" Then
                        tmppara.Set(sumc.ToString())
                        Exit For
                    End If
                Next
            Next

            ' The first bar of the group anchors the tag. At or above the host centre its box top
            ' corner is used; below the centre the bottom corner is used, and the vertical counter
            ' goes negative so the tag head moves downward.
            Dim tmpele As Element = doc.GetElement(kvp.Value(0))
            Dim box2 = tmpele.BoundingBox(doc.ActiveView).Max
            Dim fxstar = 1
            Dim madx = 0
            If box2.Z < zstar Then
                xzmin -= 1
                madx = xzmin
                box2 = tmpele.BoundingBox(doc.ActiveView).Min
            Else
                xzmax += 1
                madx = xzmax
            End If

            ' The left and right sides keep separate counters, so the nth group on a side is
            ' pushed n × 1.5 ft further out along the view's right direction; tmpnum gives the
            ' sign.
            If box2.X < xstar Then
                IsHorZizhu = True
                scmin += 1
                fxstar = scmin
                tmpnum = -1

            Else
                scmax += 1
                tmpnum = 1
                fxstar = scmax
            End If
            ' Drops the number and comma from the key, so key "3,X" gives tag text "X". Replace
            ' removes every occurrence of that prefix, not only the leading one.
            Dim tagtxt = kvp.Key
            If kvp.Key.IndexOf(","c) >= 0 Then
                tagtxt = tagtxt.Replace(kvp.Key.Substring(0, kvp.Key.IndexOf(","c) + 1), "")
            End If
            ' Mesh groups get the fixed mesh text, and the host's surfaces are drawn 70 percent
            ' transparent in the active view.
            If kvp.Key.Contains("钢筋网") Then
                tagtxt = "钢筋网"

                Dim overideGraphWang = New OverrideGraphicSettings()
                overideGraphWang.SetSurfaceTransparency(70)
                doc.ActiveView.SetElementOverrides(selectId, overideGraphWang)
            End If

            ' The tag text goes into the first bar's "注释" (comments) parameter; for a generic
            ' model host it is overwritten with the fixed longitudinal-bar text.
            For Each tmppara As Parameter In tmpele.Parameters
                If tmppara.Definition.Name = "注释" Then
                    tmppara.Set(tagtxt)
                    If ele.Category.Id.IntegerValue = BuiltInCategory.OST_GenericModel Then
                        tmppara.Set("纵筋")
                    End If
                    Exit For
                End If
            Next

            ' The tag is created at the anchor corner, and its leader and head are then
            ' repositioned below.
            independtag = RevitVersionClass.IndependentTagCreate(doc, doc.ActiveView.Id, New Reference(tmpele), True, Autodesk.Revit.DB.TagMode.TM_ADDBY_CATEGORY, Autodesk.Revit.DB.TagOrientation.Horizontal, box2)

            ' Sets the tag's "引线" and "引线类型" parameters to 1 where present.
            For Each tmppara As Parameter In independtag.Parameters
                If tmppara.Definition.Name = "引线" Then
                    tmppara.Set(1)
                End If
                If tmppara.Definition.Name = "引线类型" Then
                    tmppara.Set(1)
                End If
            Next

            ' The tag and the group's bars get the same colour with the solid fill pattern.
            doc.ActiveView.SetElementOverrides(independtag.Id, overideGraphSolid)
            For Each tmpid As ElementId In kvp.Value
                doc.ActiveView.SetElementOverrides(tmpid, overideGraph)
            Next
            ' Worked example: take the second group on the right that is also the first group
            ' above centre. It gives fxstar 2, tmpnum 1 and madx 1. The elbow then sits 3 ft right
            ' of the anchor, and the head sits 2 ft higher, then offset 0.229 ft in X and Y.
            Dim box2can = box2 + doc.ActiveView.RightDirection * fxstar * 1.5 * tmpnum
            Dim boxtopEnd = box2can + New XYZ(0, 0, 2) * madx
            boxtopEnd = New XYZ(boxtopEnd.X + 0.229, boxtopEnd.Y + 0.229, boxtopEnd.Z)
            ' Revit only allows the leader end to be set when the end condition is Free, so this
            ' must come before SetLeaderEnd.
            independtag.LeaderEndCondition = LeaderEndCondition.Free
            independtag.HasLeader = True
            RevitVersionClass.SetLeaderElbow(doc, independtag, box2can)
            RevitVersionClass.SetLeaderEnd(doc, independtag, box2)
            independtag.TagHeadPosition = boxtopEnd
            IndependtagList.Add(independtag.Id)
            TagList.Add(independtag)
            index += 1
        Next
        Return TagList
    End Function

    ''' <summary>
    ''' Works on FuncIxreVik.PubModule.doc rather than a passed document. Hosts outside column,
    ''' wall, beam and slab get no tag. So does a host whose tag family is missing or has no types.
    ''' </summary>
    Public Shared Sub CreateHostTag(selectId As ElementId)
        Dim ele = FuncIxreVik.PubModule.doc.GetElement(selectId)
        Dim filledID As ElementId = New ElementId(-1)
        Dim filledlist = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
        For i As Integer = 0 To filledlist.Count - 1
            If filledlist(i).Name.Contains("实体填充") Then
                filledID = filledlist(i).Id
                Exit For
            End If
        Next
        Dim type = ""
        Dim FamilySymbol As Family = Nothing
        Dim typeid As ElementId = Nothing
        Select Case ele.Category.Id.IntegerValue
            Case BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns
                type = "柱"
                FamilySymbol = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "标记_结构柱")
            Case BuiltInCategory.OST_Walls
                type = "墙"
                FamilySymbol = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "标记_墙")
            Case BuiltInCategory.OST_StructuralFraming
                type = "梁"
                FamilySymbol = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "标记_结构梁")
            Case BuiltInCategory.OST_Floors
                type = "板"
                FamilySymbol = CreateDetailElement.GetFamily(FuncIxreVik.PubModule.doc, "板标记")
            Case Else

        End Select
        If FamilySymbol IsNot Nothing Then
            ' The first type of the family is used.
            Dim tmpidlist = RevitVersionClass.GetFamilySymbols(FamilySymbol)
            If tmpidlist.Count > 0 Then
                typeid = tmpidlist(0).Id
            End If
        End If
        Dim box = ele.BoundingBox(FuncIxreVik.PubModule.doc.ActiveView)
        Dim xstar = (box.Max.X + box.Min.X) / 2
        Dim ystar = (box.Max.Y + box.Min.Y) / 2
        Dim zstar = (box.Max.Z + box.Min.Z) / 2
        Dim tag As IndependentTag = Nothing
        If typeid IsNot Nothing Then
            ' The tag is placed at the centre of the host's active-view box, switched to that type
            ' and drawn cyan with the solid fill.
            tag = RevitVersionClass.IndependentTagCreate(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView.Id, New Reference(ele), True, Autodesk.Revit.DB.TagMode.TM_ADDBY_CATEGORY, Autodesk.Revit.DB.TagOrientation.Horizontal, New XYZ(xstar, ystar, zstar))
            tag.ChangeTypeId(typeid)
            Dim overideGraphSolid = New OverrideGraphicSettings()
            overideGraphSolid.SetProjectionLineColor(New Color(0, 255, 255))
            Call RevitVersionClass.SetProjectionFillColor(overideGraphSolid, New Color(0, 255, 255))
            Call RevitVersionClass.SetProjectionFillPatternId(overideGraphSolid, filledID)
            FuncIxreVik.PubModule.doc.ActiveView.SetElementOverrides(tag.Id, overideGraphSolid)
        End If

    End Sub
    ''' <summary>
    ''' Returns the id of the "数量类型和编号" type from the rebar tag family chosen by the project's rebar
    ''' annotation style, or Nothing when no such type exists.
    ''' </summary>
    Public Shared Function GetRebarTag(doc As Document) As ElementId
        ' The arrowhead type "实心箭头 15 度" is looked up by name among all element types; if it is
        ' absent, the tag type's arrowhead is left as it is.
        Dim symbollist As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements()
        Dim arrowid As ElementId = Nothing
        For i As Integer = 0 To symbollist.Count - 1
            If symbollist(i).Name = "实心箭头 15 度" Then
                arrowid = symbollist(i).Id
                Exit For
            End If
        Next
        Dim tagid As ElementId = Nothing
        Dim sql As String = Nothing
        sql = "Select * from Prj_TagInformation where prjname='钢筋标注样式'"
        Dim ds As System.Data.DataSet = Nothing
        ' Clears the parameters so that none left from an earlier query on the shared g_db are
        ' sent with this one.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, Nothing)
        ' The style value comes from the first row's prjvalue column. With no row it stays "1",
        ' and "0" also becomes "1", so the family is "钢筋标记1" in both cases; a stored 2 selects
        ' "钢筋标记2".
        Dim typefullName As String = "1"
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    typefullName = ds.Tables(0).Rows(0)("prjvalue")
                End If
            End If

        End If
        If typefullName = "0" Then
            typefullName = "1"
        End If
        typefullName = "钢筋标记" & typefullName
        Dim FamilySymbol As Family = CreateDetailElement.GetFamily(doc, typefullName)
        Dim tmpidlist = RevitVersionClass.GetFamilySymbols(FamilySymbol)
        For Each tmpele As Element In tmpidlist
            If tmpele.Name = "数量类型和编号" Then
                tagid = tmpele.Id
                If arrowid IsNot Nothing Then
                    ' The arrowhead is set on the type, so it applies to every tag of that type.
                    If tmpele.GetParameters("引线箭头") IsNot Nothing AndAlso tmpele.GetParameters("引线箭头").Count > 0 Then
                        tmpele.GetParameters("引线箭头")(0).Set(arrowid)
                    End If
                End If
                Exit For
            End If
        Next
        Return tagid
    End Function

End Class
