' Applies per-view floor fill overrides in Revit by creating or reusing named parameter filters;
' it can also delete a filter by name or call the form's SaveSqlData. A caller sets the public
' fields and flags, then raises the external event so Execute runs in Revit's API context. IsSave
' wins and returns early; otherwise deletion runs before creation. For creation, each listed view
' is switched to shaded-with-edges and handed with DataSoure to CreateSelectionFilter, which makes
' one filter per row from a shared prefix, nodeName and the row's Offset. nodeName also decides
' whether rows match floors by type name or by height offset.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Public Class FloorFilleventHandler
    Implements IExternalEventHandler
    Public doc As Document
    Public fiterName As String
    Public isDelete As Boolean = False
    ''' <summary>
    ''' Ids of the views to process; Nothing entries are skipped.
    ''' </summary>
    Public listView As List(Of ElementId)
    Public DataSoure As List(Of FloorClass)
    ''' <summary>
    ''' Selects the matching mode in CreateSelectionFilter and forms part of every filter name.
    ''' </summary>
    Public nodeName As String

    Public isCreate As Boolean = False
    ''' <summary>
    ''' Refreshed at the start of each create run and searched by name when a row's Fillstyle is
    ''' resolved.
    ''' </summary>
    Public fillPatternElementFilter As List(Of Element)
    Public pForm As FloorBanFill
    Public IsSave As Boolean = False
    ''' <summary>
    ''' Shared prefix of every filter this handler creates, used later to recognise its own filters
    ''' on a view.
    ''' </summary>
    Private Const common As String = "楼板偏移填充# "
    ''' <summary>
    ''' The flags are independent, so one call can both delete and create; only IsSave and isCreate
    ''' are reset here.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        If IsSave = True Then
            pForm.SaveSqlData()
            IsSave = False
            Exit Sub
        End If
        If isDelete = True Then
            DeleteSelectionFilterElement(fiterName, doc.ActiveView)
        End If
        If isCreate = True Then
            fillPatternElementFilter = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).ToElements().ToList()
            For Each ele In listView
                If ele Is Nothing Then
                    Continue For
                End If
                Dim view As View = doc.GetElement(ele)
                ' Browser views get no display style change, and CreateSelectionFilter rejects
                ' them.
                If view.ViewType <> ViewType.ProjectBrowser AndAlso view.ViewType <> ViewType.SystemBrowser Then
                    Dim acttran As New Transaction(doc, "modify view color")
                    acttran.Start()
                    view.DisplayStyle = DisplayStyle.ShadingWithEdges
                    acttran.Commit()
                End If
                CreateSelectionFilter(view, DataSoure)
            Next
            ' CreateSelectionFilter clears isCreate when it meets a browser view, so success is
            ' shown only if every processed view was a real view.
            If isCreate = True Then
                MsgBox("应用成功", MsgBoxStyle.Information, "提示")
            End If
            isCreate = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes the first filter whose name matches exactly, in its own transaction; if none
    ''' matches, nothing happens.
    ''' </summary>
    Private Sub DeleteSelectionFilterElement(fiterName As String, activeView As View)
        Dim ele As ElementId = Nothing
        Dim fes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FilterElement)).ToElements()
        For Each fe As FilterElement In fes
            If fe.Name = fiterName Then
                ele = fe.Id
                Exit For
            End If
        Next
        If Not ele Is Nothing Then
            Dim tran As Transaction = New Transaction(doc, "Delete filter")
            tran.Start()
            doc.Delete(ele)
            tran.Commit()
        End If
    End Sub

    Public Sub CreateSelectionFilter(view As View, dataSoure As List(Of FloorClass))
        Dim FilterName As String = common & nodeName
        Dim paramId As ElementId = Nothing
        Dim paramstr As String = ""
        ' The name node matches the floor type name and the offset node matches height above
        ' level. paramstr holds the name stem of the other mode's filters, which are removed from
        ' the view below. Any other node name leaves paramId Nothing.
        Select Case nodeName
            Case "名称"
                paramId = New ElementId(BuiltInParameter.ALL_MODEL_TYPE_NAME)
                paramstr = "楼板偏移填充# 偏移"
            Case "偏移"
                paramId = New ElementId(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                paramstr = "楼板偏移填充# 名称"
        End Select
        If view.ViewType = ViewType.ProjectBrowser OrElse view.ViewType = ViewType.SystemBrowser Then
            MsgBox("请选中视图", MsgBoxStyle.Information, "提示")
            isCreate = False
            Exit Sub
        End If
        Dim eles As List(Of Element) = New FilteredElementCollector(doc, view.Id).OfCategory(BuiltInCategory.OST_Floors).WhereElementIsNotElementType().ToElements().ToList()
        Dim idviews As List(Of ElementId) = eles.Select(Function(e) e.Id).ToList()
        Dim tran As Transaction = New Transaction(doc, "Add view filter")
        Dim elementIds As New List(Of ElementId)
        elementIds.Add(New ElementId(BuiltInCategory.OST_Floors))
        Dim fes As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FilterElement)).ToElements()
        ' All rows for one view share a transaction, so any exception rolls back every filter
        ' change for that view and shows the message.
        Try
            tran.Start()
            For Each item In dataSoure
                Dim fp = item.Fillstyle
                ' For example, Offset 300 under the offset node yields the prefix, then that node
                ' name, then 300; rows with an empty Offset are skipped.
                Dim name As String = FilterName & item.Offset
                If item.Offset = "" Then
                    Continue For
                End If
                Dim IsExist As Boolean = False
                Dim pfe As ParameterFilterElement = Nothing
                ' An existing filter with the same name is reused as is, and its rules are not
                ' rewritten.
                For Each fe As FilterElement In fes
                    If fe.Name = name Then
                        IsExist = True
                        pfe = fe
                        Exit For
                    End If
                Next
                Dim dr = item.Fillcolor
                Dim color As New Autodesk.Revit.DB.Color(dr.R, dr.G, dr.B)
                ' A colour whose Name is "0", as the default Color value has, becomes Revit's
                ' invalid colour instead of black.
                If dr.Name = "0" Then
                    color = Autodesk.Revit.DB.Color.InvalidColorValue
                End If

                If IsExist = False Then
                    pfe = ParameterFilterElement.Create(doc, name, elementIds)
                    Dim filterCollector = New FilteredElementCollector(doc)
                    Dim rules As New List(Of FilterRule)
                    If nodeName = "名称" Then
                        ' Case-insensitive string match on the type name.
                        rules.Add(ParameterFilterRuleFactory.CreateEqualsRule(paramId, item.Offset, False))
                    Else
                        ' Offset is read as millimetres and converted to Revit's internal feet, so
                        ' "3048" gives 10.0, matched within 0.0001 feet.
                        rules.Add(ParameterFilterRuleFactory.CreateEqualsRule(paramId, CType(item.Offset, Double) / 304.8, 0.0001))
                    End If
                    RevitVersionClass.SetRules(pfe, rules)
                End If
                ' filterIds is read before AddFilter, so the loop below never sees the filter just
                ' added.
                Dim filterIds = view.GetFilters
                If filterIds.Contains(pfe.Id) = False Then
                    view.AddFilter(pfe.Id)
                End If
                For Each id In filterIds
                    Dim eleFilter As FilterElement = doc.GetElement(id)
                    ' Removes this handler's filters from the other mode, so a view never mixes
                    ' name-based and offset-based fills.
                    If eleFilter.Name.Contains("楼板偏移填充") AndAlso eleFilter.Name.Contains(paramstr) Then
                        If view.IsFilterApplied(id) Then
                            view.RemoveFilter(id)
                        End If
                    End If
                Next
                ' Starts from the filter's current override so that only the fill colours and
                ' patterns change.
                Dim overrideGraphicSettings = view.GetFilterOverrides(pfe.Id)
                RevitVersionClass.SetCutFillColor(overrideGraphicSettings, color)
                RevitVersionClass.SetProjectionFillColor(overrideGraphicSettings, color)
                ' Names are compared after dropping spaces and ASCII, full-width and angle
                ' brackets, so "(Solid fill)" matches "Solid fill" because both reduce to
                ' "Solidfill".
                Dim fillPatternId = fillPatternElementFilter.FirstOrDefault(Function(f) f.Name.Replace(" ", "").Replace("(", "").Replace(")", _
                                                                     "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", _
                                                                    "").Replace("《", "").Replace("》", "").Equals(fp.Replace(" ", "").Replace _
                                                                    ("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace _
                                                                    ("<", "").Replace(">", "").Replace("《", "").Replace("》", "")))?.Id
                ' An unmatched style falls back to the first collected pattern, except for the
                ' no-override label, which leaves the pattern untouched.
                If fillPatternId Is Nothing And fp <> "<无替换>" Then
                    fillPatternId = fillPatternElementFilter.FirstOrDefault().Id
                End If
                If fillPatternId IsNot Nothing Then
                    RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(overrideGraphicSettings, fillPatternId)
                    RevitLibIxreVik.RevitVersionClass.SetCutFillPatternId(overrideGraphicSettings, fillPatternId)
                End If
                view.SetFilterOverrides(pfe.Id, overrideGraphicSettings)
                view.SetFilterVisibility(pfe.Id, True)
                ' Regenerates after each row so that later rows see the updated view state.
                doc.Regenerate()
            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.Message)
        End Try
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
