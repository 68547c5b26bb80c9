' Converts CAD block outlines into Revit family instances of one chosen FamilySymbol on the active
' plan view's level. Each block is a BoundingBoxClass with an origin and an area outline. Init
' stores the settings and the block list, and BlockLayerChange then calls CreateFamilyInstance.
' That method prepares the view, gathers host candidates from it according to DependOn, and sends
' each block through DrawSFamilyInstance, which picks a placement routine by FormName, then
' adjusts parameters and may draw a connecting duct. Touched curves collect in a shared LineList
' that BlockLayerChange connects afterwards, before it runs an overlap pass against existing
' instances and connects the new ones.
Imports Autodesk.Revit.DB
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.UI
Imports RevitGeometryLib
Imports RebarChange
Imports RevitLibIxreVik

''' <summary>
''' Holds one conversion's settings between Init and BlockLayerChange; every placement routine reads
''' them from these fields rather than from parameters.
''' </summary>
Public Class BlackChange
    Implements FuncIxreVik.IModelChangeUpdata
    ''' <summary>
    ''' Chosen host mode, matched by exact string equality; it decides both which elements
    ''' CreateFamilyInstance gathers and which placement branch runs, so a value outside the listed
    ''' cases gathers nothing and places nothing.
    ''' </summary>
    Dim DependOn As String
    ''' <summary>
    ''' Offset typed by the user, kept as text; it is parsed with CDbl where it is added to a level
    ''' elevation in millimetres and passed straight to SetValueString elsewhere, so a non-numeric
    ''' value throws at CDbl.
    ''' </summary>
    Dim OffsetValue As String
    ''' <summary>
    ''' Selects the placement routine in DrawSFamilyInstance; only the three names listed there
    ''' produce instances.
    ''' </summary>
    Dim FormName As String
    Dim Symbol As FamilySymbol
    ''' <summary>
    ''' Blocks still to convert; CreateFamilyInstance removes each block that yields an instance, so
    ''' the blocks left in the list afterwards are the ones that did not convert.
    ''' </summary>
    Dim BoundingBoxClassList As List(Of BoundingBoxClass)
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
    End Sub
    ''' <summary>
    ''' Must run before BlockLayerChange, since every other method reads these fields. The list is
    ''' stored by reference, not copied, so removals made during conversion show up in the caller's
    ''' list.
    ''' </summary>
    Public Sub Init(FormName As String, DependOn As String, OffsetValue As String, Symbol As FamilySymbol, BoundingBoxClassList As List(Of BoundingBoxClass))
        Me.FormName = FormName
        Me.DependOn = DependOn
        Me.OffsetValue = OffsetValue
        Me.Symbol = Symbol
        Me.BoundingBoxClassList = BoundingBoxClassList
    End Sub
    ''' <summary>
    ''' 执行转化
    ''' </summary>
    ''' <returns></returns>
    Public Function BlockLayerChange() As List(Of FamilyInstance)
        '创建实例
        Dim FamilyInstanceList As New List(Of FamilyInstance)
        ' Filled by DrawSFamilyInstance through ByRef parameters with the host duct and each new
        ' connecting duct, then connected as a group after all blocks are placed.
        Dim LineList As New List(Of MEPCurve)
        ' One Transaction object is reused for both follow-up steps; each Start is paired with a
        ' Commit in Finally, and Revit allows a transaction to be started again once its previous
        ' run has ended.
        Dim instanceTrans As New Transaction(m_doc, "Create Instance")
        ' Existing instances of the symbol's category visible in the active view are gathered
        ' before any new ones are created, so the new instances never appear in this list.
        Dim InstanceHostList = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategoryId(Symbol.Category.Id).ToList
        Dim collector As List(Of Element) = New List(Of Element)
        Dim collector1 = New FilteredElementCollector(m_doc)
        ' All levels in the document, passed to GetElemenetElevation to resolve each existing
        ' instance's level.
        Dim levels = collector1.OfClass(GetType(Level)).ToElements.ToList
        For Each instance1 In InstanceHostList
            ' Only instances whose resolved level has the same id as the view's associated level
            ' are kept; for example, an instance resolved to an upper level is skipped in a lower
            ' level's plan.
            Dim instanceLevel = RevitFloorClass.GetElemenetElevation(m_doc, instance1, levels, Nothing)
            '过滤工程不对的族
            If instanceLevel.Id.IntegerValue <> m_doc.ActiveView.GenLevel.Id.IntegerValue Then
                Continue For
            End If
            collector.Add(instance1)
        Next
        '开始分析出+创建实例
        FamilyInstanceList = CreateFamilyInstance(LineList)
        '后处理

        '管件链接
        Try


            ' Errors from curve connection are swallowed, so the placed instances are still
            ' returned when this step fails.
            If LineList IsNot Nothing Then
                AZFMRevit.FMPublicBLL.ConnectPipesByClassify(m_doc, LineList)
            End If
        Catch ex As Exception

        End Try
        '剔除已存在包围盒插入的实体
        If FamilyInstanceList.Count > 0 Then
            Try
                instanceTrans.Start()
                ' The new instances and the pre-existing ones on this level go to
                ' DeleExistInstanceByOver together; this pass and the connection below run only
                ' when at least one instance was created.
                AZFMCommMethod.DeleExistInstanceByOver(FamilyInstanceList, collector)
            Catch ex As Exception

            Finally
                instanceTrans.Commit()
            End Try
            '管件链接
            Try
                instanceTrans.Start()
                ' Connection runs in its own transaction, started only after the overlap pass has
                ' committed.
                AZFMRevit.FMPublicBLL.ConnectFamilyInstance(m_doc, FamilyInstanceList)
            Catch ex As Exception

            Finally
                instanceTrans.Commit()
            End Try
        End If

        ' Returns the created instances; the list is empty when no block converted or the floor
        ' level could not be resolved.
        Return FamilyInstanceList
    End Function
    ''' <summary>
    ''' 创建族实例
    ''' </summary>
    Public Function CreateFamilyInstance(ByRef LineList As List(Of MEPCurve)) As List(Of FamilyInstance)
        ' Works in three phases: a committed transaction that adjusts the active plan view, a
        ' rolled-back one that gathers host candidates, then one placement attempt per block.
        Dim instanceList As New List(Of FamilyInstance)
        Dim collector As FilteredElementCollector
        Dim collectorList As New List(Of Element)

        Dim instanceTrans As New Transaction(m_doc, "Create Instance")
        Try
            instanceTrans.Start()

            ' The floor level is derived from the view's associated level; the next level above
            ' sets the storey height.
            Dim level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            ' Returning here still runs Finally, so the started transaction is committed before
            ' the method exits with the empty list.
            If level Is Nothing Then Return instanceList
            Dim level1 As Level = RevitCPUClass.GetNextFloorLevel(m_doc, level)
            '获取视图高度
            Dim viewHeight As Double
            ' Without a level above, a fixed fallback height is used instead of a storey
            ' difference.
            If level1 Is Nothing Then
                viewHeight = 9.84251968503937
            Else
                ' For example, a level at 0 ft with the next one at 12 ft gives a view height of
                ' 12 ft, and both planes below are then set just above that.
                viewHeight = level1.Elevation - level.Elevation
            End If
            Dim View = m_doc.ActiveView
            ' Detail level and discipline are set to fixed codes before the view range is changed;
            ' the plane offsets below are measured from the view's level.
            View.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL).Set(4)
            View.Parameter(BuiltInParameter.VIEW_DISCIPLINE).Set(3)
            Dim viewPlan As ViewPlan = TryCast(View, ViewPlan)
            Dim viewRange As PlanViewRange = viewPlan.GetViewRange()
            ' Cut plane and top clip are raised to the storey height plus a small margin, so
            ' elements up to the next level fall within the range that the view-bound collectors
            ' below read.
            viewRange.SetOffset(PlanViewPlane.CutPlane, viewHeight + 0.03280839895013123)
            viewRange.SetOffset(PlanViewPlane.TopClipPlane, viewHeight + 0.03280839895013123)
            viewPlan.SetViewRange(viewRange)
        Catch ex As Exception

        Finally
            instanceTrans.Commit()
        End Try
        Try
            instanceTrans.Start()
            ' Reveal-hidden mode is on only inside this transaction; the RollBack in Finally
            ' undoes it, while the element lists already copied into collectorList stay intact.
            ' With "自定义标高" the list stays empty, since that placement needs no host.
            m_doc.ActiveView.EnableRevealHiddenMode()
            '获取依附的对象
            If DependOn = "自定义标高" Then
            ElseIf DependOn = "连接风管底" Or DependOn = "依附风管底" Or DependOn = "依附风管顶" Or DependOn = "依附风管侧" Then '依附风管
                ' All four duct-hosted modes gather the same candidates: ducts visible in the
                ' active view.
                collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Mechanical.Duct)).OfCategory(BuiltInCategory.OST_DuctCurves)
                collectorList = collector.ToList
            ElseIf DependOn = "连接风管/管道" Then
                ' Ducts and pipes are merged into one list for accessory placement;
                ' AccessoryChange casts candidates only to MEPCurve, so pipes pass through it.
                collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Mechanical.Duct)).OfCategory(BuiltInCategory.OST_DuctCurves)
                collectorList = collector.ToList
                collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Plumbing.Pipe)).OfCategory(BuiltInCategory.OST_PipeCurves)
                Dim PipeCollector = collector.ToList
                collectorList.AddRange(PipeCollector)
            ElseIf DependOn = "依附楼板底" Or DependOn = "依附楼板顶" Or DependOn = "依附天花板" Then
                If DependOn = "依附楼板底" Or DependOn = "依附楼板顶" Then '依附楼板
                    ' Floor modes and the ceiling mode gather different hosts but share the
                    ' face-projection logic in SwitchAndLightingChange.
                    collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
                    collectorList = collector.ToList
                ElseIf DependOn = "依附天花板" Then
                    collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Ceiling)).OfCategory(BuiltInCategory.OST_Ceilings)
                    collectorList = collector.ToList
                End If
            ElseIf DependOn = "依附墙柱面" Then
                ' Walls and structural columns share one list; SwitchAndLightingChange later tells
                ' them apart by whether the chosen host is a FamilyInstance.
                collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
                collectorList = collector.ToList
                collector = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns)
                Dim columnList As List(Of Element) = collector.ToList
                collectorList.AddRange(columnList)
            End If
        Catch ex As Exception

        Finally
            instanceTrans.RollBack()
        End Try
        '开始遍历
        For i As Integer = BoundingBoxClassList.Count - 1 To 0 Step -1
            ' Blocks are walked from the last index down, so RemoveAt on a converted block does
            ' not shift the indices still to be visited.
            Dim BoundingBoxClass As BoundingBoxClass = BoundingBoxClassList(i)
            '绘制实体
            Dim Instance = DrawSFamilyInstance(BoundingBoxClass, Symbol, collectorList, LineList)
            If Instance IsNot Nothing Then
                instanceList.Add(Instance)
                ' Only converted blocks are removed; a block whose routine returned Nothing stays
                ' in the shared list.
                BoundingBoxClassList.RemoveAt(i)
            End If
        Next
        Return instanceList
    End Function
    ''' <summary>
    ''' Places one block inside a committed transaction, then applies follow-up edits in separate
    ''' transactions: device number and elevation for device conversion, schedule level and sill
    ''' height for switches, and a connecting duct in the duct-bottom mode. Exceptions in each stage
    ''' are swallowed, so a failure after creation keeps the instance and still returns it.
    ''' </summary>
    Private Function DrawSFamilyInstance(BoundingBoxClass As BoundingBoxClass, Symbol As FamilySymbol, collectorList As List(Of Element), ByRef LineList As List(Of MEPCurve)) As FamilyInstance
        Dim instanceTrans As New Transaction(m_doc, "Create Instance")
        ' Resolved again for each block; the follow-up stages use its id and its elevation.
        Dim level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim Instance As FamilyInstance = Nothing
        ' obj, point1 and obj1 are filled by the placement routines through ByRef: the chosen duct
        ' and a point on it for vents, and the chosen slab, ceiling or wall plus a point for
        ' switches and devices.
        Dim obj As Element = Nothing
        Dim point1 As XYZ = Nothing
        Dim obj1 As Element = Nothing
        Try
            instanceTrans.Start()
            ' An inactive symbol must be activated, and the document regenerated, before Revit can
            ' place instances of it.
            If Symbol.IsActive <> True Then
                Symbol.Activate()
                m_doc.Regenerate()
            End If
            ' A FormName outside the three cases leaves Instance as Nothing, so none of the later
            ' stages run.
            Select Case FormName
                Case "风口转化"
                    Instance = DuctEntranceChange(BoundingBoxClass, Symbol, collectorList, obj, point1)
                Case "附件转化"
                    Instance = AccessoryChange(BoundingBoxClass, Symbol, collectorList)
                Case "开关照明转化", "设备转化"
                    Instance = SwitchAndLightingChange(BoundingBoxClass, Symbol, collectorList, point1, obj1)
            End Select
        Catch ex As Exception

        Finally
            instanceTrans.Commit()
        End Try
        '开始调转构件
        If Instance IsNot Nothing Then
            If FormName = "设备转化" Then '设备转化
                Try
                    instanceTrans.Start()
                    '设置设备编号
                    If BoundingBoxClass.Number IsNot Nothing Then Instance.LookupParameter("设备编号").Set(BoundingBoxClass.Number)
                    ' Elevation is reset only for the level and surface modes; other modes leave
                    ' the elevation set during placement as it is.
                    If DependOn = "自定义标高" Or DependOn = "依附楼板底" Or DependOn = "依附楼板顶" Or DependOn = "依附天花板" Or DependOn = "依附墙柱面" Then
                        Dim point As XYZ = (TryCast(Instance.Location, LocationPoint)).Point
                        Dim con4 = Instance.Parameter(BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM)
                        ' The schedule level is pointed at the floor level resolved above.
                        If con4 IsNot Nothing Then con4.Set(New ElementId(level.Id.IntegerValue))
                        con4 = Instance.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                        '如果自定义标高
                        Dim con6 = Instance.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM)
                        ' In this mode, an instance with a non-empty family level gets OffsetValue
                        ' as its elevation; otherwise the elevation is the level height in
                        ' millimetres plus the offset, e.g. a level at 10 ft with "500" gives 3048
                        ' + 500, written as "3548".
                        If DependOn = "自定义标高" Then
                            '对标高和族进行设置
                            If con4 IsNot Nothing AndAlso con4.AsValueString <> "" AndAlso con6 IsNot Nothing Then
                                con6.SetValueString(OffsetValue)
                            Else
                                If con6 IsNot Nothing Then con6.SetValueString(CStr(level.Elevation * 304.8 + CDbl(OffsetValue)))
                            End If
                        ElseIf DependOn = "依附楼板底" Then
                            '获得族中的标高
                            Dim bounding As BoundingBoxXYZ = Instance.BoundingBox(m_doc.GetElement(Instance.OwnerViewId))
                            Dim maxZ1 As Double = bounding.Max.Z
                            Dim minZ1 As Double = bounding.Min.Z
                            Dim zWidth1 As Double = maxZ1 - minZ1
                            '获得楼板的标高
                            Dim levelId1 = obj1.LevelId
                            Dim level2 = (TryCast(m_doc.GetElement(levelId1), Level)).Elevation
                            ' The floor's height-above-level value, in feet, is negated and
                            ' converted, e.g. 0.5 ft becomes "-152.4", and it is written only when
                            ' the family level is filled in.
                            Dim baseOffset As Double = obj1.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble
                            If con4 IsNot Nothing AndAlso con4.AsValueString <> "" AndAlso con6 IsNot Nothing Then
                                con6.SetValueString(CStr(-baseOffset * 304.8))
                            End If
                        ElseIf DependOn = "依附楼板顶" Then
                            ' Top-of-floor placement writes an elevation of "0" with no check on
                            ' the parameter; if it is missing, the exception is caught below.
                            con6.SetValueString("0")
                        ElseIf DependOn = "依附天花板" Then
                            '获得族中的标高
                            Dim bounding As BoundingBoxXYZ = Instance.BoundingBox(m_doc.GetElement(Instance.OwnerViewId))
                            Dim maxZ1 As Double = bounding.Max.Z
                            Dim minZ1 As Double = bounding.Min.Z
                            Dim zWidth1 As Double = maxZ1 - minZ1

                            '获得天花板的标高
                            Dim bounding2 As BoundingBoxXYZ = obj1.BoundingBox(m_doc.GetElement(obj1.OwnerViewId))
                            Dim maxZ2 As Double = bounding2.Max.Z
                            Dim minZ2 As Double = bounding2.Min.Z
                            Dim zWidth2 As Double = maxZ2 - minZ2
                            Dim levelId1 = obj1.LevelId
                            Dim level2 = (TryCast(m_doc.GetElement(levelId1), Level)).Elevation
                            Dim baseOffset As Double = obj1.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM).AsDouble
                            If con4 IsNot Nothing AndAlso con4.AsValueString <> "" AndAlso con6 IsNot Nothing Then
                                con6.SetValueString(CStr(-zWidth2 * 304.8))
                            End If
                        ElseIf DependOn = "依附墙柱面" Then

                        End If
                    End If
                Catch ex As Exception

                Finally
                    instanceTrans.Commit()
                End Try
            End If
            '开关的话 还要连接
            If FormName = "开关照明转化" Then
                Try
                    instanceTrans.Start()

                    Dim con4 = Instance.Parameter(BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM)
                    ' Switches and lights also get the floor level as their schedule level,
                    ' whatever the host mode.
                    If con4 IsNot Nothing Then con4.Set(New ElementId(level.Id.IntegerValue))
                    If DependOn = "依附墙柱面" Then
                        Dim con7 = Instance.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM)
                        Dim con8 = Instance.Parameter(BuiltInParameter.INSTANCE_FREE_HOST_PARAM)
                        Dim con9 = Instance.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                        ' Sill height is written only when the instance has no free host
                        ' (parameter absent or "无") and no family level, e.g. a level at 10 ft
                        ' with OffsetValue "1300" gives "4348".
                        If (con8 Is Nothing OrElse con8.AsString = "无") AndAlso (con9 Is Nothing OrElse con9.AsValueString = "") AndAlso con7 IsNot Nothing Then
                            con7.SetValueString(CStr(level.Elevation * 304.8 + CDbl(OffsetValue)))
                        End If
                    End If
                Catch ex As Exception

                Finally
                    instanceTrans.Commit()
                End Try
            End If
            '如果依附风管 风口 那么应该连接上风管
            If DependOn = "连接风管底" Then
                ' obj holds the duct chosen by DuctEntranceChange and point1 the point on its top
                ' face at the centreline's mid height; both stay Nothing when no duct matched, and
                ' then no duct is drawn.
                If obj IsNot Nothing Then
                    Dim point As XYZ = (TryCast(Instance.Location, LocationPoint)).Point
                    ' The size string must contain an 'x'. Height is the text before the first
                    ' 'x'. Width is the first run of digits after it. For example, "400x250"
                    ' gives Height "400" and Width "250". This
                    ' runs outside any Try, so a string without 'x' throws out of the method.
                    Dim PresetSize As String = Instance.LookupParameter("尺寸").AsString
                    ' Duct type and system type are taken from the host duct, so the new duct
                    ' matches it.
                    Dim DuctTypeId = CType(obj, Mechanical.Duct).DuctType.Id
                    Dim systemTypeId = CType(obj, MEPCurve).MEPSystem.GetTypeId()
                    Dim Height As String = PresetSize.Substring(0, PresetSize.IndexOf("x"c))
                    Dim Width As String = Regex.Match(PresetSize.Substring(PresetSize.IndexOf("x"c) + 1), "[0-9]+").Value
                    Width = Regex.Replace(Width, "[^0-9]+", "")
                    Height = Regex.Replace(Height, "[^0-9]+", "")
                    Dim pointC As New XYZ(point.X, point.Y, point.Z)
                    Dim duct1 As MEPCurve = Nothing
                    Try
                        instanceTrans.Start()
                        Dim creator = m_doc.Create
                        ' A duct is drawn from the host-duct point to the instance location with
                        ' the parsed size; if creation throws, duct1 stays Nothing and only the
                        ' host duct is queued.
                        duct1 = DuctReferenceExtension.AddParameter3(RevitVersionClass.CreateDuct(m_doc, systemTypeId, CType(obj, Mechanical.Duct).DuctType, level.Id, point1, pointC), Height, Width, 0)
                    Catch ex As Exception

                    Finally
                        instanceTrans.Commit()
                    End Try

                    ' Host and new duct are queued in LineList for ConnectPipesByClassify, which
                    ' runs after all blocks are placed.
                    LineList.Add(CType(obj, Mechanical.Duct))

                    If duct1 IsNot Nothing Then LineList.Add(duct1)
                End If
            End If
        End If
        Return Instance
    End Function
    ''' <summary>
    ''' Returns the vector from nowXyz to targetXyz, e.g. a target of (3,4,0) and a current point of
    ''' (1,1,0) give (2,3,0).
    ''' </summary>
    Public Shared Function CalculationVector(targetXyz As XYZ, nowXyz As XYZ) As XYZ
        '计算向量
        Dim pointC As New XYZ(targetXyz.X - nowXyz.X, targetXyz.Y - nowXyz.Y, targetXyz.Z - nowXyz.Z)
        Return pointC
    End Function
    ''' <summary>
    ''' 风口转化
    ''' </summary>
    ''' <param name="BoundingBoxClass"></param>
    ''' <param name="Symbol"></param>
    ''' <returns></returns>
    Private Function DuctEntranceChange(BoundingBoxClass As BoundingBoxClass, Symbol As FamilySymbol, collectorList As List(Of Element), ByRef lineObj As Element, ByRef XYZPoint As XYZ) As FamilyInstance
        ' Places a vent for one block according to DependOn; the chosen duct and a point on it are
        ' handed back through lineObj and XYZPoint for DrawSFamilyInstance.
        Dim origt As XYZ = BoundingBoxClass.Origt
        Dim creator As Autodesk.Revit.Creation.Document = m_doc.Create
        Dim Instance As FamilyInstance = Nothing '定义最后返回的模型对象
        Dim level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim obj As Element = Nothing
        ' In this mode the vent is placed at the block origin on the floor level and its elevation
        ' is set from OffsetValue, with no host search.
        If DependOn = "自定义标高" Then
            Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
            GetOffset(Instance, OffsetValue)
        Else
            If DependOn = "连接风管底" Then
                Dim maxZ As Double = Double.MinValue
                Dim Duct As Element = Nothing
                ' A duct qualifies when the block origin, in millimetres, lies inside the plan
                ' rectangle of the duct's bounding box; among qualifying ducts the highest
                ' centreline midpoint wins.
                For i As Integer = 0 To collectorList.Count - 1
                    obj = collectorList(i)
                    '获取顶标高
                    Dim topOffset As Double = obj.Parameter(BuiltInParameter.RBS_OFFSET_PARAM).AsDouble * 304.8
                    ' Only ducts whose offset in millimetres, rounded to three decimals, equals
                    ' OffsetValue go on. Any
                    ' other offset skips the duct, so the value typed in must match the duct
                    ' offset to the unit. For example, an offset of 2.5 ft is 762 mm and matches
                    ' "762".
                    If Math.Round(topOffset, 3) <> Math.Round(CDbl(OffsetValue), 3) Then Continue For
                    Dim line = TryCast(obj.Location, LocationCurve).Curve
                    If line Is Nothing Then
                        Continue For
                    End If
                    ' The bounding box is taken in the duct's owner view and turned into a
                    ' rectangle outline for the point-in-shape test.
                    Dim Bounding = obj.BoundingBox(m_doc.GetElement(obj.OwnerViewId))
                    Dim mbrInstance = RevitTransCadGraphy.GetMbrByBoundingBox(Bounding)
                    Dim UnionInstance = CADCommGraphyClass.GetUnionGraphyByMbr(mbrInstance)
                    If (GraphicsMathLib.OverlayClass.IsPointInGraphy(UnionInstance, New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8))) Then
                        If maxZ < line.Evaluate(0.5, True).Z Then
                            maxZ = line.Evaluate(0.5, True).Z
                            Duct = obj
                            ' The origin is projected onto the winning duct's top face; the stored
                            ' point keeps that X and Y but takes the centreline midpoint's Z.
                            Dim plane = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(m_doc, m_app, obj).First
                            Dim indersect = plane.Project(origt)
                            If indersect Is Nothing Then
                                Continue For
                            End If
                            XYZPoint = indersect.XYZPoint
                            XYZPoint = New XYZ(XYZPoint.X, XYZPoint.Y, line.Evaluate(0.5, True).Z)
                            lineObj = obj
                        End If
                    End If
                Next
                If Duct IsNot Nothing Then
                    ' The vent itself is still placed at the block origin with OffsetValue as its
                    ' elevation; the duct link is drawn later in DrawSFamilyInstance.
                    Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
                    GetOffset(Instance, OffsetValue)
                End If
                Return Instance
            ElseIf DependOn = "依附风管顶" OrElse DependOn = "依附风管底" Then
                Dim maxZ As Double = Double.MinValue
                Dim Duct As Element = Nothing
                Dim topNum As Double = 0
                ' Candidates are ducts whose bounding rectangle, grown by 20, overlaps the
                ' rectangle around the block outline; the highest centreline midpoint among them
                ' wins, provided the origin projects onto its line.
                For i As Integer = 0 To collectorList.Count - 1 '要遍历同层的构件
                    obj = collectorList(i)
                    Dim line = TryCast(obj.Location, LocationCurve).Curve
                    If line Is Nothing Then
                        Continue For
                    Else
                        '获取MEP构件的顶和偏移
                        Dim TOp As Double = 0
                        Dim ButtonOffset As Double = 0
                        ' Elevation parameters are looked up by name, with a second pair of names
                        ' used when the first is absent; their absolute difference gives the duct
                        ' depth.
                        If obj.LookupParameter("底部高程") IsNot Nothing Then
                            TOp = obj.LookupParameter("底部高程").AsDouble
                            ButtonOffset = obj.LookupParameter("顶部高程").AsDouble
                        Else
                            TOp = obj.LookupParameter("上端底部高程").AsDouble
                            ButtonOffset = obj.LookupParameter("上端顶部高程").AsDouble
                        End If
                        Dim Depth = Math.Abs(ButtonOffset - TOp)   '风管底高度
                        Dim Bounding = obj.BoundingBox(m_doc.GetElement(obj.OwnerViewId))
                        Dim mbrInstance = RevitTransCadGraphy.GetMbrByBoundingBox(Bounding)
                        Dim UnionInstance = CADCommGraphyClass.GetUnionGraphyByMbr(mbrInstance)
                        Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(BoundingBoxClass.Union)
                        Dim UnionCad = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)
                        Dim ExtenGraphy As CadLib.GraphicsBlock = Nothing
                        Try
                            GraphicsMathLib.LayerObjectClass.GetExtenGraphy(UnionInstance, 20, ExtenGraphy, False)
                        Catch ex As Exception

                        End Try
                        ' If growing the outline fails, the unchanged rectangle is used for the
                        ' overlap test.
                        If ExtenGraphy Is Nothing Then ExtenGraphy = UnionInstance
                        Dim objoverLineGraphy() As CadLib.UnionBlock = Nothing
                        GraphicsMathLib.OverlayClass.GetOverGraphy(Nothing, ExtenGraphy, UnionCad, objoverLineGraphy)
                        If objoverLineGraphy Is Nothing OrElse objoverLineGraphy.Count = 0 Then Continue For
                        If maxZ < line.Evaluate(0.5, True).Z Then
                            Dim indersect = line.Project(origt)
                            If indersect Is Nothing Then
                                Continue For
                            End If
                            maxZ = line.Evaluate(0.5, True).Z
                            Dim tempPoint = indersect.XYZPoint
                            ' For example, on a level at 0 ft, a projected Z of 9.0 ft and a
                            ' depth of 1.0 ft give topNum 9.5 ft, which is passed as "2895.6" at
                            ' the top-mounted placement.
                            topNum = tempPoint.Z + Depth / 2 - level.Elevation
                            Duct = obj
                        End If
                    End If
                Next
                If Duct IsNot Nothing Then
                    Dim lineDuct = TryCast(Duct.Location, LocationCurve).Curve
                    Dim point1 = lineDuct.GetEndPoint(0)
                    Dim point2 = lineDuct.GetEndPoint(1)
                    Dim indes1 = lineDuct.Project(origt)
                    Dim indes = indes1
                    If indes Is Nothing Then Return Nothing
                    Dim xyz1 = New CadLib.PointDouble(point1.X * 304.8, point1.Y * 304.8)
                    Dim xyz2 = New CadLib.PointDouble(point2.X * 304.8, point2.Y * 304.8)
                    Dim xyz3 = New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8)
                    ' The origin is moved in plan to the point NormalLineInterSect returns for it
                    ' and the duct's end points, computed in millimetres and converted back to
                    ' feet, while its Z is kept.
                    Dim intersectPoint = GraphicsMathLib.ComponentMath.NormalLineInterSect(xyz3, xyz1, xyz2)
                    origt = New XYZ(intersectPoint.X / 304.8, intersectPoint.Y / 304.8, origt.Z)
                    ' The family's hosting-behaviour code chooses between face placement on the
                    ' duct and a free instance that is then connected to it.
                    Dim familyType = JudgeHosingByface(Symbol)
                    '判断依附的族的类型
                    If DependOn = "依附风管顶" Then
                        If familyType = 5 Then
                            Instance = AZFMCommMethod.CreateLightFixtureOnFace(Symbol, origt, Duct, "top")
                            Return Instance
                        Else
                            Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
                            ' Top mounting sets the elevation from topNum in millimetres; bottom
                            ' mounting below keeps the default elevation.
                            GetOffset(Instance, CStr(topNum * 304.8))
                            Mechanical.MechanicalUtils.ConnectAirTerminalOnDuct(m_doc, Instance.Id, Duct.Id)
                        End If
                    ElseIf DependOn = "依附风管底" Then
                        If familyType = 5 Then
                            Instance = AZFMCommMethod.CreateLightFixtureOnFace(Symbol, origt, Duct, "bottom")
                            Return Instance
                        Else
                            Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
                            Mechanical.MechanicalUtils.ConnectAirTerminalOnDuct(m_doc, Instance.Id, Duct.Id)
                        End If
                    End If
                End If
            Else
                If DependOn = "依附风管侧" Then
                    ' In side mode, a duct qualifies when a band of half its width around its 2D
                    ' location line, grown by 20, overlaps the block outline, and the highest
                    ' midpoint wins.
                    Dim maxZ As Double = Double.MinValue
                    Dim Duct As Element = Nothing
                    For i As Integer = 0 To collectorList.Count - 1 '要遍历同层的构件
                        obj = collectorList(i)
                        Dim line = TryCast(obj.Location, LocationCurve).Curve
                        If line Is Nothing Then
                            Continue For
                        Else
                            '获取MEP构件的顶和偏移
                            Dim TOp As Double = 0
                            Dim ButtonOffset As Double = 0
                            If obj.LookupParameter("底部高程") IsNot Nothing Then
                                TOp = obj.LookupParameter("底部高程").AsDouble
                                ButtonOffset = obj.LookupParameter("顶部高程").AsDouble
                            Else
                                TOp = obj.LookupParameter("上端底部高程").AsDouble
                                ButtonOffset = obj.LookupParameter("上端顶部高程").AsDouble
                            End If
                            Dim Depth As Double = Math.Abs(ButtonOffset - TOp) '风管高度
                            Dim width = CType(obj, Mechanical.Duct).Width * 304.8
                            ' Ducts with zero width are skipped before the band is built.
                            If width = 0 Then
                                Continue For
                            End If
                            Dim graphy2D = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, obj)
                            Dim point1 As New CadLib.PointDouble
                            Dim point2 As New CadLib.PointDouble
                            graphy2D.GetBegEndPoint(point1, point2)
                            ' The band half-width is the duct width in millimetres divided by two,
                            ' rounded to an integer by CInt.
                            Dim areaGraphy = CADCommGraphyClass.GetAreaObj(graphy2D, CInt(width / 2))
                            GraphicsMathLib.LayerObjectClass.GetExtenGraphy(areaGraphy, 20, areaGraphy, False)
                            Dim IsOver = CADCommGraphyClass.IsObjsOver(areaGraphy, BoundingBoxClass.Union)
                            If IsOver = False Then
                                Continue For
                            End If
                            If maxZ < line.Evaluate(0.5, True).Z Then
                                Dim indersect = line.Project(origt)
                                If indersect Is Nothing Then
                                    Continue For
                                End If
                                Dim xyz As XYZ = indersect.XYZPoint

                                ' origt is overwritten inside the loop; the plan position for
                                ' each duct is still taken from the block origin.
                                Dim pointD As New XYZ(BoundingBoxClass.Origt.X, BoundingBoxClass.Origt.Y, xyz.Z)
                                origt = pointD
                                Dim point11 As New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8)
                                ' The origin is then moved in plan by NormalLineInterSect against
                                ' the 2D line's end points, and its Z comes from the projection
                                ' onto the centreline.
                                Dim indeses = GraphicsMathLib.ComponentMath.NormalLineInterSect(point11, point1, point2)
                                origt = New XYZ(indeses.X / 304.8, indeses.Y / 304.8, origt.Z)
                                maxZ = line.Evaluate(0.5, True).Z
                                Duct = obj
                            End If
                        End If
                    Next
                    If Duct IsNot Nothing Then
                        Dim familyType = JudgeHosingByface(Symbol)
                        If familyType = 5 Then
                            Instance = AZFMCommMethod.CreateLightFixtureOnFace(Symbol, origt, Duct, "side")
                            Return Instance
                        Else
                            Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
                            Dim duct1 = CType(Duct, Mechanical.Duct)
                            Dim line = duct1.LocationLine
                            ' A free vent is rotated 270 degrees about the duct's location line,
                            ' then connected to the duct.
                            ElementTransformUtils.RotateElement(FuncIxreVik.PubModule.doc, Instance.Id, line, DoubleExtensions.ToRad(270))
                            Mechanical.MechanicalUtils.ConnectAirTerminalOnDuct(m_doc, Instance.Id, Duct.Id)
                        End If
                    End If
                End If
            End If
        End If
        Return Instance
    End Function
    ''' <summary>
    ''' 附件转化
    ''' </summary>
    ''' <returns></returns>
    Private Function AccessoryChange(BoundingBoxClass As BoundingBoxClass, Symbol As FamilySymbol, collectorList As List(Of Element)) As FamilyInstance
        ' Places an accessory inline on a duct or pipe; only "连接风管/管道" mode does anything, and
        ' other modes return Nothing.
        Dim origt As XYZ = BoundingBoxClass.Origt
        Dim creator As Autodesk.Revit.Creation.Document = m_doc.Create
        Dim Instance As FamilyInstance = Nothing '定义最后返回的模型对象
        Dim level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim obj As Element = Nothing
        If DependOn = "连接风管/管道" Then
            Dim maxZ As Double = Double.MinValue
            Dim Duct As Element = Nothing
            ' The candidate test and the choice match the duct-top mode: the grown bounding
            ' rectangle must overlap the block rectangle, and the highest midpoint wins.
            For i As Integer = 0 To collectorList.Count - 1
                obj = collectorList(i)
                Dim line = TryCast(obj.Location, LocationCurve).Curve
                If line Is Nothing Then
                    Continue For
                End If
                Dim Bounding = obj.BoundingBox(m_doc.GetElement(obj.OwnerViewId))
                Dim mbrInstance = RevitTransCadGraphy.GetMbrByBoundingBox(Bounding)
                Dim UnionInstance = CADCommGraphyClass.GetUnionGraphyByMbr(mbrInstance)
                Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(BoundingBoxClass.Union)
                Dim UnionCad = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)
                Dim ExtenGraphy As CadLib.GraphicsBlock = Nothing
                Try
                    GraphicsMathLib.LayerObjectClass.GetExtenGraphy(UnionInstance, 20, ExtenGraphy, False)
                Catch ex As Exception

                End Try
                If ExtenGraphy Is Nothing Then ExtenGraphy = UnionInstance
                Dim objoverLineGraphy() As CadLib.UnionBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverGraphy(Nothing, ExtenGraphy, UnionCad, objoverLineGraphy)
                If objoverLineGraphy Is Nothing OrElse objoverLineGraphy.Count = 0 Then Continue For
                If maxZ < line.Evaluate(0.5, True).Z Then
                    maxZ = line.Evaluate(0.5, True).Z
                    Duct = obj
                End If
            Next
            If Duct IsNot Nothing Then
                Dim lineDuct = TryCast(Duct.Location, LocationCurve).Curve
                '获取偏移
                Dim offset = Duct.Parameter(BuiltInParameter.RBS_OFFSET_PARAM).AsDouble()
                Dim point1 = lineDuct.GetEndPoint(0)
                Dim point2 = lineDuct.GetEndPoint(1)
                Dim indes1 = lineDuct.Project(origt)
                Dim indes = indes1
                If indes Is Nothing Then Return Nothing
                Dim pointD = indes.XYZPoint
                Dim xyz1 = New CadLib.PointDouble(point1.X * 304.8, point1.Y * 304.8)
                Dim xyz2 = New CadLib.PointDouble(point2.X * 304.8, point2.Y * 304.8)
                Dim xyz3 = New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8)
                Dim intersectPoint = GraphicsMathLib.ComponentMath.NormalLineInterSect(xyz3, xyz1, xyz2)
                ' The plan point gets Z 0 for placement, while pointD keeps the projected Z for
                ' breaking the curve.
                origt = New XYZ(intersectPoint.X / 304.8, intersectPoint.Y / 304.8, 0)
                pointD = New XYZ(intersectPoint.X / 304.8, intersectPoint.Y / 304.8, pointD.Z)
                ' The vector from the second end point to the first is passed as the instance's
                ' orientation.
                Dim lined As XYZ = point1 - point2
                ' The host curve is split at the accessory's point before the instance is created
                ' there.
                CType(Duct, MEPCurve).BreakCurve(pointD)
                ' The placement point has a Z of minus the level elevation, e.g. -10 ft for a
                ' level at 10 ft.
                Instance = AZFMRevit.Helper.Extension.CreationDocumentExtension.NewFamilyInstance(creator, m_doc, origt - New XYZ(0, 0, level.Elevation), Symbol, lined, level, level, [Structure].StructuralType.NonStructural)
                GetOffset(Instance, CStr(offset * 304.8))
            End If
        End If
        Return Instance
    End Function
    ''' <summary>
    ''' 开关照明转化
    ''' </summary>
    ''' <returns></returns>
    Private Function SwitchAndLightingChange(BoundingBoxClass As BoundingBoxClass, Symbol As FamilySymbol, collectorList As List(Of Element), ByRef XYZPoint As XYZ, ByRef FaceObj As Element) As FamilyInstance
        ' Places switches, lights and devices by DependOn; the chosen slab, ceiling or wall is
        ' handed back through FaceObj and, in wall mode, a point through XYZPoint. Any exception
        ' ends the routine, which returns whatever Instance holds.
        Dim origt As XYZ = BoundingBoxClass.Origt
        Dim creator As Autodesk.Revit.Creation.Document = m_doc.Create
        Dim Instance As FamilyInstance = Nothing '定义最后返回的模型对象
        Dim level As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim elementLevelFilter As New ElementLevelFilter(level.Id)
        Dim obj As Element = Nothing
        Try
            '判断选择的方式
            If DependOn = "自定义标高" Then
                ' No host is searched in this mode; DrawSFamilyInstance sets the elevation
                ' afterwards.
                Instance = creator.NewFamilyInstance(origt, Symbol, level, [Structure].StructuralType.NonStructural)
            ElseIf DependOn = "依附楼板底" OrElse DependOn = "依附天花板" Then
                '判断哪个楼板上
                Dim MaxZ As Double = Double.MinValue
                Dim topPlanner As PlanarFace = Nothing
                Dim topPoint As XYZ = Nothing
                ' A slab or ceiling qualifies when its plan outline contains the origin in
                ' millimetres, and the origin is then projected onto its first bottom face.
                For i As Integer = 0 To collectorList.Count - 1
                    Dim flo1 As Element = collectorList(i)
                    Dim boardGy As CadLib.GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetBoardGraphy(m_doc, m_app, flo1, boardGy)
                    If GraphicsMathLib.OverlayClass.IsPointInGraphy(boardGy, New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8)) Then
                        Dim FaceList = GeometryGraphy.GetBottomFaceFromInstance(m_doc, m_app, flo1)
                        Dim ProjectResult = FaceList(0).Project(origt)
                        If ProjectResult Is Nothing Then Continue For
                        Dim ProjectPoint = ProjectResult.XYZPoint
                        ' Among the candidates, the highest bottom face wins. A candidate whose
                        ' face the origin does not project onto is skipped.
                        If MaxZ < ProjectPoint.Z Then
                            MaxZ = ProjectPoint.Z
                            topPlanner = FaceList(0)
                            topPoint = ProjectPoint
                            obj = flo1
                        End If
                    End If
                Next
                If topPlanner IsNot Nothing Then
                    FaceObj = obj
                    Instance = ArrangementInstanceByHosting(Symbol, topPlanner, obj, topPoint, level, creator)
                End If
            ElseIf DependOn = "依附楼板顶" Then
                '判断哪个楼板上
                Dim topPlanner As PlanarFace = Nothing
                Dim topPoint As XYZ = Nothing
                Dim MinZ As Double = Double.MaxValue
                ' For top-of-floor placement, the lowest projected top face among slabs containing
                ' the origin wins, the opposite of the bottom-face mode.
                For i As Integer = 0 To collectorList.Count - 1
                    Dim flo1 As Element = collectorList(i)
                    Dim boardGy As CadLib.GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetBoardGraphy(m_doc, m_app, flo1, boardGy)
                    If GraphicsMathLib.OverlayClass.IsPointInGraphy(boardGy, New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8)) Then
                        Dim FaceList = GeometryGraphy.GetTopFaceFromInstance(m_doc, m_app, flo1)
                        Dim ProjectResult = FaceList(0).Project(origt)
                        If ProjectResult Is Nothing Then Continue For
                        Dim ProjectPoint = ProjectResult.XYZPoint
                        If MinZ > ProjectPoint.Z Then
                            MinZ = ProjectPoint.Z
                            topPlanner = FaceList(0)
                            topPoint = ProjectPoint
                            obj = flo1
                        End If
                    End If
                Next
                If topPlanner IsNot Nothing Then
                    FaceObj = obj
                    Instance = ArrangementInstanceByHosting(Symbol, topPlanner, obj, topPoint, level, creator)
                End If
            ElseIf DependOn = "依附墙柱面" Then
                Dim MaxArea As Double = Double.MinValue
                Dim topPlanner As Element = Nothing
                ' Each wall or column top face becomes an outline whose rectangle, grown by 20, is
                ' overlapped with the block rectangle; the host with the largest single overlap
                ' piece wins.
                For i As Integer = 0 To collectorList.Count - 1
                    obj = collectorList(i)
                    Dim topFloor = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(m_doc, m_app, obj).First
                    Dim objGraphy As CadLib.GraphicsBlock = Nothing
                    objGraphy = Graphics2DLib.Graphics2D.GetAreaGraphyByFace(topFloor)
                    Dim overLineGraphy() As CadLib.UnionBlock = Nothing
                    If objGraphy Is Nothing Then Continue For
                    Dim Mbr__1 = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(BoundingBoxClass.Union)
                    '获取矩形
                    Dim UnionMbr__1 = CADCommGraphyClass.GetUnionGraphyByMbr(Mbr__1)
                    If UnionMbr__1 Is Nothing Then Continue For
                    Dim Mbr__2 = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(objGraphy)
                    Dim UnionMbr__2 = CADCommGraphyClass.GetUnionGraphyByMbr(Mbr__2)
                    Dim ExtendGraphy As CadLib.GraphicsBlock = Nothing
                    GraphicsMathLib.LayerObjectClass.GetExtenGraphy(UnionMbr__2, 20, ExtendGraphy, False)
                    '是否相交
                    GraphicsMathLib.OverlayClass.GetOverGraphy(Nothing, ExtendGraphy, UnionMbr__1, overLineGraphy)
                    If overLineGraphy Is Nothing OrElse overLineGraphy.Count = 0 Then Continue For
                    For j As Integer = 0 To overLineGraphy.Length - 1
                        Dim obj1 = overLineGraphy(j)
                        If obj1.CalcArea() > MaxArea Then
                            MaxArea = obj1.CalcArea()
                            topPlanner = obj
                        End If
                    Next
                Next
                If topPlanner IsNot Nothing Then
                    ' A column is a FamilyInstance and goes to the face helper with "side"; a wall
                    ' goes on to pick one of its side faces.
                    If TypeOf topPlanner Is FamilyInstance Then
                        Instance = AZFMCommMethod.CreateLightFixtureOnFace(Symbol, origt, topPlanner, "side")
                        Return Instance
                    Else
                        Dim planeList As List(Of PlanarFace) = New List(Of PlanarFace)
                        Dim opt As Options = PubModule.m_app.Create.NewGeometryOptions
                        ' References must be computed so the chosen face can host an instance.
                        opt.ComputeReferences = True
                        Dim geomtryElement = topPlanner.Geometry(opt)
                        planeList = RevitGeometryClass.GetPlanarFaceFromSymbolGeometry(geomtryElement, "side")
                        Dim MinDistance As Double = Double.MaxValue
                        Dim mpointFace As Face = Nothing
                        Dim mPoint As XYZ = Nothing
                        ' Each side face gets a point at the origin's plan position and the face
                        ' midpoint's height; the face with the smallest projection distance wins,
                        ' and because of >= a tie goes to the later face.
                        For Each planr In planeList
                            Dim umidFace As XYZ = Nothing
                            Dim umid As XYZ = planr.Evaluate(New UV(0.5, 0.5))
                            umidFace = New XYZ(origt.X, origt.Y, umid.Z)
                            Dim intesect = planr.Project(umidFace)
                            Dim graphy As CadLib.GraphicsBlock = Nothing
                            graphy = Graphics2DLib.Graphics2D.GetAreaGraphyByFace(planr)
                            Dim Distance As Double = GraphicsMathLib.ComponentMath.GetPtToObjMinLen(New CadLib.PointDouble(origt.X * 304.8, origt.Y * 304.8), graphy)
                            If intesect IsNot Nothing AndAlso MinDistance >= intesect.Distance Then
                                MinDistance = intesect.Distance
                                mPoint = intesect.XYZPoint
                                mpointFace = planr
                            End If
                        Next
                        If mpointFace Is Nothing Then Return Nothing
                        ' The origin moves onto that face in plan, at the level elevation plus
                        ' OffsetValue converted from millimetres, e.g. a level at 10 ft with
                        ' "1300" gives about 14.265 ft.
                        origt = New XYZ(mPoint.X, mPoint.Y, level.Elevation + CDbl(OffsetValue) / 304.8)
                        XYZPoint = New XYZ(origt.X, origt.Y, level.Elevation + origt.Z)
                        Instance = ArrangementInstanceByHosting(Symbol, mpointFace, topPlanner, origt, level, creator)
                    End If


                End If
            End If
        Catch ex As Exception

        End Try

        Return Instance
    End Function
    ''' <summary>
    ''' Creates the instance by the family's hosting-behaviour code, using the host-element, level
    ''' or face overload; a code not listed returns Nothing.
    ''' </summary>
    Private Function ArrangementInstanceByHosting(Symbol As FamilySymbol, Face As Autodesk.Revit.DB.Face, hostElem As Element, xyz As XYZ, level As Level, docCreator As Autodesk.Revit.Creation.Document) As FamilyInstance
        Dim Instance As FamilyInstance = Nothing
        Select Case JudgeHosingByface(Symbol)
            ' Codes 0 and 1 fall back to placing on the level when no host is given.
            Case 0, 1
                If hostElem IsNot Nothing Then
                    Instance = docCreator.NewFamilyInstance(xyz, Symbol, hostElem, [Structure].StructuralType.NonStructural)
                Else
                    Instance = docCreator.NewFamilyInstance(xyz, Symbol, level, [Structure].StructuralType.NonStructural)
                End If
            Case 2
                If hostElem IsNot Nothing Then
                    Instance = PubModule.m_doc.Create.NewFamilyInstance(xyz, Symbol, hostElem, [Structure].StructuralType.NonStructural)
                End If
            Case 3 '可以依附在墙面上的构件
                Instance = PubModule.m_doc.Create.NewFamilyInstance(xyz, Symbol, hostElem, [Structure].StructuralType.NonStructural)
            ' Code 5 hosts directly on a FamilyInstance in wall/column mode; otherwise it places
            ' on the given face, or on the host when no face is passed, and it returns Nothing
            ' without a host.
            Case 5
                If hostElem IsNot Nothing Then
                    If TypeOf hostElem Is FamilyInstance AndAlso DependOn = "依附墙柱面" Then
                        Instance = docCreator.NewFamilyInstance(xyz, Symbol, hostElem, [Structure].StructuralType.NonStructural)
                    Else
                        If Face IsNot Nothing Then
                            If Face IsNot Nothing Then
                                ' Face placement uses the face's first parametric direction as the
                                ' reference direction.
                                Instance = docCreator.NewFamilyInstance(Face, xyz, Face.ComputeDerivatives(New UV(0.5, 0.5)).BasisX.Normalize(), Symbol)
                            End If
                        Else
                            Instance = docCreator.NewFamilyInstance(xyz, Symbol, hostElem, [Structure].StructuralType.NonStructural)
                        End If
                    End If
                End If
        End Select

        Return Instance
    End Function
    ''' <summary>
    ''' Returns the integer stored in the family's FAMILY_HOSTING_BEHAVIOR parameter; the placement
    ''' branches compare against it directly.
    ''' </summary>
    Public Function JudgeHosingByface(elem As FamilySymbol) As Integer
        Dim fam As Family = elem.Family
        Dim pa As Integer = fam.Parameter(BuiltInParameter.FAMILY_HOSTING_BEHAVIOR).AsInteger
        Return pa
    End Function
    ''' <summary>
    ''' 获取 族的偏移
    ''' </summary>
    ''' <returns></returns>
    Private Sub GetOffset(Instance As FamilyInstance, offset As String)
        ' SetValueString reads the text in the document's display units, and the callers pass
        ' millimetre figures. A family without an elevation parameter makes this throw, and the
        ' callers' Try blocks absorb the error.
        Instance.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).SetValueString(offset)
    End Sub

End Class
