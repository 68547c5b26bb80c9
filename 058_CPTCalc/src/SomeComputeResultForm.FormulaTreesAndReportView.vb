' Fills and drives the form's result trees: it copies a DevExpress TreeList into a TreeListView,
' loads component results when a node in the Treezdy tree is clicked, and fills formula-tree
' levels on demand when a node is expanded. Double-clicking a level-3 formula row passes the
' element id in column 6 to the active Revit view. The report button checks that the tree for the
' current tab has rows before handing all four trees to SomeDataExport. On a tab change, the two
' quantity trees load only on their first visit, guarded by load flags. The "first" flags make
' each view's DataInsert run only once.
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports System.Drawing.Printing
Imports System.Drawing
Imports ReportCommonLib
Imports ReportCommonLib.ViewClass
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports DevExpress.XtraTreeList.Nodes
Imports ComponentLib
Imports ComponentLib.ComponentClass
Imports CptLib
Imports ComponentProper
Imports DevExpress.XtraTreeList
Imports CommLib
Imports RevitLib.RevitClass
Imports PubFunc.PubFuncClass
Imports devCom = DevExpress.XtraTreeList.Columns
Imports Func.resultFunc
Imports SqlDB.SqlDB
Imports Func.Func
Imports FuncCl = Func.Func.ClassParameter
Imports PubFunc
Imports TJReportData
Imports System.Data.SqlClient
Imports ComponentProper.ComponentDataManageClass
Imports BaseControlLib.MessageComponet
Imports BaseControlLib.Tree
Imports CadLib.CadImport
Imports LockClass
Imports ElevationLib
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.Data
Imports BaseControlLib.Enum

Partial Public Class SomeComputeResultForm
    Inherits System.Windows.Forms.Form

#Region "字段"
#End Region

#Region "控件"
#End Region
#Region "treelist转TREEVIEW"
    ''' <summary>
    ''' Builds a new TreeListView from the top-level nodes, then recurses into children. Because
    ''' tree is ByRef and replaced at once, the caller always gets a fresh view, which stays empty
    ''' when treelist is Nothing. SortOrder None keeps the source node order.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(treelist As DevExpress.XtraTreeList.TreeList, ByRef tree As TreeListView)
        tree = New TreeListView
        tree.Items.SortOrder = System.Windows.Forms.SortOrder.None
        If treelist Is Nothing = False Then
            For i As Integer = 0 To treelist.Nodes.Count - 1
                Dim node As TreeListNode = treelist.Nodes.Item(i)
                Dim text As String = ""
                ' Column 0 becomes the item text and columns 1 to 6 become sub-items, with a
                ' Nothing cell turned into an empty string. A row ("A", Nothing, 3, ...) therefore
                ' gives text "A", then sub-items "" and "3". Any column past 6 is dropped.
                If node(0) Is Nothing Then
                    text = ""
                Else
                    text = node(0)
                End If
                Dim item As New TreeListViewItem(text)
                If node(1) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(1))
                End If
                If node(2) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(2))
                End If
                If node(3) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(3))
                End If
                If node(4) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(4))
                End If
                If node(5) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(5))
                End If
                If node(6) Is Nothing Then
                    item.SubItems.Add("")
                Else
                    item.SubItems.Add(node(6))
                End If

                tree.Items.Add(item)
                ' Children are added only after the parent item is in the view, so each branch
                ' hangs under its own copied item.
                For j As Integer = 0 To node.Nodes.Count - 1
                    NodeTransTreeListViewItem(node.Nodes(j), item)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies one node's columns 0 to 6, using the same Nothing-to-empty rule as the top level, and
    ''' appends the result under reitem. It then calls itself for each child, so the recursion is as
    ''' deep as the source tree. reitem is ByRef but is never reassigned.
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(ByVal node As TreeListNode, ByRef reitem As TreeListViewItem)
        Dim text As String = ""
        If node(0) Is Nothing Then
            text = ""
        Else
            text = node(0)
        End If
        Dim item As New TreeListViewItem(text)
        If node(1) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(1))
        End If
        If node(2) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(2))
        End If
        If node(3) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(3))
        End If
        If node(4) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(4))
        End If
        If node(5) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(5))
        End If
        If node(6) Is Nothing Then
            item.SubItems.Add("")
        Else
            item.SubItems.Add(node(6))
        End If

        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            For i As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItem(node.Nodes(i), item)
            Next
        End If
    End Sub

#End Region

