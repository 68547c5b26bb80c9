' Shows a form where the user picks which of four elevation drawings to generate, and which
' element categories to show in each. Load names the four drawings after the outermost grids and
' hangs a fixed category list under each one. Every button, combo box and tree event sets fields
' on the shared m_Handler (a numeric code in excute, plus a view name, node or type name) and then
' raises m_ExEvent, so the model work runs as a Revit external event. CreateView and
' CreateViewSheet do the elevation and sheet work in the model, and this form is handed to the
' handler as dataClass. The caller must set doc, uiDoc and commandData before the form loads,
' because Load builds the handler from them.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraTreeList.Nodes
Imports RevitCXConversionLib
Imports RevitLibIxreVik
Imports RevitLibIxreVik.SelectElementClass
Imports DevExpress.XtraTreeList
Imports System.Linq
Imports System

Public Class SelectLM
    ''' <summary>
    ''' Win32 imports. SetActiveWindow is called with Revit's main window handle before most event
    ''' raises, so focus returns from this form to Revit.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Public Shared Function GetActiveWindow() As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Public Shared Function SetActiveWindow(hwnd As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Load and CreateViewSheet read this document, Load passes it to the handler, and
    ''' DrawingS_AfterCheckNode searches it for views.
    ''' </summary>
    Public doc As Document = Nothing
    Public uiDoc As UIDocument = Nothing
    ''' <summary>
    ''' Passed on to LMTools.HideIns by CreateView.
    ''' </summary>
    Public commandData As ExternalCommandData = Nothing
    ''' <summary>
    ''' Created at the end of Load. TypeChange and ScaleV_SelectedIndexChanged check it for Nothing,
    ''' because an index change can fire before Load has assigned it.
    ''' </summary>
    Public m_Handler As LogoEventHandlerLM
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Re-read from the iSCreateB and iSCoverB check boxes in Btn_ok_Click and in CreateView.
    ''' </summary>
    Public isCreate As Boolean = True
    Public isCover As Boolean = True
    ''' <summary>
    ''' Shared, so it outlives a single form instance until Load clears it. CreateView appends the
    ''' name of each elevation it creates, and Btn_ok_Click removes those names from the set it asks
    ''' the handler to create.
    ''' </summary>
    Public Shared DrawingList As New List(Of String)
    ''' <summary>
    ''' The checked drawing names that are not yet in DrawingList, as worked out in Btn_ok_Click.
    ''' </summary>
    Public CreateList As New List(Of String)
    ''' <summary>
    ''' CreateView adds one InsOfView per elevation. Load gives the same list to the handler.
    ''' </summary>
    Public InsAndView As New List(Of InsOfView)
    ''' <summary>
    ''' Stays True until OK is pressed. While it is True, closing the form raises handler code 7.
    ''' </summary>
    Public isNeedDeL As Boolean = True
    ''' <summary>
    ''' CreateView sets this to 100 and adds tenths of it to CurrentValue.
    ''' </summary>
    Private valuePerTime As Integer '多长时间清空一个单位的进度条
    Private _currentValue As Integer = 0 '存储进度条最近一次的值

    Public allValue As Integer = 0
    ''' <summary>
    ''' The value is kept as an Integer, so the setter rounds with CInt. For example 10.5 is stored
    ''' as 10 (ties go to even) and 10.6 as 11.
    ''' </summary>
    Public Property CurrentValue As Double '保存现在的进度条值
        Get
            Return _currentValue
        End Get
        Set(value As Double)
            _currentValue = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Runs once when the form opens. It builds the drawing tree from the model's grids and then
    ''' creates the handler and the external event.
    ''' </summary>
    Private Sub SelectLM_Load(sender As Object, e As EventArgs) Handles Me.Load
        DrawingList.Clear()
        '自动判断四个视图名称
        Dim curview As ViewPlan = MethodPublicClass.GetViewPlane(doc, Nothing)
        Dim GridList As List(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(Grid)).OfCategory(BuiltInCategory.OST_Grids)).ToList
        Dim vLineList As New List(Of Element)
        Dim hlinelist As New List(Of Element)
        ' These two lines start at the origin and run along the current plan's right and up
        ' directions. They serve only as direction references for the parallel tests below.
        Dim hline As Line = Line.CreateBound(New XYZ(0, 0, 0), New XYZ(0, 0, 0) + curview.RightDirection)
        Dim vline As Line = Line.CreateBound(New XYZ(0, 0, 0), New XYZ(0, 0, 0) + curview.UpDirection)
        ' A grid parallel to neither direction, such as a skewed one, is left out of both lists
        ' and plays no part in the names.
        For Each m As Element In GridList
            If LMTools.IsParallelLine(CType(m, Grid).Curve, hline) Then
                hlinelist.Add(m)
            ElseIf LMTools.IsParallelLine(CType(m, Grid).Curve, vline) Then
                vLineList.Add(m)
            Else

            End If
        Next
        ' The vertical grids are ranked by the model X of their start point and the horizontal
        ' grids by Y, keeping the names of the lowest and highest. A "-" in a grid name becomes
        ' "～", so the "-" that joins two names in a node label stays the only dash in it.
        Dim maxvalue As Double = -9999
        Dim minvalue As Double = 9999
        Dim vmax, vmin As String
        For Each p As Element In vLineList
            If CType(p, Grid).Curve.GetEndPoint(0).X > maxvalue Then
                maxvalue = CType(p, Grid).Curve.GetEndPoint(0).X
                vmax = p.Name.Replace("-", "～")
            End If
            If CType(p, Grid).Curve.GetEndPoint(0).X < minvalue Then
                minvalue = CType(p, Grid).Curve.GetEndPoint(0).X
                vmin = p.Name.Replace("-", "～")
            End If
        Next

        ' The same two sentinels are reset so the Y scan of the horizontal grids starts fresh.
        maxvalue = -9999
        minvalue = 9999
        Dim hmax, hmin As String
        For Each p As Element In hlinelist
            If CType(p, Grid).Curve.GetEndPoint(0).Y > maxvalue Then
                maxvalue = CType(p, Grid).Curve.GetEndPoint(0).Y
                hmax = p.Name.Replace("-", "～")
            End If
            If CType(p, Grid).Curve.GetEndPoint(0).Y < minvalue Then
                minvalue = CType(p, Grid).Curve.GetEndPoint(0).Y
                hmin = p.Name.Replace("-", "～")
            End If
        Next

        ' The four root labels give each direction in both orders. For example, vertical grids "1"
        ' at X=0 and "8" at X=30 give "1-8轴立面图" for the second node and "8-1轴立面图" for the fourth.
        ' All four roots are appended before any children.
        Dim name1 As TreeListNode = DrawingS.AppendNode(New Object() {hmin & "-" & hmax & "轴立面图"}, 0)
        Dim name2 As TreeListNode = DrawingS.AppendNode(New Object() {vmin & "-" & vmax & "轴立面图"}, 1)
        Dim name3 As TreeListNode = DrawingS.AppendNode(New Object() {hmax & "-" & hmin & "轴立面图"}, 2)
        Dim name4 As TreeListNode = DrawingS.AppendNode(New Object() {vmax & "-" & vmin & "轴立面图"}, 3)

        ' Hangs the same category children under every root. Their display text later becomes the
        ' typeName sent with handler code 6.
        AddNode(name1)
        AddNode(name2)
        AddNode(name3)
        AddNode(name4)
        DrawingS.CheckAll()

        Dim ViewNameList As New List(Of String)
        ViewNameList.Add(name1.GetValue(0))
        ViewNameList.Add(name2.GetValue(0))
        ViewNameList.Add(name3.GetValue(0))
        ViewNameList.Add(name4.GetValue(0))

        ' 282 is the collapsed width with the preview panel hidden. PreviewBtn_Click toggles
        ' between 282 and 1161, and DrawingS_AfterFocusNode_1 treats any width under 300 as
        ' collapsed.
        Me.Width = 282

        ' This runs before m_Handler is assigned on the next line, so the TypeChange it triggers
        ' returns early without raising anything.
        PicStyle.SelectedIndex = 1
        m_Handler = New LogoEventHandlerLM()
        m_Handler.uidoc = uiDoc
        m_Handler.doc = doc
        m_Handler.InsAndView = InsAndView
        ' Gives the handler a reference back to this form.
        m_Handler.dataClass = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub
    ''' <summary>
    ''' Appends the 28 category names as level-1 children of the given root, in the order listed.
    ''' </summary>
    Private Sub AddNode(ByVal node As TreeListNode)
        ' 一级目录
        Dim list As String() = {"框架柱", "墙柱", "梁侧装饰", "框架梁", "次梁", "独立梁", "连梁", "楼梯", "砌体墙", "砼墙", "间壁墙", "栏板", "栏杆", "幕墙", "门", "窗", "洞", "飘窗",
            "过梁", "外墙面", "窗台", "空调板", "雨蓬", "坡道", "台阶", "散水", "腰线", "挑檐天沟"}
        For i As Integer = 0 To list.Count - 1
            Dim InsNode As TreeListNode = DrawingS.AppendNode(New Object() {list(i)}, node)
        Next
    End Sub
    ''' <summary>
    ''' Hands the handler the checked drawings that are not yet built. It also records every checked
    ''' drawing name in LogoEventHandlerLM.SheetList.
    ''' </summary>
    Private Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click
        ' Cleared first, so that closing the form after OK does not raise code 7.
        isNeedDeL = False
        ' If the preview is open, this collapses it and detaches the hosted preview control before
        ' creation starts.
        If Not PreviewBtn.Tag = "in" Then
            ElementHost1.Child = Nothing
            Me.PreviewBtn.Text = "<<预览"
            PreviewBtn.Tag = "in"
            SplitContainer2.Panel1Collapsed = True
            Me.Width = 282
        End If

        Dim str As New List(Of String) '视图名名称
        Dim Alllevelnodes As New List(Of TreeListNode) ''保存选中的所有节点
        Dim allCreate As New List(Of TreeListNode)
        isCover = iSCoverB.Checked
        isCreate = iSCreateB.Checked

        Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        ' Only root nodes count as drawings, so checked category children are skipped.
        For Each checklist2 In DrawingS.GetAllCheckedNodes
            If checklist2.Level = 1 Then
                Continue For
            Else
                str.Add(checklist2.GetDisplayText(0))
                Alllevelnodes.Add(checklist2)
            End If
        Next

        If Alllevelnodes.Count = 0 Then
            MsgBox("未勾选视图", vbInformation, "提示")
        Else
            Dim t As New Transaction(doc, "Every thing")
            ' Except removes names already created and also drops duplicates. For example, checked
            ' {A, B, C} with DrawingList {B} gives CreateList {A, C}.
            CreateList = str.Except(DrawingList).ToList
            For Each p In Alllevelnodes
                If CreateList.Contains(p.GetDisplayText(0)) Then allCreate.Add(p)
                ' Unlike allCreate, SheetList receives every checked root, including ones already
                ' in DrawingList.
                LogoEventHandlerLM.SheetList.Add(p.GetDisplayText(0))
            Next
            m_Handler.NodeList = allCreate
            m_Handler.excute = 3
            m_ExEvent.Raise()
        End If
    End Sub
    ''' <summary>
    ''' Puts the given view on a sheet that has the same name as the view. All changes happen inside
    ''' one transaction, and any exception rolls all of them back.
    ''' </summary>
    Public Sub CreateViewSheet(view As View, isCover As Boolean)
        '这里不增加判断，在之前应该移除带有“有设计深度的图纸”
        Dim titleblocktype = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).OfClass(GetType(FamilySymbol)) '获取项目文件中所有的图框
        ' Looks for the "A1 公制" title block type in the project first. If it is missing, the
        ' family is loaded through CreateDetailElement.GetFamily.
        Dim f1 As Element = titleblocktype.FirstOrDefault(Function(f) f.Name.Equals("A1 公制"))
        Dim v As Element
        Dim fam As Family
        Dim fsList As List(Of Element)
        Using trans = New Transaction(doc)
            Try
                trans.Start("create viewsheet")
                If f1 Is Nothing Then
                    fam = CreateDetailElement.GetFamily(doc, "A1 公制")
                    fsList = RevitVersionClass.GetFamilySymbols(fam)
                    ' A loaded family with no symbols is deleted and loaded once more. If it is
                    ' still empty, fsList(0) throws, and the Catch rolls the transaction back.
                    If fsList.Count = 0 Then
                        doc.Delete(fam.Id)
                        fam = CreateDetailElement.GetFamily(doc, "A1 公制")
                        fsList = RevitVersionClass.GetFamilySymbols(fam)
                    End If

                    f1 = fsList(0)
                End If

                If f1 Is Nothing Then
                    f1 = titleblocktype.FirstOrDefault()
                    ' Returning inside Using ends the transaction without a commit, so Revit rolls
                    ' back anything started here.
                    If f1 Is Nothing Then Return
                End If

                ' An existing sheet is matched by exact name. With isCover set, its viewports are
                ' deleted and the sheet is reused. Without it, the method returns and leaves the
                ' sheet as it was.
                Dim sheetelement As Element = (New FilteredElementCollector(doc).OfClass(GetType(ViewSheet))).FirstOrDefault(Function(s) s.Name.Equals(view.Name))
                If sheetelement Is Nothing Then
                    sheetelement = ViewSheet.Create(doc, f1.Id)
                Else
                    If isCover Then
                        Dim vid = CType(sheetelement, ViewSheet).GetAllViewports
                        For Each vp In vid
                            doc.Delete(vp)
                        Next
                    Else
                        Return
                    End If

                End If

                If Not sheetelement Is Nothing Then
                    sheetelement.Name = view.Name
                    ' The major name is mapped to a sheet-number prefix (结构→结施, 建筑→建施, 无→Cx) only
                    ' for this Contains test. If the number lacks the prefix, Getsheet is given
                    ' the unmapped major name to build a new number.
                    Dim m As String = CreateSheet.GetMajorName(view, doc)
                    If m = "结构" Then
                        m = "结施"
                    End If
                    If m = "建筑" Then
                        m = "建施"
                    End If
                    If m = "无" Then
                        m = "Cx"
                    End If
                    If Not CType(sheetelement, ViewSheet).SheetNumber.Contains(m) Then CType(sheetelement, ViewSheet).SheetNumber = CreateBuildFrm.Getsheet(1, CreateSheet.GetMajorName(view, doc), doc)
                    If Viewport.CanAddViewToSheet(doc, sheetelement.Id, view.Id) Then
                        ' The viewport is centred on the title block's bounding box on this sheet
                        ' and then shifted left by a fixed distance in feet.
                        Dim bounding = f1.get_BoundingBox(sheetelement)
                        Dim midPoint As XYZ = (bounding.Max + bounding.Min) / 2
                        v = Viewport.Create(doc, sheetelement.Id, view.Id, New XYZ(midPoint.X - 0.18864829396325458, midPoint.Y, midPoint.Z))
                        ' If the project has a viewport type named "无标题" in the "视口" family, the
                        ' new viewport is switched to it.
                        Dim t1 = (New FilteredElementCollector(doc).OfClass(GetType(ElementType))).FirstOrDefault(Function(t As ElementType) t.FamilyName.Equals("视口") AndAlso t.Name.Equals("无标题"))
                        If t1 IsNot Nothing Then
                            v.ChangeTypeId(t1.Id)
                        End If
                    End If
                End If
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Builds one elevation view for a root tree node and returns it. The steps are: create the
    ''' view, hide elements, add level dimensions, add grid tags and a title, then join wall
    ''' finishes. Progress text is updated between the steps.
    ''' </summary>
    Public Function CreateView(ByVal doc As Document, ByVal uidoc As UIDocument, GetView As String, ByVal node As TreeListNode) As ViewSection
        Dim str As New List(Of String)
        isCover = iSCoverB.Checked
        isCreate = iSCreateB.Checked
        Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        valuePerTime = 100
        CurrentValue = 0
        Dim showstr7 As String = "正在生成" & node.GetDisplayText(0)
        Pro.SetProgress(showstr7, allValue)

        ' FloorList(0) becomes the highest level and FloorList(1) the level whose elevation is
        ' exactly 0. For example, levels at -3, 0, 3.6 and 7.2 give 7.2 and 0, minHeight -3, and a
        ' levelList of 0, 3.6 and 7.2.
        Dim level As List(Of Element) = (New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Levels).OfClass(GetType(Level))).ToList
        Dim maxHeight As Double = Double.MinValue
        Dim minHeight As Double = Double.MaxValue
        Dim FloorList As New List(Of Element)
        FloorList.Add(Nothing)
        FloorList.Add(Nothing)
        For Each m As Element In level
            Dim ml As Level = CType(m, Level)
            If ml.Elevation > maxHeight Then
                maxHeight = ml.Elevation
                FloorList(0) = m
            End If
            If ml.Elevation < minHeight Then
                minHeight = ml.Elevation
            End If
            If ml.Elevation = 0 Then
                FloorList(1) = m
            End If
        Next


        Pro.SetProgressCPT("正在生成立面图", 10)

        ' The view is built from the node's Id and its label. Its name goes into DrawingList at
        ' once, so a later OK does not create it again.
        Dim needview As ViewSection = LMTools.CreateElevationView(doc, uidoc, node.Id, node.GetValue(0))
        DrawingList.Add(needview.Name)

        Dim levelList As New List(Of Element) '保存标高列表

        For Each m As Element In level
            Dim ml As Level = CType(m, Level)
            If ml.Elevation >= 0 Then levelList.Add(ml)
        Next
        Dim viewName As String = ""
        Dim insThis As New InsOfView
        ' With valuePerTime at 100 this adds 10, and the later step adds 30, bringing CurrentValue
        ' to 40.
        CurrentValue += valuePerTime / 10
        Pro.SetProgressCPT("正在隐藏构件", 50)
        ' insThis's wall, window, door, opening and other-wall lists are handed to HideIns here.
        ' Later steps read them: GetWinAndLevelRef uses winlist and doorlist, and openhole uses
        ' walllist.
        Dim needview_hide As List(Of ElementId) = LMTools.HideIns(doc, commandData, needview, levelList, insThis.walllist, insThis.winlist, insThis.doorlist, insThis.openlist, insThis.owalllist, maxHeight, node)
        insThis.viewname = needview.Name
        InsAndView.Add(insThis)
        Dim allElement As New List(Of Element) '记录标高和轴线
        '返回出视图标注类型
        Dim dimensionType = LMTools.DimensionTypeSet()

        CurrentValue += valuePerTime / 10 * 3
        Pro.SetProgressCPT("正在生成视图标注", 70)
        ' The same Transaction object is started and committed several times. Each model change is
        ' wrapped separately, so that calls like leveldata and ViewTag run between transactions.
        Dim t10 As New Transaction(doc, "Eventhing")
        t10.Start()
        ' The "裁剪视图" parameter is set to 0 before leveldata and back to 1 after it, so leveldata
        ' runs with cropping turned off. The Count check skips views that lack the parameter.
        If needview.GetParameters("裁剪视图").Count > 0 Then needview.GetParameters("裁剪视图")(0).Set(0)
        t10.Commit()
        Dim sectionbox As String = ""
        Dim maxoffset As Double
        Dim minoffset As Double
        ' This call supplies sectionbox, maxoffset and minoffset, which all the dimension and tag
        ' calls below use.
        LMTools.leveldata(doc, levelList, sectionbox, maxoffset, minoffset, allElement, needview_hide, needview)
        t10.Start()
        If needview.GetParameters("裁剪视图").Count > 0 Then needview.GetParameters("裁剪视图")(0).Set(1)
        t10.Commit()

        Dim listGrids As List(Of Grid) = New FilteredElementCollector(doc, needview.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Of Grid)(Function(x) CType(x, Grid)).ToList

        ' ViewTag opens its own transactions, so it must run while t10 is not started.
        ViewTag(doc, maxoffset, minoffset, listGrids, node, needview)
        Try
            t10.Start()
            ' When no level sits at elevation 0, a 0.01-foot detail line stands in as the second
            ' dimension reference. For example, maxoffset 40 and minoffset 10 place it at (25, 25,
            ' 0) along the view's right direction.
            If FloorList(1) Is Nothing Then

                Dim midpoint As XYZ = New XYZ((maxoffset + minoffset) / 2, (maxoffset + minoffset) / 2, 0)
                Dim l As Line = Line.CreateBound(midpoint, midpoint + needview.RightDirection * 0.01)
                FloorList(1) = doc.Create.NewDetailCurve(needview, l)
                allElement.Add(FloorList(1))
            End If
            t10.Commit()
        Catch ex As Exception
            t10.RollBack()
        End Try

        ' 20 × 40 / 304.8 converts 800 mm to about 2.62 feet. This spacing separates the three
        ' dimension rows: the highest/zero pair outermost, then allElement, then allElement again
        ' after GetWinAndLevelRef one step inward.
        Dim sectionboxoffset As Double = 20 * 40 / 304.8
        LMTools.CreateDimensionsTag(needview, FloorList, sectionbox, maxoffset + sectionboxoffset, minoffset - sectionboxoffset, dimensionType, Nothing)
        LMTools.CreateDimensionsTag(needview, allElement, sectionbox, maxoffset, minoffset, dimensionType, Nothing)
        Dim otherList As New List(Of Reference) ''其他立面用的轴线
        LMTools.GetWinAndLevelRef(doc, needview, maxoffset, minoffset, sectionbox, allElement, insThis.winlist, insThis.doorlist)
        LMTools.CreateDimensionsTag(needview, allElement, sectionbox, maxoffset - sectionboxoffset, minoffset + sectionboxoffset, dimensionType, Nothing)
        LMTools.GridTag(doc, needview, sectionbox, dimensionType, minHeight, listGrids)

        '开洞
        Dim color1 As Color = New Color(0, 255, 255)
        Dim fillist As New List(Of ElementId)
        ' The colour style and the wall joins share one transaction, so a failure in either rolls
        ' back both.
        Try
            t10.Start()
            Dim sbf As New CreateBuildFrm
            sbf.SetColorStyle(needview)
            openhole(doc, insThis.walllist)
            t10.Commit()
        Catch ex As Exception
            t10.RollBack()
        End Try

        Dim showstr13 As String = "正在更新" & node.GetDisplayText(0) & ")的生成结果"
        Pro.SetProgress(showstr13, 100)

        Return needview
    End Function

    ''' <summary>
    ''' For each wall in the list, this joins it to every wall found in a box around it whose "构件类型"
    ''' value is "外墙面". It opens no transaction of its own, so the caller must have one open, as
    ''' CreateView does.
    ''' </summary>
    Public Shared Sub openhole(doc As Document, ByVal wallList As List(Of ElementId))
        Dim wallTypeList As New List(Of String) From {"外墙面"}
        Pro.SetProgressCPT("正在给装饰墙开洞", 80)
        For i As Integer = 0 To wallList.Count - 1
            Dim wallId As ElementId = wallList(i)
            Dim wall As Wall = doc.GetElement(wallId)
            Dim wallp As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)
            ' When a wall has no owner view, GetElement returns Nothing and the model bounding box
            ' is used. Shrinking that box to 80% about its centre keeps the search from starting
            ' at the wall's outer edges.
            Dim bound As BoundingBoxXYZ = wall.get_BoundingBox(doc.GetElement(wall.OwnerViewId))
            Dim bound1 As Outline = New Outline(bound.Min, bound.Max)
            bound1.Scale(0.8)
            Dim height As Double = wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
            Dim bound2 As New BoundingBoxXYZ
            If wallp.GetType() Is GetType(Line) Then
                Dim l As Line = CType(wallp, Line)
                Dim dir = l.Direction
                Dim trf = Transform.CreateRotation(New XYZ(0, 0, 1), Math.PI / 2)
                Dim l_doc = CType(l.CreateTransformed(trf), Line)
                Dim dir_doc = l_doc.Direction
                '如果获取的边界框的数据与线正交
                Dim minP1 = bound1.MinimumPoint + dir_doc * (wall.Width * 0.2 + 150 / 304.8) - New XYZ(0, 0, height * 0.2 - 0.03)
                Dim maxP1 = bound1.MaximumPoint - dir_doc * (wall.Width * 0.2 + 150 / 304.8) + New XYZ(0, 0, height * 0.2 - 0.03)
                Dim distance1 As Double = minP1.DistanceTo(maxP1)
                Dim minP2 = bound1.MinimumPoint - dir_doc * (wall.Width * 0.2 + 150 / 304.8) - New XYZ(0, 0, height * 0.2 - 0.03)
                Dim maxP2 = bound1.MaximumPoint + dir_doc * (wall.Width * 0.2 + 150 / 304.8) + New XYZ(0, 0, height * 0.2 - 0.03)
                Dim distance2 As Double = minP2.DistanceTo(maxP2)
                If distance1 > distance2 Then
                    bound2.Min = minP1
                    bound2.Max = maxP1
                Else
                    bound2.Min = minP2
                    bound2.Max = maxP2
                End If
            Else
                bound2.Min = bound.Min
                bound2.Max = bound.Max
            End If

            Dim eleList As List(Of Element) = RevitIntersectClass.GetElementByBoxAndType(doc, GetType(Wall), bound2).ToList
            For Each w In eleList
                If Not w.IsValidObject Then Continue For
                Dim wallType As String = RevitDBOClass.GetProperValue(w, doc, "构件类型")
                ' In VB, a String compared with = Nothing is also equal when it is "", so empty
                ' values are skipped as well.
                If wallType = Nothing Then Continue For
                If Not wallTypeList.Contains(wallType) Then
                    Continue For
                End If
                ' Pairs that are already joined are left alone. A failed join is ignored so the
                ' remaining walls still get processed.
                If JoinGeometryUtils.AreElementsJoined(doc, wall, w) = False Then
                    Try
                        JoinGeometryUtils.JoinGeometry(doc, wall, w)
                    Catch ex As Exception

                    End Try

                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Loads the drawing-title symbol in its own transaction. Then, if there is a symbol and at
    ''' least one grid, it places the title below the first grid's bounding box and centred on the
    ''' dimension range.
    ''' </summary>
    Private Shared Sub ViewTag(doc As Document, max As Double, min As Double, listGrids As List(Of Grid), node As TreeListNode, sv As View)
        Dim fs As FamilySymbol = Nothing

        Dim t As New Transaction(doc, "Every thing")
        t.Start("load family")

        fs = DrawNameLogoClass.GetTitltFamilySymbol(doc)
        t.Commit()
        If Not fs Is Nothing AndAlso listGrids.Count > 0 Then
            Dim left As XYZ = listGrids(0).get_BoundingBox(sv).Min
            Dim grids As New List(Of Grid)
            grids.Add(listGrids.First)
            grids.Add(listGrids.Last)

            Dim width As Double = 960 / 304.8
            ' The first grid is passed with its bounding-box minimum and a width of 960 mm.
            LMTools.GeTheAxisR(listGrids.First, sv, left, width)
            Try
                ' The title point lies 2500 mm below the first grid's bottom. X and Y are both set
                ' to the middle of the max/min range.
                Dim pt2 As XYZ = New XYZ((max + min) / 2, (max + min) / 2, left.Z - 2500 / 304.8)

                t.Start("放置图纸名称")
                ' The title is placed in, and named after, the document's active view rather than
                ' sv.
                Dim newInst As FamilyInstance = DrawNameLogoClass.CreateDrawingTitle(doc, doc.ActiveView, fs, pt2, doc.ActiveView.Name, True)
                ' Only in Revit 2016, and only for nodes with Id 2 or 3, the title is turned 180°
                ' about an axis along the view direction and moved 5 feet against the view's up
                ' direction.
                If (node.Id = 2 Or node.Id = 3) And doc.Application.VersionNumber = 2016 Then
                    Dim l As Line = Line.CreateBound(pt2 - sv.ViewDirection * 2, pt2 + sv.ViewDirection * 2)
                    ElementTransformUtils.RotateElement(doc, newInst.Id, l, Math.PI)
                    ElementTransformUtils.MoveElement(doc, newInst.Id, -sv.UpDirection * 5)
                End If

                t.Commit()
            Catch ex As Exception
                t.RollBack()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Sets needview to the first ViewSection whose name matches exactly. When there is none,
    ''' needview is left untouched, so callers start it at Nothing and test it afterwards.
    ''' </summary>
    Public Shared Sub getNeedview(getStr As String, ByRef needview As ViewSection, doc As Document)
        Dim allview As IList(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(ViewSection))).ToElements
        For Each view As Element In allview
            If view.Name = getStr Then
                needview = view
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Raises handler code 7 and closes the form.
    ''' </summary>
    Private Sub Replace_Click(sender As Object, e As EventArgs)
        Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        m_Handler.excute = 7
        m_ExEvent.Raise()
        Me.Close()
    End Sub

    ''' <summary>
    ''' A Tag of "in" means the preview is collapsed. Opening it widens the form and sends code 5
    ''' with the drawing name, using the focused root or the parent of a focused category.
    ''' </summary>
    Private Sub PreviewBtn_Click(sender As Object, e As EventArgs) Handles PreviewBtn.Click
        If PreviewBtn.Tag = "in" Then
            Me.PreviewBtn.Text = "预览>>"
            PreviewBtn.Tag = "out"
            SplitContainer2.Panel1Collapsed = False
            Me.Width = 1161
            SplitContainer2.SplitterDistance = 879
            Dim mynode As TreeListNode
            mynode = Me.DrawingS.FocusedNode
            Dim str As String = ""
            If mynode.Level = 0 Then
                str = mynode.GetDisplayText(0)
                m_Handler.Node = mynode
            Else
                str = mynode.ParentNode.GetDisplayText(0)
                m_Handler.Node = mynode.ParentNode
            End If
            Try
                Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
                SetActiveWindow(hwnd)
            Catch ex As Exception

            End Try

            m_Handler.excute = 5
            m_Handler.GetView = str

            m_ExEvent.Raise()

        Else
            Me.PreviewBtn.Text = "<<预览"
            PreviewBtn.Tag = "in"
            SplitContainer2.Panel1Collapsed = True
            Me.Width = 282
        End If
    End Sub

    Private Sub PicStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PicStyle.SelectedIndexChanged
        TypeChange()
    End Sub
    ''' <summary>
    ''' Sends code 0 with the PicStyle text for the focused drawing. An exception from Raise is
    ''' swallowed.
    ''' </summary>
    Public Sub TypeChange()
        Dim typeName As String
        typeName = PicStyle.Text
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then
            Return
        End If
        m_Handler.excute = 0
        Dim mynode As TreeListNode
        mynode = DrawingS.FocusedNode

        If mynode.Level = 0 Then
            m_Handler.GetView = mynode.GetDisplayText(0)
        Else
            m_Handler.GetView = mynode.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = typeName
        Try
            m_ExEvent.Raise()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works only on category (level-1) nodes. Unchecking sends code 6 with ishide True and
    ''' checking sends it with False. Nothing is raised until a section view with the drawing's name
    ''' exists.
    ''' </summary>
    Private Sub DrawingS_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterCheckNode
        Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If e.Node.Level = 1 And e.Node.Checked = False Then
            Dim typename As String
            typename = e.Node.GetDisplayText(0)
            Dim viewname As String
            viewname = e.Node.ParentNode.GetDisplayText(0)
            Dim needview As ViewSection = Nothing
            getNeedview(viewname, needview, doc)
            If needview Is Nothing Then
                Return
            End If

            m_Handler.typeName = typename
            m_Handler.needview = needview
            m_Handler.ishide = True
            m_Handler.excute = 6
            m_ExEvent.Raise()
        ElseIf e.Node.Level = 1 And e.Node.Checked Then
            Dim typename As String
            typename = e.Node.GetDisplayText(0)
            Dim viewname As String
            viewname = e.Node.ParentNode.GetDisplayText(0)
            Dim needview As ViewSection = Nothing
            getNeedview(viewname, needview, doc)
            If needview Is Nothing Then
                Return
            End If
            m_Handler.typeName = typename
            m_Handler.needview = needview
            m_Handler.ishide = False
            m_Handler.excute = 6
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Sends code 4 with the scale text as typeName for the focused drawing.
    ''' </summary>
    Private Sub ScaleV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ScaleV.SelectedIndexChanged
        Dim typeName As String
        typeName = Me.ScaleV.Text
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler Is Nothing Then
            Return
        End If
        m_Handler.excute = 4
        Dim mynode As TreeListNode = DrawingS.FocusedNode
        If mynode.Level = 0 Then
            m_Handler.GetView = mynode.GetDisplayText(0)
        Else
            m_Handler.GetView = mynode.ParentNode.GetDisplayText(0)
        End If

        m_Handler.typeName = typeName
        m_ExEvent.Raise()
    End Sub

    Private Sub DrawingS_DoubleClick(sender As Object, e As EventArgs)

    End Sub

    Private Sub ScaleV_TextChanged(sender As Object, e As EventArgs) Handles ScaleV.TextChanged
        Dim a As System.Windows.Forms.ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
        ' Accepts only a positive whole number with no leading zero, so "0", "1:100" and "" are
        ' rejected. The reset value is valid, so the TextChanged it triggers passes the check.
        If Not System.Text.RegularExpressions.Regex.Match(a.Text, "^[1-9]\d*$").Success Then
            If a.Name = "ScaleCob" Then
                a.Text = 2100
            Else
                a.Text = 100
            End If

            MsgBox("请输入正整数", vbInformation, "提示")
        End If
    End Sub
    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub
    Private Sub SelectLM_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        CloseClick()
    End Sub
    ''' <summary>
    ''' Raises code 7 when the form closes without OK having been pressed.
    ''' </summary>
    Private Sub CloseClick()
        If Not isNeedDeL Then
            Return
        End If
        Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        m_Handler.excute = 7
        m_ExEvent.Raise()
    End Sub

    Private Sub DrawingS_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Previews only when the panel is open (width 300 or more) and a root drawing node gains
    ''' focus. Category nodes are ignored.
    ''' </summary>
    Private Sub DrawingS_AfterFocusNode_1(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterFocusNode
        Dim str As String = ""
        If Me.Width < 300 Then
            Return
        End If
        Dim mynode As TreeListNode
        mynode = DrawingS.FocusedNode

        If mynode.Level = 0 Then
            str = mynode.GetDisplayText(0)

            Dim hwnd As System.IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            SetActiveWindow(hwnd)
            m_Handler.Node = mynode
            m_Handler.excute = 5
            m_Handler.GetView = str

            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Checks every root drawing node.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For Each i2 As TreeListNode In DrawingS.GetNodeList
            If i2.Level = 0 Then
                i2.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every root drawing node.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each i2 As TreeListNode In DrawingS.GetNodeList
            If i2.Level = 0 Then
                i2.Checked = False
            End If
        Next
    End Sub
End Class
