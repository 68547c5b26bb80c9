Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

''' <summary>
''' (Its titles, messages and the region names 区域n are chosen here.)
''' 净高分析, the window of RegionHeightAnalysisForm (a region the user draws in the floor plan, IsRegionAnalysis) and
''' RoomHeightAnalysisForm (each room of the plan's level), written from its callers. A component stands over a region
''' when its plan box overlaps the region's outline and its underside lies above the plan's level and below the next
''' level up; its clear height is its underside above the level, in mm. The components of the categories checked in
''' 类别设置 (AnalysisTypeSettingForm) are measured, less those that its keyword rules name; the ones lower than the
''' required clear height of their region or room (ClearHeightRegionSetting / ClearHightRoomSetting by name, else the
''' height typed here) are the rows of 净高分析报告 (EntityHeightSettingForm), which opens after each analysis. Rooms
''' named in IgnoreClearHightName are not analysed. The settings and the analyses (newest first, hisRegionReportData,
''' which ClearHeightReport shows) are kept for the session. Components of linked models are not measured.
''' </summary>
Public Class RegionHeightAnalysisFrm
    Public doc As Document
    Public uidoc As UIDocument
    ''' <summary>True: a drawn region; False: the rooms of the plan.</summary>
    Public IsRegionAnalysis As Boolean

    ''' <summary>The categories 类别设置 offers, by the host's name, and the built-in category each one is.</summary>
    Private Shared ReadOnly categoryNames As New Dictionary(Of String, String) From {
        {"结构框架", "OST_StructuralFraming"}, {"楼板", "OST_Floors"}, {"天花板", "OST_Ceilings"},
        {"管道", "OST_PipeCurves"}, {"管道附件", "OST_PipeAccessory"}, {"管件", "OST_PipeFitting"},
        {"管道隔热层", "OST_PipeInsulations"}, {"软管", "OST_FlexPipeCurves"}, {"喷头", "OST_Sprinklers"},
        {"电缆桥架", "OST_CableTray"}, {"电缆桥架配件", "OST_CableTrayFitting"}, {"线管", "OST_Conduit"}, {"线管配件", "OST_ConduitFitting"},
        {"风管", "OST_DuctCurves"}, {"风管内衬", "OST_DuctLinings"}, {"风管管件", "OST_DuctFitting"}, {"风管附件", "OST_DuctAccessory"},
        {"风管隔热层", "OST_DuctInsulations"}, {"风道末端", "OST_DuctTerminal"}, {"软风管", "OST_FlexDuctCurves"},
        {"机械设备", "OST_MechanicalEquipment"}}

    ''' <summary>The analyses of this session, newest first: the report rows of each.</summary>
    Public Shared hisRegionReportData As New List(Of List(Of EntityHeightSettingForm.ClearHeightData))
    ''' <summary>The settings of the analysis, kept for the session; every category is measured at first.</summary>
    Public Shared ClearHightSet As ClearHightSetting = NewSetting()

    Private regionCount As Integer = 0

    Private Shared Function NewSetting() As ClearHightSetting
        Dim setting As New ClearHightSetting
        For Each categoryKey In categoryNames.Keys
            setting.ClearHightTypeSetting.Add(categoryKey)
        Next
        Return setting
    End Function

    Private Sub RegionHeightAnalysisFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If IsRegionAnalysis Then
            Me.Text = "区域净高分析"
            btnAnalysis.Text = "绘制区域"
        Else
            Me.Text = "房间净高分析"
            btnAnalysis.Text = "分析"
        End If
    End Sub

    Private Sub btnTypeSetting_Click(sender As Object, e As EventArgs) Handles btnTypeSetting.Click
        Using frm As New AnalysisTypeSettingForm(ClearHightSet, IsRegionAnalysis)
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnColorSetting_Click(sender As Object, e As EventArgs) Handles btnColorSetting.Click
        Using frm As New ConfiguraColorFrm()
            frm.doc = doc
            frm.ClearHightData = ClearHightSet
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnAnalysis_Click(sender As Object, e As EventArgs) Handles btnAnalysis.Click
        Dim required As Double
        If Not Double.TryParse(txtClearHeight.Text, required) OrElse required <= 0 Then
            MessageBox.Show(Me, "净高要求(mm)需大于0", "净高分析", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim plan = TryCast(doc.ActiveView, ViewPlan)
        If plan Is Nothing OrElse plan.GenLevel Is Nothing Then
            MessageBox.Show(Me, "请在楼层平面中进行分析。", "净高分析", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim regions As New List(Of KeyValuePair(Of String, List(Of XYZ)))
        If IsRegionAnalysis Then
            Me.Hide()
            Dim outline = PickRegion()
            Me.Show()
            If outline.Count < 3 Then
                Return
            End If
            regionCount += 1
            regions.Add(New KeyValuePair(Of String, List(Of XYZ))("区域" & regionCount, outline))
        Else
            regions = RoomOutlines(plan.GenLevel)
        End If

        Dim rows = Analyse(plan.GenLevel, regions, required)
        hisRegionReportData.Insert(0, rows)
        Dim report As New EntityHeightSettingForm()
        report.doc = doc
        report.uidoc = uidoc
        report.IsRegionAnalysis = IsRegionAnalysis
        report.ClearHightSet = ClearHightSet
        report.ReSetTable(rows)
        report.Show(Me)
    End Sub

    ''' <summary>The corners of the region, picked one after another in the plan until the user presses Esc.</summary>
    Private Function PickRegion() As List(Of XYZ)
        Dim points As New List(Of XYZ)
        Try
            Do
                points.Add(uidoc.Selection.PickPoint("请依次点选分析区域的角点，按Esc结束"))
            Loop
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
        End Try
        Return points
    End Function

    ''' <summary>The outline of each placed room of the level, by room name.</summary>
    Private Function RoomOutlines(level As Level) As List(Of KeyValuePair(Of String, List(Of XYZ)))
        Dim result As New List(Of KeyValuePair(Of String, List(Of XYZ)))
        For Each room In New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Rooms).WhereElementIsNotElementType().ToElements().OfType(Of Room)()
            If room.LevelId <> level.Id OrElse ClearHightSet.IgnoreClearHightName.Contains(room.Name) Then
                Continue For
            End If
            Dim loops = room.GetBoundarySegments(New SpatialElementBoundaryOptions())
            If loops Is Nothing OrElse loops.Count = 0 Then
                Continue For
            End If
            Dim outline As New List(Of XYZ)
            For Each segment In loops(0)
                Dim points = segment.GetCurve().Tessellate()
                outline.AddRange(points.Take(points.Count - 1))
            Next
            result.Add(New KeyValuePair(Of String, List(Of XYZ))(room.Name, outline))
        Next
        Return result
    End Function

    ''' <summary>The components lower than the required clear height, region by region.</summary>
    Private Function Analyse(level As Level, regions As List(Of KeyValuePair(Of String, List(Of XYZ))), required As Double) As List(Of EntityHeightSettingForm.ClearHeightData)
        Dim rows As New List(Of EntityHeightSettingForm.ClearHeightData)
        Dim floorZ = level.Elevation
        Dim above = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().Select(Function(l) l.Elevation).Where(Function(z) z > floorZ + 0.0001).ToList()
        Dim ceilingZ = If(above.Count > 0, above.Min(), Double.MaxValue)
        Dim components = MeasuredComponents()
        Dim requiredByName = If(IsRegionAnalysis, ClearHightSet.ClearHeightRegionSetting, ClearHightSet.ClearHightRoomSetting)

        For Each area In regions
            Dim regionRequired = If(requiredByName.ContainsKey(area.Key), requiredByName(area.Key), required)
            Dim outline = area.Value
            For Each component In components
                Dim box = component.Key.BoundingBox(Nothing)
                If box Is Nothing OrElse box.Min.Z <= floorZ + 0.0001 OrElse box.Min.Z >= ceilingZ Then
                    Continue For
                End If
                If Not Overlaps(outline, box) Then
                    Continue For
                End If
                Dim clearHeight = Math.Round((box.Min.Z - floorZ) * 304.8)
                If clearHeight >= regionRequired Then
                    Continue For
                End If
                Dim data As New EntityHeightSettingForm.ClearHeightData
                data.Name = component.Key.Name
                data.ID = component.Key.Id.IntegerValue
                data.ComponentType = component.Value
                data.ElementFrom = "本地模型"
                data.ClearHeight = clearHeight
                data.ClearHeightExpectation = regionRequired
                data.AdjusemengtValue = regionRequired - clearHeight
                data.RegionName = area.Key
                ' the box the report's 3D view is cut to: the region in plan, from the level up to the component
                data.regionSoild.min = New XYZ(outline.Min(Function(p) p.X), outline.Min(Function(p) p.Y), floorZ)
                data.regionSoild.Max = New XYZ(outline.Max(Function(p) p.X), outline.Max(Function(p) p.Y), box.Min.Z)
                data.regionSoild.TranX = XYZ.BasisX
                data.regionSoild.TranY = XYZ.BasisY
                data.regionSoild.TranZ = XYZ.BasisZ
                data.regionSoild.TranOri = XYZ.Zero
                rows.Add(data)
            Next
        Next
        Return rows
    End Function

    ''' <summary>The components of the checked categories that no keyword rule leaves out, with their category's name.</summary>
    Private Function MeasuredComponents() As List(Of KeyValuePair(Of Element, String))
        Dim result As New List(Of KeyValuePair(Of Element, String))
        For Each checkedName In ClearHightSet.ClearHightTypeSetting
            Dim categoryName As String = Nothing
            Dim category As BuiltInCategory
            If Not categoryNames.TryGetValue(checkedName, categoryName) OrElse Not [Enum].TryParse(categoryName, category) Then
                Continue For
            End If
            For Each elem In New FilteredElementCollector(doc).OfCategory(category).WhereElementIsNotElementType().ToElements()
                If Not IsLeftOut(elem) Then
                    result.Add(New KeyValuePair(Of Element, String)(elem, checkedName))
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>Whether a keyword rule (族名称包含/等于, 族类型名称包含/等于) names the component's family or type.</summary>
    Private Function IsLeftOut(elem As Element) As Boolean
        Dim type = TryCast(doc.GetElement(elem.GetTypeId()), ElementType)
        Dim familyName = If(type Is Nothing, "", type.FamilyName)
        Dim symbolName = If(type Is Nothing, "", type.Name)
        Dim rules = If(IsRegionAnalysis, ClearHightSet.lisRegionKeyWordRule, ClearHightSet.lisRoomKeyWordRule)
        For Each rule In rules
            Select Case rule.Key
                Case "族名称包含"
                    If familyName.Contains(rule.Value) Then Return True
                Case "族名称等于"
                    If familyName = rule.Value Then Return True
                Case "族类型名称包含"
                    If symbolName.Contains(rule.Value) Then Return True
                Case "族类型名称等于"
                    If symbolName = rule.Value Then Return True
            End Select
        Next
        Return False
    End Function

    ''' <summary>Whether the box's plan rectangle and the outline overlap.</summary>
    Private Shared Function Overlaps(outline As List(Of XYZ), box As BoundingBoxXYZ) As Boolean
        Dim corners = {New XYZ(box.Min.X, box.Min.Y, 0), New XYZ(box.Max.X, box.Min.Y, 0), New XYZ(box.Max.X, box.Max.Y, 0), New XYZ(box.Min.X, box.Max.Y, 0)}
        If corners.Any(Function(c) IsInside(outline, c)) Then Return True
        If outline.Any(Function(p) p.X > box.Min.X AndAlso p.X < box.Max.X AndAlso p.Y > box.Min.Y AndAlso p.Y < box.Max.Y) Then Return True
        For i = 0 To outline.Count - 1
            Dim a = outline(i), b = outline((i + 1) Mod outline.Count)
            For j = 0 To 3
                If Crosses(a, b, corners(j), corners((j + 1) Mod 4)) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Whether the point lies inside the outline in plan (even-odd rule).</summary>
    Private Shared Function IsInside(outline As List(Of XYZ), p As XYZ) As Boolean
        Dim inside = False
        For i = 0 To outline.Count - 1
            Dim a = outline(i), b = outline((i + 1) Mod outline.Count)
            If (a.Y > p.Y) <> (b.Y > p.Y) AndAlso p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X Then
                inside = Not inside
            End If
        Next
        Return inside
    End Function

    ''' <summary>Whether the segments a-b and c-d cross in plan.</summary>
    Private Shared Function Crosses(a As XYZ, b As XYZ, c As XYZ, d As XYZ) As Boolean
        Dim side = Function(p As XYZ, q As XYZ, r As XYZ) (q.X - p.X) * (r.Y - p.Y) - (q.Y - p.Y) * (r.X - p.X)
        Return side(a, b, c) * side(a, b, d) < 0 AndAlso side(c, d, a) * side(c, d, b) < 0
    End Function
End Class