#Region "构件树点击选中"

    ''' <summary>
    ''' On tab 2 the clicked node becomes Treezdy's selection; otherwise the same node is assigned
    ''' to TreeGouJian. Treezdy's selection is set again after Selectzdy, so the clicked node ends
    ''' up selected whichever tab is shown.
    ''' </summary>
    Private Sub tvItemType_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Treezdy.NodeMouseClick
        If Me.TabQDItem.SelectedIndex = 2 Then
            Treezdy.SelectedNode = e.Node
        Else
            TreeGouJian.SelectedNode = e.Node
        End If
        Selectzdy(e.Node)
        Treezdy.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' Clears the highlight on every root, hands roots with children to SetColor, and marks the
    ''' chosen node SkyBlue. It then collects the class names for that node and asks zdyviewObj for
    ''' their component results.
    ''' </summary>
    Private Sub Selectzdy(ByVal node As TreeNode)
        For i As Integer = 0 To Me.Treezdy.Nodes.Count - 1
            Dim rootNode As TreeNode = Me.Treezdy.Nodes.Item(i)
            rootNode.BackColor = System.Drawing.Color.White
            ' A nonzero child count converts to True here, so leaf roots are skipped.
            If rootNode.Nodes.Count Then
                SetColor(rootNode)
            End If
        Next

        Dim classNames() As String = Nothing
        Dim sn As TreeNode
        sn = node
        sn.BackColor = System.Drawing.Color.SkyBlue

        ' A leaf gives a one-element array with its own text, so clicking leaf "X" yields {"X"}.
        ' For a branch node, AddClassName fills the array instead.
        If sn.Nodes.Count = 0 Then
            ReDim Preserve classNames(0)
            classNames(0) = sn.Text
        Else
            ' '是根节点或子根节点 ' '不包含叶子节点
            AddClassName(sn, classNames)
        End If

        '启动时显示加载状态
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在加载数据......")
        ' All loading runs inside Try so the marquee started above is closed in Finally even if a
        ' view call throws. When mode is not 0, only the marquee opens and closes.
        Try
            If mode = 0 Then
                ' zdyviewObj is built once and reused on later clicks. m_isQDRule picks the
                ' quantity column set swlQDResultCol or swlResultCol. The other column sets passed
                ' to init are the same in both modes.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New GjView()
                    zdyviewObj.allCol = gjswlCol
                    If m_isQDRule = True Then
                        '编号规则模式
                        zdyviewObj.init(TreezdyFormula, swlQDResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)

                    Else
                        '抽筋规则模式
                        zdyviewObj.init(TreezdyFormula, swlResultCol, Nothing, Nothing, Nothing, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                    End If
                    ' DataInsert runs only when the view is first created and isswlGJFirst is
                    ' still True. Clearing the flag stops a second insert.
                    If Me.isswlGJFirst = True Then
                        zdyviewObj.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                        Me.isswlGJFirst = False
                    End If
                End If

                zdyviewObj.GetGoujianResult(classNames, True, False, False, True, "")

            End If
        Finally
            MarqueeProgress.close()
        End Try

    End Sub

    ''' <summary>
    ''' Levels 0 to 2 are filled just before they expand. Level-3 rows have no branch here, so they
    ''' are the deepest level this handler loads. Nothing is loaded while the tree has no Selection
    ''' object.
    ''' </summary>
    Private Sub TreezdyFormula_BeforeExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles TreezdyFormula.BeforeExpand
        If TreezdyFormula.Selection Is Nothing Then
            Exit Sub
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
        Select Case node.Level
            Case 0
                '加载计算面板第一层节点
                zdyviewObj.LoadNodeLeve1(node)
            Case 1
                '加载计算面板第二层节点
                zdyviewObj.LoadNodeLeve2(node)
            Case 2
                '加载计算面板第三层节点
                zdyviewObj.LoadNodeLeve3(node)
        End Select
    End Sub
    ''' <summary>
    ''' Acts only on a level-3 row whose columns 5 and 6 both hold values. Column 6 is read as the
    ''' element id and column 5 as a row number. Both must be integer text for the CInt conversions.
    ''' An id that is blank or equal to UIConstants.GetNo does nothing.
    ''' </summary>
    Private Sub TreezdyFormula_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreezdyFormula.DoubleClick
        If TreezdyFormula.Selection Is Nothing OrElse TreezdyFormula.Selection.Count = 0 Then
            Exit Sub
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = TreezdyFormula.Selection(0)
        If node Is Nothing = False AndAlso node.Level = 3 AndAlso node(5) Is Nothing = False AndAlso node(6) Is Nothing = False Then
            Dim rowno As String = node(5)
            Dim id As String = node(6)
            Dim Geid As Integer = 0
            If Trim(id) <> "" AndAlso Trim(id) <> UIConstants.GetNo Then
                Dim rev As Integer = CInt(rowno)
                Geid = CInt(id)
                ShowElementsCenterAndHighlight(m_commandData.Application.ActiveUIDocument, Geid)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same rule as the Treezdy double-click: only a level-3 row with values in columns 5 and 6 and
    ''' a usable id in column 6 leads to the element being shown.
    ''' </summary>
    Private Sub TreeGJFormula_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeGJFormula.DoubleClick
        If TreeGJFormula.Selection Is Nothing OrElse TreeGJFormula.Selection.Count = 0 Then
            Exit Sub
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeGJFormula.Selection(0)
        If node Is Nothing = False AndAlso node.Level = 3 AndAlso node(5) Is Nothing = False AndAlso node(6) Is Nothing = False Then
            Dim rowno As String = node(5)
            Dim id As String = node(6)
            Dim Geid As Integer = 0
            If Trim(id) <> "" AndAlso Trim(id) <> UIConstants.GetNo Then
                Dim rev As Integer = CInt(rowno)
                Geid = CInt(id)
                ShowElementsCenterAndHighlight(m_commandData.Application.ActiveUIDocument, Geid)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ids of zero or less are ignored. For a positive id the element is looked up in the active
    ''' document and passed to CenterInView. Any exception there, for example when the element can
    ''' no longer be found, shows the component-deleted prompt instead of an error.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal fid As Integer)
        If fid > 0 Then
            Dim id As New Autodesk.Revit.DB.ElementId(fid)
            Dim ele As Autodesk.Revit.DB.Element = uiDoc.Document.GetElement(id)
            Try

                CenterInView(uiDoc, ele)
            Catch ex As Exception
                Dim pro As New Prompt
                pro.ShowComponentDeletedMessage()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads levels 0 to 2 of TreeGJFormula on demand through gjviewObj, mirroring the Treezdy
    ''' formula tree.
    ''' </summary>
    Private Sub TreeGJFormula_BeforeExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles TreeGJFormula.BeforeExpand
        If TreeGJFormula.Selection Is Nothing Then
            Exit Sub
        End If
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
        Select Case node.Level
            Case 0
                '加载计算面板第一层节点
                gjviewObj.LoadNodeLeve1(node)
            Case 1
                '加载计算面板第二层节点
                gjviewObj.LoadNodeLeve2(node)
            Case 2
                '加载计算面板第三层节点
                gjviewObj.LoadNodeLeve3(node)
        End Select
    End Sub


