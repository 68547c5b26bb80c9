' Creates callout views from the active view and prepares them for display. An outline or curve
' loop gives a callout that EditViewConfig configures from a DetailViewSetting and clears of
' imported instances, one fixed category and the element types listed by the "构件类型" property. A
' list of picked elements gives a part detail that hides everything else in its footprint and
' leaves the picked elements and their related rebars visible. Both paths end in a modal rename
' dialog, and every document change needs a transaction opened by the caller.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports RevitDevHelper
Imports RevitLib
Public Class CreateViewBLL
    Private doc As Document
    Private viewSetting As DetailViewSetting
    ''' <summary>
    ''' Values of the "构件类型" property that EditViewConfig hides; the HashSet matches exact,
    ''' case-sensitive strings.
    ''' </summary>
    Private needHideClassSet As HashSet(Of String)

    Public Sub New(doc As Document, viewSetting As DetailViewSetting)
        Me.doc = doc
        Me.viewSetting = viewSetting
        needHideClassSet = New HashSet(Of String) From {"基坑开挖", "底板防水", "侧壁防水", "上口防水", "垫层", "砖模", "土方", "筏板主筋", "筏板负筋", "基础板带",
            "砌体柱", "楼层板带", "砖基础", "栏杆扶手", "幕墙", "间壁墙", "虚墙", "预制飘窗", "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛",
            "砖墙保温", "砼墙保温", "梁保温", "柱保温", "外墙防水", "房间", "楼地面", "内墙面", "天棚", "独立柱面", "外墙面", "屋面装饰",
            "梁侧装饰", "踢脚线", "墙裙", "泛水", "外墙脚手架", "建筑面积", "电梯井壁", "点构件", "线构件", "面构件", "体构件", "板受力筋", "板面筋",
            "板底筋", "板温度筋", "单挑板负筋", "双挑板负筋", "跨板分布筋", "中间层筋", "板分布筋", "跨板面筋", "板马凳筋", "板拉筋",
            "板放射筋", "柱上板带", "跨中板带", "筏板面筋", "筏板底筋", "单挑筏板负筋", "双挑筏板负筋", "跨板受力筋", "筏板马凳筋",
            "筏板拉筋", "筏板放射筋", "栏杆"}
    End Sub

    ''' <summary>
    ''' Creates a rectangular callout in the active view between the outline's corners and applies
    ''' the current settings; a null outline returns Nothing and leaves the document untouched.
    ''' </summary>
    Public Function CreateDetailView(outline As Outline) As View
        If outline Is Nothing Then Return Nothing
        Dim view = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId(), outline.MinimumPoint, outline.MaximumPoint)
        EditViewConfig(view)
        Return view
    End Function

    Public Function CreateDetailView(curveloop As CurveLoop) As View
        If curveloop Is Nothing Then Return Nothing
        ' The callout is first created over a fixed box from the origin to (10,10,0) in internal
        ' units, and the crop shape set next replaces that extent with the given loop.
        Dim view = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId(), New XYZ(), New XYZ(10, 10, 0))
        Dim cropShapeManager = view.GetCropRegionShapeManager()
        cropShapeManager.SetCropShape(curveloop)
        EditViewConfig(view)
        Return view
    End Function

    ''' <summary>
    ''' 修改平面视图设置
    ''' </summary>
    Public Sub EditViewConfig(view As View, Optional isRename As Boolean = True)
        ' Applies the stored settings, then hides elements in three groups, and only the last
        ' group is checked with CanBeHidden. With no settings, only the hiding and the renaming
        ' happen.
        view.CropBoxVisible = False
        If viewSetting IsNot Nothing Then
            ' A scale of zero or less keeps the view's current scale; for example, Scale 0 on a
            ' 1:100 view leaves 100.
            view.Scale = CInt(IIf(viewSetting.Scale > 0, viewSetting.Scale, view.Scale))
            view.DetailLevel = viewSetting.DetailLevel
            view.DisplayStyle = viewSetting.DisplayStyle
            ' Any mode other than "当前视图" reshapes the view range, which requires a ViewPlan,
            ' because DirectCast throws for other view types.
            If Not viewSetting.RangeMode.Equals("当前视图") Then
                SetViewRange(DirectCast(view, ViewPlan), viewSetting.RangeMode)
            End If
        End If
        ' Regenerating first lets the view-scoped collector below see elements as they stand under
        ' the new range and crop.
        doc.Regenerate()
        Dim eles = New FilteredElementCollector(doc, view.Id).WhereElementIsNotElementType().ToElements()
        If eles IsNot Nothing Then
            Dim hideElemIdList = New List(Of ElementId)()
            For Each ele In eles
                If TypeOf ele Is ImportInstance Then
                    hideElemIdList.Add(ele.Id)
                ElseIf ele.Category?.Id.IntegerValue = -2000160 Then
                    hideElemIdList.Add(ele.Id)
                Else
                    ' The remaining elements are matched on their "构件类型" value; an empty or
                    ' missing value never hides the element.
                    Dim classStr = RevitDBOClass.GetPropertyValue(ele, "构件类型", doc)
                    If Not String.IsNullOrEmpty(classStr) AndAlso needHideClassSet.Contains(classStr) Then
                        If ele.CanBeHidden(view) Then
                            hideElemIdList.Add(ele.Id)
                        End If
                    End If
                End If
            Next

            If hideElemIdList.Count > 0 Then
                view.HideElements(hideElemIdList)
            End If
        End If

        ' The rename dialog is modal, so this returns only after the user closes it, still inside
        ' the caller's transaction.
        If isRename Then
            Dim renamefrom = New ViewRenameForm(doc, view)
            renamefrom.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' 创建局部大样图
    ''' </summary>
    Public Sub CreatePartDetailView(listElems As List(Of Element))
        ' Sizes the callout to the picked elements' combined box in the active view, grown by 3
        ' feet on every side; if none of them has a box there, nothing is created.
        Dim maxOutline = GetMaxBoundingBox(listElems, 3)
        If maxOutline Is Nothing Then Return
        Dim detailView = ViewSection.CreateCallout(doc, doc.ActiveView.Id, doc.ActiveView.GetTypeId(), maxOutline.MinimumPoint, maxOutline.MaximumPoint)
        detailView.CropBoxVisible = False
        ' Part details always use scale 10, medium detail and hidden-line display, whatever the
        ' DetailViewSetting holds.
        detailView.Scale = 10
        detailView.DetailLevel = ViewDetailLevel.Medium
        detailView.DisplayStyle = DisplayStyle.HLR
        Dim categoryIdList = New List(Of ElementId)()
        For Each ele In listElems
            categoryIdList.Add(ele.Category.Id)
        Next

        Dim listEleId = listElems.Select(Function(e) e.Id).ToList()
        ' The search box keeps the callout's plan footprint, but its Z limits are pushed by
        ' Double.MinValue and Double.MaxValue, so elements at any height are caught.
        Dim boxfilter = New BoundingBoxIntersectsFilter(New Outline(maxOutline.MinimumPoint + New XYZ(0, 0, Double.MinValue), maxOutline.MaximumPoint + New XYZ(0, 0, Double.MaxValue)))
        ' Every other element in that column is hidden where possible, including rebars, which the
        ' next loop may show again.
        Dim otherEleList = New FilteredElementCollector(doc).WherePasses(boxfilter).WherePasses(New ExclusionFilter(listEleId)).WhereElementIsNotElementType().ToElements()
        If otherEleList IsNot Nothing AndAlso otherEleList.Count > 0 Then
            Dim hideElemIdList = New List(Of ElementId)()
            For Each ele In otherEleList
                If ele.CanBeHidden(detailView) Then
                    hideElemIdList.Add(ele.Id)
                End If
            Next

            If hideElemIdList.Count > 0 Then
                detailView.HideElements(hideElemIdList)
            End If
        End If

        Dim unhideEle = New List(Of ElementId)()
        ' Rebars whose boxes meet a picked element's box in the new view are made unobscured, and
        ' they are unhidden if their host is that element or shares its category. A rebar hosted
        ' in another category stays hidden unless another picked element matches it.
        For Each ele In listElems
            Dim box = ele.BoundingBox(detailView)
            If box Is Nothing Then Continue For
            Dim outline = New Outline(box.Min, box.Max)
            Dim filter = New BoundingBoxIntersectsFilter(outline)

            Dim resultList = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).WherePasses(filter).ToElements()
            If resultList IsNot Nothing AndAlso resultList.Count > 0 Then
                For Each rebar As Autodesk.Revit.DB.Structure.Rebar In resultList
                    rebar.SetUnobscuredInView(detailView, True)
                    Dim hostId = rebar.GetHostId()
                    If hostId = ele.Id Then
                        unhideEle.Add(rebar.Id)
                    Else
                        Dim hostEle = doc.GetElement(hostId)
                        If hostEle.Category.Id = ele.Category.Id Then
                            unhideEle.Add(rebar.Id)
                        End If
                    End If
                Next
            End If
        Next

        ' If no rebar qualifies, the view is still kept and the user only gets a notice.
        If unhideEle.Count > 0 Then
            detailView.UnhideElements(unhideEle)
        Else
            MessageBox.Show("所选择的构件不存在钢筋实体", "提示")
        End If

        Dim renamefrom = New ViewRenameForm(doc, detailView)
        renamefrom.ShowDialog()
    End Sub

    ''' <summary>
    ''' 获取最大包围盒
    ''' </summary>
    Public Function GetMaxBoundingBox(listElems As List(Of Element), Optional extend As Double = 3) As Outline
        ' Gathers the min and max corners of every element's box in the active view and skips
        ' elements without one. For example, boxes (0,0,0)-(2,1,3) and (1,-1,0)-(4,2,5) with
        ' extend 3 give (-3,-4,-3)-(7,5,8).
        Dim xmin As Double = Double.MaxValue
        Dim ymin = Double.MaxValue
        Dim zmin = Double.MaxValue
        Dim xmax = Double.MinValue
        Dim ymax = Double.MinValue
        Dim zmax = Double.MinValue
        For Each ele In listElems
            Dim box = ele.BoundingBox(doc.ActiveView)
            If box Is Nothing Then Continue For
            xmin = IIf((box.Min.X < xmin), box.Min.X, xmin)
            ymin = IIf((box.Min.Y < ymin), box.Min.Y, ymin)
            zmin = IIf((box.Min.Z < zmin), box.Min.Z, zmin)
            xmax = IIf((box.Max.X > xmax), box.Max.X, xmax)
            ymax = IIf((box.Max.Y > ymax), box.Max.Y, ymax)
            zmax = IIf((box.Max.Z > zmax), box.Max.Z, zmax)
        Next

        Try
            ' If xmin is still above xmax, no box was found (as with an empty list), so Nothing is
            ' returned; a failure building the Outline also yields Nothing.
            If xmin > xmax Then Return Nothing
            Return New Outline(New XYZ(xmin - extend, ymin - extend, zmin - extend), New XYZ(xmax + extend, ymax + extend, zmax + extend))
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' All four range planes are set relative to the view's own level, with offsets worked out in
    ''' millimetres and divided by 304.8 to give feet.
    ''' </summary>
    Private Sub SetViewRange(viewplan As ViewPlan, viewStr As String)
        Dim curLevel = viewplan.GenLevel
        ' 获取下一楼层标高
        Dim nextFloorLevel = RevitFloorClass.GetNextFloorLevel(doc, curLevel)
        Dim floorHeight As Double
        ' With no next level, or when the lookup returns the same level, the floor height defaults
        ' to 3000 mm (about 9.84 ft).
        If nextFloorLevel Is Nothing OrElse curLevel.Id.ToString() = nextFloorLevel.Id.ToString() Then
            floorHeight = 3000 / 304.8
        Else
            floorHeight = nextFloorLevel.Elevation - curLevel.Elevation
        End If

        Dim levelList = RevitFloorClass.GetFloorLevels(doc)
        ' These locals are Integer, so Double results are rounded to whole millimetres; any mode
        ' not listed leaves all four offsets at 0.
        Dim viewtopoffset = 0
        Dim cutoffset = 0
        Dim botoffset = 0
        Dim viewDepth = 0
        Select Case viewStr
            Case "门窗"
                viewtopoffset = floorHeight * 304.8
                cutoffset = 2100
                botoffset = 0
                viewDepth = 0
            Case "梁板"
                ' For a 3000 mm floor this gives a cut of 3000 and a top of 3001, which keeps the
                ' top clip one millimetre above the cut plane.
                viewtopoffset = CInt(floorHeight * 304.8) + 1
                cutoffset = floorHeight * 304.8
                botoffset = 0
                viewDepth = 0
            Case "基础"
                viewtopoffset = floorHeight * 304.8
                cutoffset = 2100
                botoffset = 0
                ' View depth reaches 3000 mm below the level, while the bottom clip stays at the
                ' level.
                viewDepth = -3000
        End Select

        Dim planViewRange = viewplan.GetViewRange()
        planViewRange.SetLevelId(PlanViewPlane.TopClipPlane, viewplan.GenLevel.Id)
        planViewRange.SetOffset(PlanViewPlane.TopClipPlane, viewtopoffset / 304.8)
        planViewRange.SetLevelId(PlanViewPlane.CutPlane, viewplan.GenLevel.Id)
        planViewRange.SetOffset(PlanViewPlane.CutPlane, cutoffset / 304.8)
        planViewRange.SetLevelId(PlanViewPlane.BottomClipPlane, viewplan.GenLevel.Id)
        planViewRange.SetOffset(PlanViewPlane.BottomClipPlane, botoffset / 304.8)
        planViewRange.SetLevelId(PlanViewPlane.ViewDepthPlane, viewplan.GenLevel.Id)
        planViewRange.SetOffset(PlanViewPlane.ViewDepthPlane, viewDepth / 304.8)
        viewplan.SetViewRange(planViewRange)
    End Sub
End Class
