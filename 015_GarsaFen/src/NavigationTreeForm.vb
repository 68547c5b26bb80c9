' Builds a navigation tree for a Revit add-in from component groups and subtypes stored in a SQL
' database, lists the element types of the picked subtype in a grid, and passes user choices to
' Revit through external events. init must run first. It finds Revit's window through UI
' Automation, creates the OpenFunc handler with its ExternalEvent and a second event for custom
' navigation buttons, builds the tree and its icons once, and loads the project's levels. Clicking
' a second-level node fills the grid through GetNodeType and cancels any sketch or stair edit mode
' through SendKeys. If the active view has changed since the last grouping, the click also
' regroups the elements around the view's floor into AllElemCol, keyed by node text, and then
' raises the handler with "SetView". Grid clicks and Button3 raise the same handler with "Create"
' or "编辑类型", so the handler's fields are the shared hand-off state and must be set before each
' Raise.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Windows.Automation
Imports SqlDbOperating
Imports RevitLibIxreVik

''' <summary>
''' Form holding the navigation tree and type grid. It carries the Revit command attributes for
''' manual transactions, manual regeneration and journaling without command data, and it reaches
''' Revit's model by raising external events.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class NavigationTreeForm
    ''' <summary>
    ''' Handler shared by every request this form sends to Revit. Callers set m_FuncName and the
    ''' matching data fields first, then raise m_ExEvent, so the fields must be filled before each
    ''' Raise.
    ''' </summary>
    Public m_Handler As OpenFunc
    ''' <summary>
    ''' External event bound to m_Handler in init. Raising it queues the handler to run the next
    ''' time Revit offers an API context.
    ''' </summary>
    Private m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Document of the UIDocument given to init. Every collector and type lookup in this form
    ''' queries it.
    ''' </summary>
    Public doc As Document
    Private m_ElemType As String = ""
    ''' <summary>
    ''' Guard for init: its body runs only while this is False, and the body sets it to True at the
    ''' end. DataGridView1_CellClick clears it, so the next init call redoes the handler, event and
    ''' level setup without rebuilding a tree that is already built.
    ''' </summary>
    Public b As Boolean = False
    Public m_app As UIApplication = Nothing
    ''' <summary>
    ''' Shared automation root taken from Revit's main window. SendKeys walks the ribbon only while
    ''' this is set.
    ''' </summary>
    Public Shared revit As AutomationElement
    ''' <summary>
    ''' Element that SendKeys searches: the RibbonHostWindow when init finds it, otherwise the main
    ''' window itself.
    ''' </summary>
    Public Host As AutomationElement
    ''' <summary>
    ''' Project floor levels from RevitFloorClass.GetProjectFloorLevel, used to map an element's
    ''' elevation to a floor.
    ''' </summary>
    Private listProjectLevel As New List(Of Level)
    ''' <summary>
    ''' Every Level element in doc, passed together with listProjectLevel whenever an element's
    ''' level is resolved.
    ''' </summary>
    Private allLevel As New List(Of Element)
    ''' <summary>
    ''' 构件类型 values whose floor check in NodeMouseClick compares GetLastFloorLevel of the element's
    ''' resolved level, not the resolved level itself.
    ''' </summary>
    Private LastLevelStr() As String = {"现浇板", "板加腋", "框架梁", "次梁", "独立梁", "楼梯梁", "梁加腋", "连梁", "暗梁"}
    ''' <summary>
    ''' Category ids, compared against Category.Id.IntegerValue, whose elements NodeMouseClick drops
    ''' before any grouping.
    ''' </summary>
    Private mqElems() As Integer = {-2000171, -2000170, -2000321, -2000127, -2000946, -2000128, -2000947, -2000950, -2000951, -2000132, -2000948, -2000949, -2008112}
    ''' <summary>
    ''' Handler for custom buttons. NodeMouseClick gives it the NavigationItem whose text matches
    ''' the clicked node, then raises exExe.
    ''' </summary>
    Public NodeAddBtnEvent As NavigationOperation.NodeAddBtnExtEventHandl
    Private exExe As ExternalEvent
    ''' <summary>
    ''' Navigation item groups whose children are matched by text against the clicked tree node.
    ''' </summary>
    Public _NavFeatManage As New NavigationOperation.Common.NavigationFeatureManage

    ''' <summary>
    ''' Win32 import that SendKeys uses to bring Revit's window to the front, so the simulated
    ''' Escape keys reach it.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow", SetLastError:=True)>
    Friend Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' One-time setup, guarded by b: resolves the automation roots, creates both external events,
    ''' builds the tree with icons if it is not built yet, and reloads the level lists for uidoc's
    ''' document.
    ''' </summary>
    Public Sub init(ByVal app As UIApplication, ByVal uidoc As UIDocument)
        If b = False Then
            ' Takes the first process named Revit as the host. Both automation roots come from
            ' that process's main window handle.
            Dim processes = Process.GetProcessesByName("Revit")
            Dim Proc As Process = processes(0)
            revit = AutomationElement.FromHandle(Proc.MainWindowHandle)
            Host = AutomationElement.FromHandle(Proc.MainWindowHandle) '取主窗口
            ' Looks for the child with AutomationId "3543" and, under it, for RibbonHostWindow.
            ' When either is missing, Host stays on the main window.
            Dim SetForegroundWindow As AutomationElement = revit.FindFirst(TreeScope.Children, New PropertyCondition(AutomationElement.AutomationIdProperty, "3543"))
            If Not SetForegroundWindow Is Nothing Then
                Dim ribbonHost As AutomationElement = SetForegroundWindow.FindFirst(TreeScope.Children, New PropertyCondition(AutomationElement.NameProperty, "RibbonHostWindow"))
                If ribbonHost IsNot Nothing Then Host = ribbonHost
            End If
            m_app = app
            m_Handler = New OpenFunc()
            m_Handler.m_app = m_app
            ' The handler gets m_app before its event is created and m_uidoc right after. Both are
            ' set before anything in this form can raise m_ExEvent.
            m_ExEvent = ExternalEvent.Create(m_Handler)
            m_Handler.m_uidoc = uidoc
            doc = uidoc.Document
            '创建新的
            Me.NodeAddBtnEvent = New NavigationOperation.NodeAddBtnExtEventHandl
            ' Second external event, separate from m_ExEvent, raised only for navigation items
            ' that match a clicked node.
            exExe = ExternalEvent.Create(Me.NodeAddBtnEvent) '添加自定义命令的外部事件
            ' The tree is built only when its first node is not yet "轴网", so repeated init runs
            ' keep the existing nodes. Reading Nodes(0) requires the tree to hold at least one
            ' node beforehand.
            If Me.TreeView1.Nodes(0).Text <> "轴网" Then
                Me.TreeView1.Nodes.Clear()
                ' The "轴网" group always comes first. InitTreeView then appends the database groups
                ' after it.
                Dim treenode0 As TreeNode = Me.TreeView1.Nodes.Add("轴网")
                treenode0.Nodes.Add("轴网")
                treenode0.Nodes.Add("参照平面")
                InitTreeView()
                Dim list As List(Of TreeNode) = New List(Of TreeNode)()
                Dim imgList As New ImageList
                ' Icons are loaded from a NavigationTreeIMG folder beside the executing assembly.
                ' Each node needs a file named exactly after its text plus ".png", because
                ' Image.FromFile throws when the file is missing.
                Dim strPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\Resources\NavigationTreeIMG\"
                ' Images are added in tree order, each parent before its children. The index loop
                ' below walks the same order, so every ImageIndex points at that node's own
                ' picture. For example, "轴网" and its children "轴网" and "参照平面" take indices 0, 1
                ' and 2, and the next top-level node starts at 3.
                For i As Integer = 0 To TreeView1.Nodes.Count - 1
                    list.Add(TreeView1.Nodes(i))
                    imgList.Images.Add(Image.FromFile(strPath & TreeView1.Nodes(i).Text & ".png"))
                    For Each Node As TreeNode In TreeView1.Nodes(i).Nodes
                        imgList.Images.Add(Image.FromFile(strPath & Node.Text & ".png"))
                        list.Add(Node)
                    Next
                Next
                TreeView1.ImageList = imgList

                Dim iimg As Integer = 0
                For Each node As TreeNode In TreeView1.Nodes

                    node.ImageIndex = iimg
                    node.SelectedImageIndex = iimg
                    iimg += 1

                    For Each n As TreeNode In node.Nodes
                        n.ImageIndex = iimg
                        n.SelectedImageIndex = iimg
                        iimg += 1
                    Next

                Next
                ' Checks the first top-level node by default.
                Me.TreeView1.Nodes(0).Checked = True  '默认选中轴线1
            End If
    
            ' These lines run on every pass through the guarded body, including passes where the
            ' tree was already built.
            Me.DataGridView1.Enabled = True
            Me.Button3.Enabled = True
            Me.DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.None

            m_app = app
            doc = uidoc.Document
            ' Level lists are reloaded on every guarded run, so they follow the document passed in
            ' this call.
            listProjectLevel = RevitFloorClass.GetProjectFloorLevel(doc)
            allLevel = (From elem As Element In New FilteredElementCollector(doc) _
                                            .OfClass(GetType(Level)) _
                                            .OfCategory(BuiltInCategory.OST_Levels) _
                                            .ToElements()).ToList
            Me.b = True

        End If

    End Sub

    ''' <summary>
    ''' Adds one top-level node for each pub_cpt_type row whose cpttype appears in arr, then fills
    ''' its children through AddSubNode using that row's id. Because arr drives the outer loop, the
    ''' tree follows arr's order and not the database order. Rows whose cpttype is not in arr are
    ''' never shown, and a name found in two rows yields two nodes. If the query fails, the tree
    ''' keeps only the "轴网" group.
    ''' </summary>
    Private Sub InitTreeView()
        Dim ds As DataSet = Nothing
        ' g_db is a shared module object, so parameters left over from an earlier query are
        ' cleared before this parameterless one.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara("Select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") Then
            Exit Sub
        End If
        Dim arr() As String = {"桩基", "基础", "柱", "梁", "板", "楼梯", "墙,栏板(杆)", "门窗洞", "圈,反,过梁", "墙体保温", "装饰", "零星", "自定义构件"}
        For i As Integer = 0 To arr.Length - 1
            For Each Rw As DataRow In ds.Tables(0).Rows
                Dim cptType As String = Rw("cpttype")
                If cptType = arr(i) Then
                    Dim t As TreeNode = Me.TreeView1.Nodes.Add(arr(i))
                    ' "房间" is added first under "装饰". AddSubNode skips a database row with the
                    ' same name, so it appears only once.
                    If arr(i) = "装饰" Then
                        t.Nodes.Add("房间")
                    End If
                    Dim getId As Integer = Rw("id")
                    AddSubNode(t, getId)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds the typename values from pub_cpt_class whose pid equals the parent row's id, filtered
    ''' by the parent's text. Under "基础" only the listed names are kept, and under "板" only "现浇板"
    ''' and "板加腋". Under "墙,栏板(杆)", "梁", "零星" and "装饰" the listed names are dropped. Parents without
    ''' a branch keep every row.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByRef pid As Integer)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        ' pid is the only parameter and fills the single ? placeholder.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara("Select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") Then
            Exit Sub
        End If
        For m As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If PNode.Text = "基础" Then
                Dim sstrbase As String = ds.Tables(0).Rows(m)("typename")
                ' Allow-list for "基础": any typename not named here skips to the next row.
                If sstrbase <> "基础梁" _
                    AndAlso sstrbase <> "独立基础(桩承台)" _
                    AndAlso sstrbase <> "条形基础(桩承台)" _
                    AndAlso sstrbase <> "集水井" _
                    AndAlso sstrbase <> "筏板基础" _
                    AndAlso sstrbase <> "设备基础" _
                    AndAlso sstrbase <> "桩基" _
                    AndAlso sstrbase <> "柱墩" _
                    AndAlso sstrbase <> "底板防水" _
                    AndAlso sstrbase <> "侧壁防水" _
                    AndAlso sstrbase <> "上口防水" _
                    AndAlso sstrbase <> "垫层" _
                    AndAlso sstrbase <> "砖模" _
                    AndAlso sstrbase <> "筏板加腋" Then
                    Continue For
                End If
            End If
            If PNode.Text = "板" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")
                ' For example, "现浇板" is added under "板", while any other name returned for that
                ' parent is skipped.
                If sstr <> "现浇板" AndAlso sstr <> "板加腋" Then
                    Continue For
                End If

            End If
            If PNode.Text = "墙,栏板(杆)" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")
                If sstr = "人防门框墙" OrElse sstr = "砌体加筋" Then
                    Continue For
                End If
            End If
            If PNode.Text = "梁" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")
                If sstr = "悬挑梁" Then
                    Continue For
                End If
            End If
            If PNode.Text = "柱" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")

            End If
            If PNode.Text = "零星" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")
                ' Names dropped from the "零星" group; every other row for that parent is added.
                If sstr = "外墙脚手架" OrElse sstr = "建筑面积" OrElse sstr = "梁板墙后浇带" Then
                    Continue For
                End If
            End If
            If PNode.Text = "装饰" Then
                Dim sstr As String = ds.Tables(0).Rows(m)("typename")
                If sstr = "房间" Then
                    Continue For
                End If
            End If

            ' The child's text is the raw typename. SetCol and GetNodeType later use that exact
            ' text as a key and a case label.
            PNode.Nodes.Add(ds.Tables(0).Rows(m)("typename"))
        Next
    End Sub
     
    ''' <summary>
    ''' Last highlighted node. It is reset to black on white when another node is clicked.
    ''' </summary>
    Dim oldNode As TreeNode = Nothing  '上次点击的节点
    ''' <summary>
    ''' Integer id of the view for which AllElemCol was last built. It starts at 0, so the first
    ''' click in a real view triggers a build.
    ''' </summary>
    Dim oldView As Integer = 0
    ''' <summary>
    ''' VB Collection of List(Of Element) keyed by child-node text, plus "未分类". A keyed lookup
    ''' returns the stored list itself, so calling Add on the result fills the list held in the
    ''' collection.
    ''' </summary>
    Dim AllElemCol As New Collection ' Collection存放构件信息

    ''' <summary>
    ''' Handles clicks on subtype nodes. It fills the type grid, highlights the node, and tells the
    ''' handler which groups to show. It regroups the view's elements when the view has changed,
    ''' raises "SetView", then raises the custom-button event for each matching navigation item.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Only second-level nodes act; clicks on group nodes are ignored.
        If e.Node.Level = 1 Then

            GetNodeType(e.Node)
            ' Any sketch or stair edit mode in Revit is cancelled before the view is changed.
            SendKeys()
            If oldNode IsNot Nothing Then
                oldNode.ForeColor = System.Drawing.Color.Black
                oldNode.BackColor = System.Drawing.Color.White
            End If
            e.Node.ForeColor = System.Drawing.Color.White
            e.Node.BackColor = System.Drawing.Color.FromArgb(51, 153, 255)
            oldNode = e.Node
            ' m_ShowElem is the list from setview_info plus the node's own text, so the clicked
            ' group is always among the shown ones.
            m_Handler.m_ShowElem = GetShowElem(e.Node.Text)
            m_Handler.m_SelNode = e.Node.Text
            ' The grouping below is redone only when the active view id differs from oldView.
            ' Another click in the same view reuses AllElemCol and updates only m_ShowElem and
            ' m_SelNode.
            If doc.ActiveView.Id.IntegerValue <> oldView Then
                ' A fresh collection and an emptied handler name list. SetCol refills both with
                ' the same keys in the same order.
                AllElemCol = New Collection() ' Collection存放构件信息
                m_Handler.m_AllNodeStr.Clear()
                SetCol()
                oldView = doc.ActiveView.Id.IntegerValue
                Dim level As Level = doc.ActiveView.GenLevel
                Dim curFloor As Level = Nothing
                If level IsNot Nothing Then
                    curFloor = RevitFloorClass.GetFloorLevel(doc, level, listProjectLevel)
                End If

                ' Unbounded defaults: when the view has no GenLevel, the box covers every height.
                Dim curFloorBelow As Double = -Double.MaxValue
                Dim curFloorUp As Double = Double.MaxValue
                If level IsNot Nothing Then
                    Dim LastFloorLevel As Element = Nothing
                    Dim nextFloorlevel As Element = Nothing
                    LastFloorLevel = RevitFloorClass.GetLastFloorLevel(doc, level)
                    nextFloorlevel = RevitFloorClass.GetNextFloorLevel(doc, level)
                    ' Band limits are the 立面 value of the level from GetLastFloorLevel minus 3000
                    ' mm, and of the level from GetNextFloorLevel plus 3000 mm, converted back to
                    ' Revit's internal feet at 304.8 mm per foot. For example, a lower level at 10
                    ' ft gives (3048 - 3000) / 304.8 ≈ 0.157 ft.
                    curFloorBelow = (RevitVersionClass.GetElemParameter(LastFloorLevel, "立面").AsDouble() * 304.8 - 3000) / 304.8
                    curFloorUp = (RevitVersionClass.GetElemParameter(nextFloorlevel, "立面").AsDouble() * 304.8 + 3000) / 304.8
                End If


                ' The box is unbounded in X and Y, so only the vertical band limits which elements
                ' come back.
                Dim minXYZ As XYZ = New XYZ(-Double.MaxValue, -Double.MaxValue, curFloorBelow)
                Dim maxXYz As XYZ = New XYZ(Double.MaxValue, Double.MaxValue, curFloorUp)
                Dim box As BoundingBoxXYZ = New BoundingBoxXYZ()
                box.Min = minXYZ
                box.Max = maxXYz

                Dim allElements As List(Of Element) = RevitIntersectClass.GetElementByBox(doc, box).ToList

                For Each elem As Element In allElements

                    ' Elements without a category go to "未分类" first, because the steps below read
                    ' Category.Id.
                    If elem.Category Is Nothing Then
                        AllElemCol("未分类").Add(elem)
                        Continue For
                    End If
                    ' Import instances are skipped by matching the runtime type name.
                    If elem.GetType().ToString() = "Autodesk.Revit.DB.ImportInstance" Then
                        Continue For
                    End If

                    If mqElems.Contains(elem.Category.Id.IntegerValue) Then
                        Continue For
                    End If

                    ' The 构件类型 property value names the group key. An empty value means the
                    ' element has no group.
                    Dim strCpttype As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", doc)
                    If strCpttype = "" Then
                        ' Unlabelled elements in these category ids are ignored. Every other
                        ' unlabelled element goes to "未分类".
                        Select Case elem.Category.Id.IntegerValue
                            Case -2000530, -2000480, -2000260, -2000162, -2000161, -2000160, -2000066, -2000220
                                Continue For
                            Case Else
                                AllElemCol("未分类").Add(elem)
                        End Select
                    Else

                        ' The floor check runs only when the view has a level. Otherwise every
                        ' labelled element goes straight to its key.
                        If Not level Is Nothing Then
                            Dim lastFloorElemLevel As Element = Nothing
                            Dim lastFloorLevel As Element = Nothing
                            ' For LastLevelStr types the compared floor is GetLastFloorLevel of
                            ' the element's resolved level; for other types it is the resolved
                            ' level itself. A Nothing result from the helper skips the check, and
                            ' the element keeps its key.
                            If LastLevelStr.Contains(strCpttype) Then
                                lastFloorElemLevel = RevitFloorClass.GetElemenetElevation(doc, elem, allLevel, listProjectLevel)
                                lastFloorLevel = RevitFloorClass.GetLastFloorLevel(doc, lastFloorElemLevel, listProjectLevel)
                                If Not lastFloorLevel Is Nothing AndAlso lastFloorLevel.Id.IntegerValue <> curFloor.Id.IntegerValue Then
                                    AllElemCol("未分类").Add(elem)
                                    Continue For
                                End If
                            Else
                                lastFloorElemLevel = RevitFloorClass.GetElemenetElevation(doc, elem, allLevel, listProjectLevel)
                                If Not lastFloorElemLevel Is Nothing AndAlso lastFloorElemLevel.Id.IntegerValue <> curFloor.Id.IntegerValue Then
                                    AllElemCol("未分类").Add(elem)
                                    Continue For
                                End If
                            End If
                        End If
                        ' A key exists only when some tree child carries that text. Labels without
                        ' a node fall back to "未分类".
                        If AllElemCol.Contains(strCpttype) Then
                            Dim allStrElems As List(Of Element) = AllElemCol(strCpttype)
                            allStrElems.Add(elem)
                        Else
                            AllElemCol("未分类").Add(elem)
                        End If
                    End If
                Next

                ' Grids and reference planes are taken from the whole document, not limited to the
                ' height band.
                AllElemCol("轴网").AddRange(
                    New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_Grids) _
                    .ToElements())

                AllElemCol("参照平面").AddRange(New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_ReferenceLines) _
                    .ToElements())
                ' Under the "房间" key the list gathers rooms, doors, windows and stairs from the
                ' whole document. The key exists only when SetCol found a "房间" child, which
                ' InitTreeView adds under "装饰".
                Dim allRoom As List(Of Element) = AllElemCol("房间")
                allRoom.AddRange(New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_Rooms) _
                    .ToElements())
                allRoom.AddRange(New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_Doors) _
                    .ToElements())

                allRoom.AddRange(New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_Windows) _
                    .ToElements())
                allRoom.AddRange(New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_Stairs) _
                    .ToElements())

            End If

            ' The collection is handed over on every click, rebuilt or not, together with the
            ' "SetView" request.
            m_Handler.m_AllElem = AllElemCol
            m_Handler.m_FuncName = "SetView"
            m_ExEvent.Raise()
            Dim aa As NavigationOperation.Common.NavigationItem = Nothing '定义一个导航树模块的导航项
            ' Each navigation item child whose Text equals the clicked node's text is passed to
            ' NodeAddBtnEvent, and exExe is raised once per match. With no match, that event is
            ' not raised.
            For li As Integer = 0 To _NavFeatManage.NavigationItemList.Count - 1  '遍历所有导航树节点组
                For Each _NavItem As NavigationOperation.Common.NavigationItem In _NavFeatManage.NavigationItemList.Item(li).Childrens
                    If (_NavItem.Text = e.Node.Text) Then  '导航树节点组的子节点文字与导航树节点文字一样则赋值，主要用于添加自定义按钮
                        Me.NodeAddBtnEvent.SelectNavgItem = _NavItem '获取导航树中选中的导航项
                        exExe.Raise()
                    End If
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns the names to display for a node: the comma-separated ShowName of the first
    ''' setview_info row whose TypeName equals str, followed by str itself. For example, ShowName
    ''' "A,B" for node "X" gives A, B, X. With no row the result is just X.
    ''' </summary>
    Public Function GetShowElem(ByVal str As String) As List(Of String)
        Dim strShowElem As New List(Of String)
        Dim strSql As String = "Select * from setview_info where TypeName =?"
        Dim ds As New DataSet
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(str, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, Nothing)
        If ds.Tables(0).Rows.Count > 0 Then
            Dim dr As DataRow = ds.Tables(0).Rows(0)
            Dim strShowname As String = dr("ShowName").ToString
            strShowElem = Split(strShowname, ",").ToList
        End If
        ' The queried name is appended last even when ShowName already contains it.
        strShowElem.Add(str)
        Return strShowElem
    End Function
    ''' <summary>
    ''' Creates one empty list per second-level node, keyed by its text, plus "未分类", and mirrors the
    ''' same names into m_AllNodeStr. Collection keys must be unique, so child texts must not repeat
    ''' across groups.
    ''' </summary>
    Private Sub SetCol()
        For Each node As TreeNode In TreeView1.Nodes
            For Each subnode As TreeNode In node.Nodes
                Me.AllElemCol.Add(New List(Of Element)(), subnode.Text)
                m_Handler.m_AllNodeStr.Add(subnode.Text)
            Next
        Next
        ' Catch-all key that NodeMouseClick uses for anything it cannot place.
        Me.AllElemCol.Add(New List(Of Element)(), "未分类")
        m_Handler.m_AllNodeStr.Add("未分类")

    End Sub

    ''' <summary>
    ''' Fills the grid with the types for node's text. It starts with the distinct types of the
    ''' instances that GetElementByClassName returns. It then adds types from the matching
    ''' categories whose 构件类型 is blank or equals the node text. "房间" instead lists room names and
    ''' returns early.
    ''' </summary>
    Private Sub GetNodeType(ByVal node As TreeNode)

        ' Types already used by placed elements come first, so they lead the grid.
        Dim elems As IList(Of Element) = GetRevitElementClass.GetElementByClassName(doc, node.Text)
        Dim typeIDs As List(Of ElementId) = New List(Of ElementId)()
        For Each elem As Element In elems
            Dim typeID As ElementId = elem.GetTypeId()
            ' An IntegerValue of -1 is the invalid id that elements without a type return; those
            ' ids and repeats are skipped.
            If typeID IsNot Nothing _
                AndAlso typeID.IntegerValue <> -1 _
                AndAlso Not typeIDs.Contains(typeID) Then
                typeIDs.Add(typeID)
            End If
        Next
        Dim elemtypes As List(Of Element) = New List(Of Element)
        For Each elemtypeid As ElementId In typeIDs
            elemtypes.Add(doc.GetElement(elemtypeid))
        Next
        Dim ss As String = node.Text
        Select Case ss
            ' Column subtypes look in both structural and architectural column family symbols.
            Case "墙柱", "构造柱", "框架柱", "砌体柱"
                Dim c As New FilteredElementCollector(doc)
                c.OfClass(GetType(FamilySymbol))
                c.OfCategory(BuiltInCategory.OST_StructuralColumns)
                Dim e As New FilteredElementCollector(doc)
                e.OfClass(GetType(FamilySymbol))
                e.OfCategory(BuiltInCategory.OST_Columns)

                Dim col As IList(Of Element) = c.ToElements()
                Dim col1 As IList(Of Element) = e.ToElements()
                For Each item As Element In col
                    ' An unplaced type joins the list only when its 构件类型 is blank or equals the
                    ' node text. Recording its id in typeIDs stops it from appearing again from
                    ' another collector.
                    If Not typeIDs.Contains(item.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(item, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(item)
                            typeIDs.Add(item.Id)
                        End If

                    End If
                Next
                For Each item As Element In col1
                    If Not typeIDs.Contains(item.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(item, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(item)
                            typeIDs.Add(item.Id)
                        End If

                    End If
                Next
            ' Wall-based subtypes, including finishes and waterproofing, all draw from WallType in
            ' the Walls category.
            Case "砌体内墙", "砌体外墙", "砼外墙", "砼内墙", "砖基础", "栏板", "栏杆", "幕墙", "间壁墙", "虚墙", "侧壁防水", "砖模", "砖墙保温", _
                  "砼墙保温", "梁保温", "柱保温", "外墙防水", "内墙面", "独立柱面", "外墙面", "梁侧装饰", "踢脚线", "墙裙", "外墙脚手架"
                Dim c1 As New FilteredElementCollector(doc)
                c1.OfClass(GetType(WallType))
                c1.OfCategory(BuiltInCategory.OST_Walls)
                Dim col1 As IList(Of Element) = c1.ToElements()
                For Each itemt1 As Element In col1
                    If Not typeIDs.Contains(itemt1.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt1, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt1)
                            typeIDs.Add(itemt1.Id)
                        End If

                    End If

                Next
            Case "门"
                Dim c2 As New FilteredElementCollector(doc)
                c2.OfClass(GetType(FamilySymbol))
                c2.OfCategory(BuiltInCategory.OST_Doors)
                Dim col2 As IList(Of Element) = c2.ToElements()
                For Each itemt2 As Element In col2

                    If Not typeIDs.Contains(itemt2.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt2, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt2)
                            typeIDs.Add(itemt2.Id)
                        End If

                    End If
                Next
            Case "窗", "飘窗", "转角飘窗", "门联窗"
                Dim c3 As New FilteredElementCollector(doc)
                c3.OfClass(GetType(FamilySymbol))
                c3.OfCategory(BuiltInCategory.OST_Windows)

                Dim col3 As IList(Of Element) = c3.ToElements()
                For Each itemt3 As Element In col3
                    If Not typeIDs.Contains(itemt3.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt3, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt3)
                            typeIDs.Add(itemt3.Id)
                        End If

                    End If
                Next

            Case "轴网"
                Dim c4 As New FilteredElementCollector(doc)
                c4.OfClass(GetType(GridType))
                c4.OfCategory(BuiltInCategory.OST_Grids)
                Dim col4 As IList(Of Element) = c4.ToElements()
                For Each itemt4 As Element In col4
                    If Not typeIDs.Contains(itemt4.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt4, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt4)
                            typeIDs.Add(itemt4.Id)
                        End If

                    End If
                Next
            ' Beam-like subtypes, including some foundation and trim items, draw from structural
            ' framing family symbols.
            Case "框架梁", "独立梁", "次梁", "连梁", "暗梁", "楼梯梁", "梁加腋", "圈梁", "反梁", "过梁", "窗台", "基础梁", "条形基础(桩承台)", "地沟", "腰线", "挑檐天沟"
                Dim c5 As New FilteredElementCollector(doc)
                c5.OfClass(GetType(FamilySymbol))
                c5.OfCategory(BuiltInCategory.OST_StructuralFraming)
                Dim col5 As IList(Of Element) = c5.ToElements()
                For Each itemt5 As Element In col5
                    If Not typeIDs.Contains(itemt5.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt5, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt5)
                            typeIDs.Add(itemt5.Id)
                        End If

                    End If
                Next

            ' Slab-like subtypes draw from FloorType in the Floors category. "筏板基础" and "垫层" use
            ' FloorType in the foundation category instead.
            Case "现浇板", "底板防水", "上口防水", "楼地面", "天棚", "雨篷", "空调板"
                Dim c6 As New FilteredElementCollector(doc)
                c6.OfClass(GetType(FloorType))
                c6.OfCategory(BuiltInCategory.OST_Floors)
                Dim col6 As IList(Of Element) = c6.ToElements()
                For Each itemt6 As Element In col6
                    If Not typeIDs.Contains(itemt6.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt6, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt6)
                            typeIDs.Add(itemt6.Id)
                        End If

                    End If
                Next
            Case "楼梯", "梯段"
                Dim c7 As New FilteredElementCollector(doc)
                c7.OfClass(GetType(ElementType))
                c7.OfCategory(BuiltInCategory.OST_Stairs)
                Dim col7 As IList(Of Element) = c7.ToElements()
                For Each itemt7 As Element In col7
                    If Not typeIDs.Contains(itemt7.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt7, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt7)
                            typeIDs.Add(itemt7.Id)
                        End If

                    End If
                Next
            Case "筏板基础", "垫层"
                Dim c8 As New FilteredElementCollector(doc)
                c8.OfClass(GetType(FloorType))
                c8.OfCategory(BuiltInCategory.OST_StructuralFoundation)
                Dim col8 As IList(Of Element) = c8.ToElements()
                For Each itemt8 As Element In col8
                    If Not typeIDs.Contains(itemt8.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt8, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt8)
                            typeIDs.Add(itemt8.Id)
                        End If

                    End If
                Next
            Case "坡道"
                Dim c9 As New FilteredElementCollector(doc)
                c9.OfClass(GetType(ElementType))
                c9.OfCategory(BuiltInCategory.OST_Ramps)
                Dim col9 As IList(Of Element) = c9.ToElements()
                For Each itemt9 As Element In col9
                    If Not typeIDs.Contains(itemt9.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt9, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt9)
                            typeIDs.Add(itemt9.Id)
                        End If

                    End If
                Next
            Case "散水", "泛水"
                Dim c10 As New FilteredElementCollector(doc)
                c10.OfClass(GetType(ElementType))
                c10.OfCategory(CType(-2000181, BuiltInCategory))
                Dim col10 As IList(Of Element) = c10.ToElements()
                For Each itemt10 As Element In col10
                    If Not typeIDs.Contains(itemt10.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt10, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt10)
                            typeIDs.Add(itemt10.Id)
                        End If

                    End If
                Next
            Case "栏杆扶手"
                Dim c11 As New FilteredElementCollector(doc)
                c11.OfClass(GetType(ElementType))
                c11.OfCategory(BuiltInCategory.OST_StairsRailing)
                Dim col11 As IList(Of Element) = c11.ToElements()
                For Each itemt11 As Element In col11
                    If Not typeIDs.Contains(itemt11.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt11, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt11)
                            typeIDs.Add(itemt11.Id)
                        End If

                    End If
                Next
            ' "台阶" merges three sources in order: slab edge types, generic model symbols, then
            ' structural framing symbols, with typeIDs keeping the union free of repeats.
            Case "台阶"
                Dim c12 As New FilteredElementCollector(doc)
                c12.OfClass(GetType(SlabEdgeType))
                c12.OfCategory(CType(-2001392, BuiltInCategory))
                Dim col12 As IList(Of Element) = c12.ToElements()
                Dim c13 As New FilteredElementCollector(doc)
                c13.OfClass(GetType(FamilySymbol))
                c13.OfCategory(BuiltInCategory.OST_GenericModel)
                Dim col13 As IList(Of Element) = c13.ToElements()
                Dim c14 As New FilteredElementCollector(doc)
                c14.OfClass(GetType(FamilySymbol))
                c14.OfCategory(BuiltInCategory.OST_StructuralFraming)
                Dim col14 As IList(Of Element) = c14.ToElements()
                For Each itemt12 As Element In col12
                    If Not typeIDs.Contains(itemt12.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt12, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt12)
                            typeIDs.Add(itemt12.Id)
                        End If
                    End If
                Next
                For Each itemt13 As Element In col13
                    If Not typeIDs.Contains(itemt13.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt13, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt13)
                            typeIDs.Add(itemt13.Id)
                        End If

                    End If
                Next
                For Each itemt14 As Element In col14
                    If Not typeIDs.Contains(itemt14.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt14, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt14)
                            typeIDs.Add(itemt14.Id)
                        End If

                    End If
                Next
                m_Handler.m_FuncName = ""
            Case "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩", "独立基础(桩承台)", "设备基础", "独立基础", "柱墩"
                Dim c15 As New FilteredElementCollector(doc)
                c15.OfClass(GetType(FamilySymbol))
                c15.OfCategory(BuiltInCategory.OST_StructuralFoundation)
                Dim col15 As IList(Of Element) = c15.ToElements()
                For Each itemt15 As Element In col15
                    If Not typeIDs.Contains(itemt15.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt15, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt15)
                            typeIDs.Add(itemt15.Id)
                        End If

                    End If
                Next

            Case "点构件", "线构件", "面构件", "体构件", "柱帽"
                Dim c16 As New FilteredElementCollector(doc)
                c16.OfClass(GetType(FamilySymbol))
                c16.OfCategory(BuiltInCategory.OST_GenericModel)
                Dim col16 As IList(Of Element) = c16.ToElements()
                For Each itemt16 As Element In col16
                    If Not typeIDs.Contains(itemt16.Id) Then
                        Dim strCpttype As String = RevitDBOClass.GetPropertyValue(itemt16, "构件类型", doc)
                        If strCpttype = "" OrElse strCpttype = node.Text Then
                            elemtypes.Add(itemt16)
                            typeIDs.Add(itemt16.Id)
                        End If

                    End If
                Next
            ' Rooms have no types, so the grid lists room names from GeometryClass.GetRoomNames
            ' instead.
            Case "房间"
                Dim setRoom As List(Of String) = ComponentFunctionLib.GeometryClass.GetRoomNames(doc, True)
                ' With no rooms, a single placeholder row named "房间" keeps the grid and m_TypeName
                ' non-empty.
                If setRoom.Count = 0 Then
                    setRoom.Add("房间")
                End If
                Me.DataGridView1.Rows.Clear()
                For i As Integer = 0 To setRoom.Count - 1
                    Me.DataGridView1.Rows.Insert(i)
                    ' Column 0 holds "0" rather than an id, matching the ElementId(0) handed to
                    ' the handler below.
                    Me.DataGridView1.Rows(i).Cells(0).Value = "0"
                    Me.DataGridView1.Rows(i).Cells(1).Value = setRoom(i)
                    Me.DataGridView1.Rows(i).Cells(1).ToolTipText = ""
                    Me.DataGridView1.Rows(i).Cells(3).Value = ""
                Next
                Me.m_Handler.m_elemid = New ElementId(0)
                Me.m_Handler.m_TypeName = setRoom(0)
                ' Returns before the shared Rows.Clear and ShowDgv, which would wipe the room
                ' rows.
                Exit Sub
            ' Only unmatched names make the grid and Button3 visible; the named cases leave
            ' visibility as it was.
            Case Else
                Me.DataGridView1.Visible = True
                Me.Button3.Visible = True
        End Select
        Me.DataGridView1.Rows.Clear()
        ShowDgv(elemtypes)
    End Sub

    ''' <summary>
    ''' Writes one row per element: column 0 holds the ElementId, column 1 the name with the family
    ''' name as tooltip, and column 3 the family name. The first row is preset in the handler as the
    ''' default type.
    ''' </summary>
    Private Sub ShowDgv(ByVal elems As List(Of Element))
        For i As Integer = 0 To elems.Count - 1
            Me.DataGridView1.Rows.Insert(i)
            Me.DataGridView1.Rows(i).Cells(0).Value = elems(i).Id
            Me.DataGridView1.Rows(i).Cells(1).Value = elems(i).Name
            Me.DataGridView1.Rows(i).Cells(1).ToolTipText = "族名称：" & elems(i).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
            Me.DataGridView1.Rows(i).Cells(3).Value = elems(i).Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()
        Next

        If elems.Count > 0 Then
            ' An ElementId's ToString gives its integer value. The assignment converts that string
            ' to Integer, and a new ElementId is built from it.
            Dim val As Integer = Me.DataGridView1.Rows(0).Cells(0).Value.ToString()
            Dim eid As ElementId = New ElementId(val)
            Me.m_Handler.m_elemid = eid
            Me.m_Handler.m_TypeName = Me.DataGridView1.Rows(0).Cells(1).Value.ToString()
        Else
            ' An empty grid clears m_elemid, so the handler receives no default type.
            Me.m_Handler.m_elemid = Nothing
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.TreeView1.ExpandAll()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.TreeView1.CollapseAll()
    End Sub

    ''' <summary>
    ''' Asks the handler to edit the type in the first selected row, using the id stored in column
    ''' 0.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.DataGridView1.SelectedRows.Count < 1 Then
            Exit Sub
        End If
        Dim val As Integer = Me.DataGridView1.SelectedRows(0).Cells(0).Value.ToString()
        Dim eid As ElementId = New ElementId(val)
        Me.m_Handler.m_selectid = eid
        Me.m_Handler.m_FuncName = "编辑类型"
        Me.m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' A click on a type row arms the handler to create an element of that type under the "Create"
    ''' request.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Header clicks come with RowIndex -1 and are ignored, as are clicks on an empty grid.
        If Me.DataGridView1.Rows.Count = 0 OrElse e.RowIndex < 0 Then
            Exit Sub
        End If
        ' Clearing b lets the next init call run its setup again.
        b = False
        Dim val As Integer = Me.DataGridView1.Rows(e.RowIndex).Cells(0).Value.ToString()
        Dim eid As ElementId = New ElementId(val)
        ' Cancels any edit mode in Revit before the create request is raised.
        SendKeys()
        Me.m_Handler.m_elemid = eid
        Me.m_Handler.m_FuncName = "Create"
        Me.m_Handler.m_TypeName = Me.DataGridView1.Rows(e.RowIndex).Cells(1).Value.ToString()
        Me.m_ExEvent.Raise()


    End Sub
    ''' <summary>
    ''' Win32 key simulation: dwFlags 0 presses the key and 2 releases it.
    ''' </summary>
    Friend Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Keys, ByVal bScan As Byte, ByVal dwFlags As Int32, ByVal dwExtraInfo As Int32)
    ''' <summary>
    ''' Brings Revit's window forward and sends two Escape presses. Then, if the Modify panel bar
    ''' shows a sketch finish/cancel panel, it clicks that panel's "取消编辑模式" button; otherwise it
    ''' clicks the same-named button in the stair edit mode panel. When no panel is found, only the
    ''' Escapes are sent.
    ''' </summary>
    Public Sub SendKeys()
        ' Handle of Revit's application window, taken from ComponentManager.
        Dim fHwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetForegroundWindow(fHwnd)
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
        ' Searches only direct children of Host, so the ribbon layout must match this nesting for
        ' the buttons to be found.
        Dim cCdt As New AndCondition(New PropertyCondition(AutomationElement.AutomationIdProperty, "Modify_PanelBarScrollViewer"), New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Custom))
        Dim Condition1 As AutomationElement = Host.FindFirst(TreeScope.Children, cCdt)
        If Not Condition1 Is Nothing Then
            If Not revit Is Nothing Then
                Dim cCdt2 As New AndCondition(New PropertyCondition(AutomationElement.AutomationIdProperty, "sketch_finish_cancel_shr"), New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Custom))
                Dim condition2 As AutomationElement = Condition1.FindFirst(TreeScope.Children, cCdt2)
                ' The sketch panel takes precedence; the stair edit panel is checked only when no
                ' sketch panel is present.
                If Not condition2 Is Nothing Then
                    Dim cCdt3 As New AndCondition(New PropertyCondition(AutomationElement.AutomationIdProperty, "ID_CANCEL_SKETCH_RibbonItemControl"), New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Custom))
                    Dim condition3 As AutomationElement = condition2.FindFirst(TreeScope.Children, cCdt3)
                    Dim cCdt_4 As New AndCondition(New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Button), New PropertyCondition(AutomationElement.NameProperty, "取消编辑模式"))
                    Dim button As AutomationElement = condition3.FindFirst(TreeScope.Children, cCdt_4)
                    InvokePatternBtn(button)
                Else
                    Dim cCdt_5 As New AndCondition(New PropertyCondition(AutomationElement.AutomationIdProperty, "SRC_stairseditmode_shr"), New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Custom))
                    Dim condition5 As AutomationElement = Condition1.FindFirst(TreeScope.Children, cCdt_5)
                    If Not condition5 Is Nothing Then
                        Dim cCdt_Button2 As New AndCondition(New PropertyCondition(AutomationElement.AutomationIdProperty, "ID_STAIRSEDITMODE_QUIT_RibbonItemControl"), New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Custom))
                        Dim button2 As AutomationElement = condition5.FindFirst(TreeScope.Children, cCdt_Button2)
                        Dim cCdt_revitButton As New AndCondition(New PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Button), New PropertyCondition(AutomationElement.NameProperty, "取消编辑模式"))
                        Dim revit_Button As AutomationElement = button2.FindFirst(TreeScope.Children, cCdt_revitButton)
                        InvokePatternBtn(revit_Button)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicks an automation button through its InvokePattern, as a user click would.
    ''' </summary>
    Public Sub InvokePatternBtn(ByVal patter As AutomationElement)
        Dim ipb As InvokePattern = patter.GetCurrentPattern(InvokePattern.Pattern)
        ipb.Invoke()
    End Sub
    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
    End Sub
End Class