#End Region

#Region "btn事件"
    Private Sub btnReportView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportView.Click
        ' The export runs when CheckGreen returns True or CaclTJCheckDog equals 1; otherwise a
        ' prompt is shown instead.
        If CheckGreen() = True OrElse WELSAVIOLockClass.CaclTJCheckDog = 1 Then

            Dim isNoResult As Boolean = False
            ' The tab index picks the tree that must have rows: 0 TreeGJFormula, 1 TreeQdDeResult,
            ' 2 TreezdyFormula, 3 TreegclswlResult. Any other index leaves isNoResult False and
            ' goes on to export.
            Select Case TabQDItem.SelectedIndex
                Case 2
                    If TreezdyFormula.Nodes.Count = 0 Then
                        isNoResult = True
                    End If
                Case 3
                    If TreegclswlResult.Nodes.Count = 0 Then
                        isNoResult = True
                    End If
                Case 0
                    If TreeGJFormula.Nodes.Count = 0 Then
                        isNoResult = True
                    End If
                Case 1
                    If TreeQdDeResult.Nodes.Count = 0 Then
                        isNoResult = True
                    End If
            End Select

            If isNoResult = True Then
                MsgBox("当前视图无抽筋结果，请到详细页面进行一次计算查看!", 0, sys)
                Exit Sub
            End If
            ' All four trees are passed together with the tab index and itemIdx, so SomeDataExport
            ' receives the same data whichever tab is active.
            Dim instance As SomeDataExport = New SomeDataExport With {.TreeGJFormula = TreeGJFormula,
                                                                     .TreezdyFormula = TreezdyFormula,
                                                                     .TreegclswlResult = TreegclswlResult,
                                                                     .TreeQdDeResult = TreeQdDeResult,
                                                                    .index = Me.TabQDItem.SelectedIndex,
                                                                    .itemIdx = Me.itemIdx,
                                                                    .gjviewObj = gjviewObj,
                                                   .zdyviewObj = zdyviewObj}

            instance.Export()
        Else
            Dim prmt As New Prompt()
            prmt.ShowWithOutElementMessage(isNotShowSomeStudyMSG)
        End If

    End Sub


