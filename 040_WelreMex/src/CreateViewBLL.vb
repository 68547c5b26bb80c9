' Creates Revit section and callout views from a DetailViewSetting and then hides elements in each
' new view. CreateSectionView and both CreateDetailView overloads make the view and pass it to
' EditSectionConfig or EditViewConfig. Those apply the scale, detail level and display style,
' regenerate the document, and hide import instances and one category found in the view.
' EditSectionConfig also hides every other element not in the target list given to the
' constructor. CreatePartDetailView works on its own: it sizes a callout around chosen elements
' with GetMaxBoundingBox, hides everything else in that box, and unhides rebar tied to those
' elements. Every callout is placed in doc's active view, so a view must be open.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

Public Class CreateViewBLL
    Private doc As Document
    ''' <summary>
    ''' May be Nothing; the edit methods then skip scale, detail level and display style but still
    ''' run their hiding pass.
    ''' </summary>
    Private viewSetting As DetailViewSetting
    ''' <summary>
    ''' Set only by the three-argument constructor. When it is Nothing, the ?. test in
    ''' EditSectionConfig yields Nothing rather than True, so no element is hidden by the
    ''' target-list rule.
    ''' </summary>
    Private listTargetElems As List(Of Element)
    Private needHideClassSet As New HashSet(Of String) From {"基坑开挖", "底板防水", "侧壁防水", "上口防水", "垫层", "砖模", "土方", "筏板主筋", "筏板负筋", "基础板带", "砌体柱", "楼层板带", "砖基础", "栏杆扶手", "幕墙", "间壁墙", "虚墙", "预制飘窗", "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛", "砖墙保温", "砼墙保温", "梁保温", "柱保温", "外墙防水", "房间", "楼地面", "内墙面", "天棚", "独立柱面", "外墙面", "屋面装饰", "梁侧装饰", "踢脚线", "墙裙", "泛水", "外墙脚手架", "建筑面积", "电梯井壁", "点构件", "线构件", "面构件", "体构件", "板受力筋", "板面筋", "板底筋", "板温度筋", "单挑板负筋", "双挑板负筋", "跨板分布筋", "中间层筋", "板分布筋", "跨板面筋", "板马凳筋", "板拉筋", "板放射筋", "柱上板带", "跨中板带", "筏板面筋", "筏板底筋", "单挑筏板负筋", "双挑筏板负筋", "跨板受力筋", "筏板马凳筋", "筏板拉筋", "筏板放射筋", "栏杆"}
    Public Sub New(doc As Document, viewSetting As DetailViewSetting)
        Me.doc = doc
        Me.viewSetting = viewSetting
    End Sub
    Public Sub New(doc As Document, viewSetting As DetailViewSetting, targetElems As List(Of Element))
        Me.doc = doc
        Me.viewSetting = viewSetting
        listTargetElems = targetElems
    End Sub
    Public Function CreateSectionView(viewBoundingBox As BoundingBoxXYZ) As Autodesk.Revit.DB.View
        If viewBoundingBox IsNot Nothing Then
            ' Takes the first section ViewFamilyType the collector returns; with none in the
            ' document the function returns Nothing.
            Dim vft = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).
                FirstOrDefault(Function(e) DirectCast(e, ViewFamilyType).ViewFamily = ViewFamily.Section)
            If vft IsNot Nothing Then
                Dim section = ViewSection.CreateSection(doc, vft.Id, viewBoundingBox)
                EditSectionConfig(section)
                Return section
            End If
        End If
        Return Nothing
    End Function
    Public Function CreateDetailView(outline As Outline) As Autodesk.Revit.DB.View
        If outline IsNot Nothing Then
            ' The callout uses the active view's own type, and the outline's min and max points
            ' become its corners in that view.
            Dim view = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId, outline.MinimumPoint, outline.MaximumPoint)
            EditViewConfig(view)
            Return view
        Else
            Return Nothing
        End If
    End Function
    Public Function CreateDetailView(curveloop As CurveLoop) As Autodesk.Revit.DB.View
        If curveloop IsNot Nothing Then
            ' The callout is first made with placeholder corners (0,0,0) to (10,10,0).
            ' SetCropShape then replaces that rectangle, so the loop must be a valid crop shape
            ' for the view or the call throws.
            Dim view = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId, New XYZ(), New XYZ(10, 10, 0))
            Dim cropRegionShapeMgr = view.GetCropRegionShapeManager()
            cropRegionShapeMgr.SetCropShape(curveloop)
            EditViewConfig(view)
            Return view
        Else
            Return Nothing
        End If
    End Function
    Public Sub EditSectionConfig(view As ViewSection)
        If viewSetting IsNot Nothing Then
            ' Both parameters are looked up by localized display name. Under a UI language where
            ' the name differs, the lookup gives Nothing and that setting is skipped.
            Dim cropBoxVisible As Parameter = view.LookupParameter("裁剪区域可见")
            Dim cropBoxActivity As Parameter = view.LookupParameter("裁剪视图")
            If cropBoxVisible Is Nothing Then
            Else
                ' IIf returns Object here, so Set receives the integer 1 or 0.
                cropBoxVisible.Set(IIf(viewSetting.CropBoxVisible, 1, 0))
            End If
            If cropBoxActivity Is Nothing Then
            Else
                cropBoxActivity.Set(IIf(viewSetting.CropBoxActive, 1, 0))
            End If
            Dim aaa = cropBoxVisible?.AsInteger
            ' A scale of 0 or less keeps the view's current scale; for example, Scale = 0 on a
            ' view at 1:100 leaves 100.
            view.Scale = IIf(viewSetting.Scale > 0, viewSetting.Scale, view.Scale)
            ' Failures to set detail level or display style are swallowed so the hiding below
            ' still runs; EditViewConfig sets the same values without this guard.
            Try
                view.DetailLevel = viewSetting.DetailLevel
            Catch dl As Exception

            End Try

            Try
                view.DisplayStyle = viewSetting.DisplayStyle
            Catch ex As Exception

            End Try

        End If
        ' Regenerates first so the view-scoped collector sees what the new view actually shows.
        doc.Regenerate()
        Dim listElem = New FilteredElementCollector(doc, view.Id).WhereElementIsNotElementType().ToElements()
        If (listElem IsNot Nothing) Then
            Dim listEleIdNeedHide = New List(Of ElementId)()
            For Each elem As Element In listElem
                If TypeOf elem Is ImportInstance Then
                    listEleIdNeedHide.Add(elem.Id)
                    Continue For
                ElseIf elem.Category?.Id.IntegerValue = -2000160 Then
                    listEleIdNeedHide.Add(elem.Id)
                    Continue For
                End If
                ' Hides each hideable element whose integer id is not among listTargetElems,
                ' leaving only the target elements visible.
                If (elem.CanBeHidden(view) AndAlso listTargetElems?.Exists(Function(te) te.Id.IntegerValue = elem.Id.IntegerValue) = False) Then
                    '隐藏详图没有的构件
                    '隐藏构件
                    If (elem.Name.Equals(view.Name)) Then
                        Continue For
                    End If
                    listEleIdNeedHide.Add(elem.Id)
                End If
            Next
            If listEleIdNeedHide.Count > 0 Then
                ' All ids are hidden in one HideElements call.
                view.HideElements(listEleIdNeedHide)
            End If

        End If

    End Sub
    Public Sub EditViewConfig(view As Autodesk.Revit.DB.View, Optional isRename As Boolean = True)
        ' The crop box is always hidden here, whatever CropBoxVisible says in the setting.
        view.CropBoxVisible = False
        If viewSetting IsNot Nothing Then
            view.Scale = IIf(viewSetting.Scale > 0, viewSetting.Scale, view.Scale)
            view.DetailLevel = viewSetting.DetailLevel
            view.DisplayStyle = viewSetting.DisplayStyle
            ' "当前视图" keeps the current view range; any other mode goes to SetViewRange for plan views.
            If viewSetting.RangeMode.Equals("当前视图") = False AndAlso TypeOf view Is ViewPlan Then
                SetViewRange(DirectCast(view, ViewPlan), viewSetting.RangeMode)
            End If
        End If
        doc.Regenerate()
        ' Same pass as in EditSectionConfig but without the target-list rule, so a callout keeps
        ' every other model element.
        Dim listElem = New FilteredElementCollector(doc, view.Id).WhereElementIsNotElementType().ToElements()
        If listElem IsNot Nothing Then
            Dim listEleIdNeedHide As New List(Of ElementId)
            For Each elem In listElem
                If TypeOf elem Is ImportInstance Then
                    listEleIdNeedHide.Add(elem.Id)
                    Continue For
                ElseIf elem.Category?.Id.IntegerValue = -2000160 Then
                    listEleIdNeedHide.Add(elem.Id)
                    Continue For
                End If
            Next
            If listEleIdNeedHide.Count > 0 Then
                view.HideElements(listEleIdNeedHide)
            End If
        End If

        If isRename Then
        End If
    End Sub
    Public Sub CreatePartDetailView(listElems As List(Of Element))
        ' Pads the combined box by 3 units (Revit internal feet) on every side.
        Dim outline = GetMaxBoundingBox(listElems, 3)
        If outline IsNot Nothing Then
            ' These fixed values ignore viewSetting: scale 1:10, medium detail, hidden-line
            ' display.
            Dim view = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId, outline.MinimumPoint, outline.MaximumPoint)
            view.CropBoxVisible = False
            view.Scale = 10
            view.DetailLevel = ViewDetailLevel.Medium
            view.DisplayStyle = DisplayStyle.HLR
            Dim listCats = New List(Of ElementId)
            For Each elem In listElems
                listCats.Add(elem.Category.Id)
            Next

            Dim listElemIds = listElems.Select(Function(e) e.Id).ToList()

            ' Keeps the padded XY extent but stretches Z toward both double limits, so the filter
            ' catches elements at any height above or below.
            Dim intersectoutline = New Outline(outline.MinimumPoint + New XYZ(0, 0, Double.MinValue),
                                               outline.MaximumPoint + New XYZ(0, 0, Double.MaxValue))
            Dim filter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(intersectoutline)
            ' ExclusionFilter drops the selected elements, so only the others are hidden below.
            Dim listElems2 = New FilteredElementCollector(doc).WherePasses(filter).WherePasses(New ExclusionFilter(listElemIds)).WhereElementIsNotElementType().ToElements()
            Dim level = listElems2.FirstOrDefault(Function(e) e.Id.IntegerValue = 371471)

            If listElems2 IsNot Nothing AndAlso listElems2.Count > 0 Then
                Dim listHideEleIds = New List(Of ElementId)
                For Each elem In listElems2
                    ' Elements that cannot be hidden in this view stay visible.
                    If elem.CanBeHidden(view) Then
                        listHideEleIds.Add(elem.Id)
                    Else
                        Dim aaa = elem.Id
                    End If
                Next

                If listHideEleIds.Count > 0 Then
                    view.HideElements(listHideEleIds)
                End If
            End If
            Dim listUnHideElemIds As New List(Of ElementId)
            For Each elem In listElems
                Dim box = elem.BoundingBox(view)
                Dim localoutline = New Outline(box.Min, box.Max)
                ' Finds rebar whose bounding box meets this element's box in the new view.
                Dim listRebar = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).WherePasses(New BoundingBoxIntersectsFilter(localoutline)).ToElements()
                If listRebar IsNot Nothing AndAlso listRebar.Count > 0 Then
                    For Each rebar As Rebar In listRebar
                        ' Draws the bar unobscured so it shows through the concrete.
                        rebar.SetUnobscuredInView(view, True)
                        Dim hostId = rebar.GetHostId
                        ' A bar is unhidden if hosted by this element or by any element of the
                        ' same category. For example, with a beam selected, a bar in a neighboring
                        ' beam that enters the box is shown too.
                        If hostId = elem.Id Then
                            listUnHideElemIds.Add(rebar.Id)
                        Else
                            Dim hostElem = doc.GetElement(hostId)
                            If hostElem.Category.Id = elem.Category.Id Then
                                listUnHideElemIds.Add(rebar.Id)
                            End If
                        End If
                    Next
                End If
            Next

            If listUnHideElemIds.Count > 0 Then
                view.UnhideElements(listUnHideElemIds)
            Else
                ' Shown when no rebar was unhidden for any selected element.
                MessageBox.Show("所选择的构件不存在钢筋实体", "提示")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Union of the elements' active-view bounding boxes, padded by extend. Elements with no box in
    ''' that view are skipped. Example: boxes (0,0,0)-(2,1,1) and (1,-1,0)-(4,1,3) with extend 3
    ''' give (-3,-4,-3)-(7,4,6).
    ''' </summary>
    Public Function GetMaxBoundingBox(listElems As List(Of Element), Optional extend As Double = 3) As Outline
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue
        Dim minZ As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        Dim maxY As Double = Double.MinValue
        Dim maxZ As Double = Double.MinValue
        For Each elem In listElems
            Dim rect = elem.BoundingBox(doc.ActiveView)
            If rect IsNot Nothing Then
                minX = IIf(rect.Min.X < minX, rect.Min.X, minX)
                minY = IIf(rect.Min.Y < minY, rect.Min.Y, minY)
                minZ = IIf(rect.Min.Z < minZ, rect.Min.Z, minZ)
                maxX = IIf(rect.Max.X > maxX, rect.Max.X, maxX)
                maxY = IIf(rect.Max.Y > maxY, rect.Max.Y, maxY)
                maxZ = IIf(rect.Max.Z > maxZ, rect.Max.Z, maxZ)
            End If
        Next
        ' Any exception while building the Outline yields Nothing, which CreatePartDetailView
        ' checks before creating a view.
        Try
            Return New Outline(New XYZ(minX - extend, minY - extend, minZ - extend), New XYZ(maxX + extend, maxY + extend, maxZ + extend))
        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    Private Sub SetViewRange(viewplan As ViewPlan, viewStr As String)


    End Sub
End Class
''' <summary>
''' Plain settings holder read by the edit methods. CropBoxVisible defaults to False and
''' CropBoxActive to True, and only EditSectionConfig reads those two.
''' </summary>
Public Class DetailViewSetting
    Public Scale As Integer
    Public DetailLevel As ViewDetailLevel
    Public DisplayStyle As DisplayStyle
    ''' <summary>
    ''' Read only by EditViewConfig, which leaves the view range alone for the "当前视图" mode.
    ''' </summary>
    Public RangeMode As String
    Public CropBoxVisible As Boolean = False
    Public CropBoxActive As Boolean = True
    Public Sub New(scale As Integer, level As ViewDetailLevel, displayStyle As DisplayStyle, Optional rangeMode As String = Nothing)
        Me.Scale = scale
        Me.DetailLevel = level
        Me.DisplayStyle = displayStyle
        Me.RangeMode = rangeMode
    End Sub
End Class