#End Region

#Region "选项卡切换"
    Private Sub TabQDItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabQDItem.SelectedIndexChanged
        ' An index of -1 means no tab is selected, and nothing happens.
        If TabQDItem.SelectedIndex <> -1 Then
            If Me.TabQDItem.SelectedIndex = 3 Then
                LoadGCLSWL()
            End If
            ' Tab 0 first reloads Treezdy from its first root, and only when both component trees
            ' have nodes. It then selects the first root of TreeGouJian through SelectGj, so both
            ' panels show results for their first root.
            If Me.TabQDItem.SelectedIndex = 0 AndAlso Me.TreeGouJian.Nodes.Count > 0 AndAlso Me.Treezdy.Nodes.Count > 0 Then
                Me.Selectzdy(Treezdy.Nodes(0))
                Treezdy.SelectedNode = Treezdy.Nodes(0)
            End If
            If Me.TabQDItem.SelectedIndex = 1 Then
                LoadGCLQDDE()
            End If
            If Me.TabQDItem.SelectedIndex = 0 AndAlso Me.TreeGouJian.Nodes.Count > 0 Then
                Me.SelectGj(TreeGouJian.Nodes(0))
                TreeGouJian.SelectedNode = TreeGouJian.Nodes(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the tab-3 quantity tree only once per form. The flag is set before the work starts,
    ''' so later visits skip loading even if this attempt threw. m_isQDRule picks the quantity
    ''' column set in the same way as Selectzdy.
    ''' </summary>
    Private Sub LoadGCLSWL()
        If SWLGCL_FBQDIsLoad = False Then

            SWLGCL_FBQDIsLoad = True
            MarqueeProgress.Start()
            Try
                MarqueeProgress.SetTipInfo("正在加载数据......")
                Dim fbQdObj As New FbQdView
                If m_isQDRule = True Then
                    fbQdObj.init(Me.TreegclswlResult, Me.swlQDResultCol, Me.sgqdkResultCol, Nothing)
                Else

                    fbQdObj.init(Me.TreegclswlResult, Me.swlResultCol, Me.sgqdkResultCol, Nothing)
                End If
                ' IsswlDORLETORFirst lets DataInsert run on the first build only.
                If Me.IsswlDORLETORFirst = True Then
                    fbQdObj.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                    Me.IsswlDORLETORFirst = False
                End If
                '生成工程量树
                fbQdObj.AddDORLETORTree(fbQdObj.list, True, True, False, False, True, "")
                ExpandNodesByLevel(1, TreegclswlResult)
            Finally
                MarqueeProgress.close()
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Builds the tab-1 list-and-quota tree only once per form. The rbtnBmcph value is read at that
    ''' moment, so changing it later does not rebuild the tree through this method.
    ''' </summary>
    Private Sub LoadGCLQDDE()
        If DORLETOR_FBQdDeIsLoad = False Then

            DORLETOR_FBQdDeIsLoad = True
            MarqueeProgress.Start()
            Try
                MarqueeProgress.SetTipInfo("正在加载数据......")

                Dim fbQdDeObj As New FbQdDeView
                fbQdDeObj.init(Me.TreeQdDeResult, Me.qdkResultCol, Me.DekResultCol, Me.sgqdkResultCol, Me.sgDekResultCol, Nothing, Nothing, Me.CsqdResultcol, Me.CsdeResultCol)
                ' isFbQdDEFirst lets DataInsert run on the first build only, as in the other
                ' views.
                If Me.isFbQdDEFirst = True Then
                    fbQdDeObj.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                    Me.isFbQdDEFirst = False
                End If
                '生成工程量树
                fbQdDeObj.AddDORLETORTree(fbQdDeObj.list, True, Me.rbtnBmcph.Checked, False, True, "")

                ExpandNodesByLevel(1, TreeQdDeResult)
            Finally


                MarqueeProgress.close()
            End Try
        End If

    End Sub


#End Region

End Class
