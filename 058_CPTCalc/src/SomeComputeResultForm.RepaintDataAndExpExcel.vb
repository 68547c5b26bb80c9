' Handles the result form's view options and its batch Excel export. The combine check box, the
' two Bmcp radio buttons and the two rule radio buttons each clear cached load state through
' InitData and then call RepaintData, which reloads only the tab selected in TabQDItem. These
' handlers always call InitData before RepaintData, so the reload starts from cleared flags. The
' export button first passes CheckGreen or the lock check. It then lets the user pick categories
' in a BatchExportForm and builds a fresh off-screen TreeList for each checked category, using one
' of two column layouts. GjView, FbQdDeView or FbQdView fills that list, and it goes to a single
' SomeBatchExport that is saved once at the end.
Imports System.Data.OleDb
Imports CPTCalc.Init
Imports System.Windows.Forms
Imports ComponentProper
Imports ComponentLib
Imports ReportCommonLib
Imports System.Data.SqlClient
Imports System.Math
Imports TJReportData
Imports Commonlib.CPublic
Imports ConstLib.Constant
Imports LockClass
Partial Public Class SomeComputeResultForm
    Inherits System.Windows.Forms.Form

    '报表共用

    Private Sub InitData()
        ' Sets every load flag back to False and every first-time flag back to True, so the next
        ' fill of each grid starts from the not-loaded state. Only the current tab's cached view
        ' object is dropped: gjviewObj on tab 0 and zdyviewObj on tab 2. Other tabs keep theirs.
        FbQdIsLoad = False
        FbQdDeIsload = False
        fbDeJJIsload = False
        CsQdIsload = False
        CsQdDeIsload = False
        CsDeJJIsload = False
        DORLETOR_FBQDIsLoad = False
        DORLETOR_FBQdDeIsLoad = False
        DORLETOR_CSQDIsload = False
        DORLETOR_CSQdDeIsload = False
        DORLETOR_FBDeIsload = False
        DORLETOR_CSDeIsload = False
        SWLGCL_FBQDIsLoad = False
        isGjFirst = True
        isFbQdFirst = True
        isFbQdDEFirst = True
        isFbDeFirst = True
        isCSQdFirst = True
        isCSQdDEFirst = True
        isCSDeFirst = True
        IsswlDORLETORFirst = True
        isswlGJFirst = True
        If TabQDItem.SelectedIndex = 0 Then
            gjviewObj = Nothing
        End If
        If TabQDItem.SelectedIndex = 2 Then
            zdyviewObj = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reloads only the selected tab: 0 is the component tree, 1 is LoadGCLQDDE, 2 is the custom
    ''' tree and 3 is LoadGCLSWL. On the two tree tabs, a missing or empty tree means nothing is
    ''' reloaded. Otherwise the first root is selected when no node is, and the current selection
    ''' goes to SelectGj or Selectzdy, so the grid refreshes the node that was already shown.
    ''' </summary>
    Private Sub RepaintData()
        If TabQDItem.SelectedIndex = 0 Then
            If Not TreeGouJian Is Nothing AndAlso TreeGouJian.Nodes.Count > 0 Then
                If TreeGouJian.SelectedNode Is Nothing Then
                    TreeGouJian.SelectedNode = TreeGouJian.Nodes(0)
                End If
                SelectGj(TreeGouJian.SelectedNode)
            End If
        Else
            If TabQDItem.SelectedIndex = 1 Then
                LoadGCLQDDE()
            End If
            If TabQDItem.SelectedIndex = 2 Then
                If Not Treezdy Is Nothing AndAlso Treezdy.Nodes.Count > 0 Then
                    If Treezdy.SelectedNode Is Nothing Then
                        Treezdy.SelectedNode = Treezdy.Nodes(0)
                    End If
                    Selectzdy(Treezdy.SelectedNode)
                End If
            ElseIf TabQDItem.SelectedIndex = 3 Then
                LoadGCLSWL()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any change to the combine option invalidates all loaded grids and rebuilds the visible tab.
    ''' The export later reads the same Checked value for every DataInsert call.
    ''' </summary>
    Private Sub chkGirderCombine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGirderCombine.CheckedChanged
        InitData()
        RepaintData()

    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged, so the pair is kept mutually exclusive by hand:
    ''' the other button is cleared before this one is checked, then the data is reloaded.
    ''' rbtnBmcph.Checked later feeds GetGoujianResult and AddDORLETORTree in export cases 0 and 1,
    ''' so this choice carries into that output.
    ''' </summary>
    Private Sub rbtnBmcpq_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBmcpq.Click
        rbtnBmcph.Checked = False
        rbtnBmcpq.Checked = True
        InitData()
        RepaintData()
    End Sub

    ''' <summary>
    ''' Mirror of the handler above with the roles swapped; afterwards rbtnBmcph.Checked is True and
    ''' rbtnBmcpq.Checked is False.
    ''' </summary>
    Private Sub rbtnBmcph_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBmcph.Click
        rbtnBmcpq.Checked = False
        rbtnBmcph.Checked = True
        InitData()
        RepaintData()
    End Sub
    ''' <summary>
    ''' 清单规则
    ''' </summary>
    Private Sub rbtnQDRule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDRule.Click
        ' m_isQDRule is updated before the trees are rebound and repainted. The component tree is
        ' rebound to QDResult under both rules; only the custom tree changes source, to
        ' ZDYQDResult here and to ZDYResult in the quota-rule handler.
        m_isQDRule = True
        rbtnDERule.Checked = False
        rbtnQDRule.Checked = True
        BindType(QDResult, Me.TreeGouJian)
        BindType(ZDYQDResult, Me.Treezdy)
        InitData()
        RepaintData()
    End Sub
    ''' <summary>
    ''' 定额规则
    ''' </summary>
    Private Sub rbtnDERule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnDERule.Click
        ' Same sequence as the list-rule handler, with m_isQDRule False and ZDYResult bound to
        ' Treezdy. The export does not read m_isQDRule; it uses BEF.isQDRule from its own dialog.
        m_isQDRule = False
        rbtnQDRule.Checked = False
        rbtnDERule.Checked = True
        BindType(QDResult, Me.TreeGouJian)
        BindType(ZDYResult, Me.Treezdy)
        InitData()
        RepaintData()
    End Sub

    ''' <summary>
    ''' 展开到第多少级
    ''' </summary>
    ''' <param name="level"></param>
    ''' <remarks></remarks>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef tl As DevExpress.XtraTreeList.TreeList)
        ' Walks the roots of the tree list: a root whose Level is below level is expanded and its
        ' children are handed to the node overload. A root at or beyond level is collapsed and the
        ' walk ends there. Roots have Level 0, so with level 2 the roots and their children are
        ' expanded and grandchildren are collapsed. A null or empty tree is left alone.
        If tl Is Nothing OrElse tl.Nodes.Count = 0 Then Exit Sub
        For Each tln As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If tln.Level < level Then
                tln.Expand()
            Else
                tln.Collapse()
                Exit Sub
            End If
            If tln.Nodes.Count > 0 Then
                For Each stln As DevExpress.XtraTreeList.Nodes.TreeListNode In tln.Nodes
                    ExpandNodesByLevel(level, stln)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' 展开到第多少级
    ''' </summary>
    ''' <param name="level"></param>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Recursive step: a node below level is expanded and each child is visited in turn.
        ' Otherwise the node is collapsed and the method returns without visiting its subtree, so
        ' deeper nodes keep their previous state. Example with level 1: a Level 0 node expands,
        ' its Level 1 children collapse, and their children are not touched.
        If node Is Nothing Then Exit Sub
        If node.Level < level Then
            node.Expand()
        Else
            node.Collapse()
            Exit Sub
        End If
        If node.Nodes.Count > 0 Then
            For Each stln As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                ExpandNodesByLevel(level, stln)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Export proceeds only if CheckGreen returns True or CaclTJCheckDog returns exactly 1.
    ''' Otherwise a Prompt is shown and the method returns before any dialog is created.
    ''' </summary>
    Private Sub btnExpExcel_Click(sender As Object, e As EventArgs) Handles btnExpExcel.Click
        If Not CheckGreen() Then
            If LockClass.WELSAVIOLockClass.CaclTJCheckDog() <> 1 Then
                Dim promptForm As New Prompt
                promptForm.ShowWithOutElementMessage(isNotShowSomeStudyMSG)
                Exit Sub
            End If
        End If
        '添加节点
        Dim BEF As New TJReportData.BatchExportForm
        ' AddSameCalcNode fills the dialog's tree before it is shown modally. Each checked root
        ' node of TreeList1 carries a Tag of 0 to 3 that picks the export category. Unchecked
        ' nodes and any other Tag value export nothing.
        BEF.AddSameCalcNode()
        If BEF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim distributeExport As New TJReportData.SomeBatchExport
            ' One SomeBatchExport gathers every category; Save runs only after the loop, so the
            ' output is written once with whatever categories succeeded.
            distributeExport.Init()
            For Each child As DevExpress.XtraTreeList.Nodes.TreeListNode In BEF.TreeList1.Nodes
                ' A new TreeListView and TreeList are created for each node, so columns and rows
                ' from one category never carry into the next. The TreeListView is filled only by
                ' the detail categories 0 and 2.
                Dim treeView As New System.Windows.Forms.TreeListView
                Dim treeList As New DevExpress.XtraTreeList.TreeList
                If child.Checked Then
                    Select Case child.Tag
                        Case 0 '构件清单定额
                            '构件清单定额
                            If Me.TreeGouJian.Nodes.Count = 0 Then Exit Select
                            Dim clsname() As String = Nothing
                            AddClassName(TreeGouJian.Nodes(0), clsname)
                            AddDetailTreeListColumn(treeList)
                            Try
                                ' Detail path: columns are added first, then the view gets
                                ' gjqddeCol and the result column sets. DataInsert follows the
                                ' combine check box and GetGoujianResult follows rbtnBmcph.
                                ' LoadTree copies treeList into treeView, which ExpDetailExcel
                                ' writes. Any exception is caught and discarded, so the loop moves
                                ' on to the next checked category.
                                Dim gjqdde As New GjView
                                gjqdde.allCol = gjqddeCol
                                gjqdde.init(treeList,
                                                   qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol,
                                                   sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, Nothing, Nothing, Nothing, Nothing)
                                gjqdde.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                                gjqdde.GetGoujianResult(clsname, True, rbtnBmcph.Checked, False, True, isSameJdcGj, False, True)
                                gjqdde.LoadTree(treeList, treeView)
                                distributeExport.ExpDetailExcel(treeView, My.Resources.CptRsString.构件清单定额)
                            Catch ex As Exception

                            End Try
                            

                        ' Collect path: unlike the detail cases, the filled treeList itself goes
                        ' to ExpCollectExcel along with two title resources. No empty-tree check
                        ' is made, because the rows come from the view's own list.
                        Case 1 '构件合并清单定额
                            Try
                                AddCollectTreeListColumn(treeList)
                                Dim DORLETORQdDe As New FbQdDeView
                                DORLETORQdDe.init(treeList, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol,
                                                 Nothing, Nothing, CsqdResultcol, CsdeResultCol)
                                DORLETORQdDe.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                                DORLETORQdDe.AddDORLETORTree(DORLETORQdDe.list, True, rbtnBmcph.Checked, False, True, isSameJdcGj, False, True)
                                distributeExport.ExpCollectExcel(treeList, My.Resources.CptRsString.构件合并清单定额, My.Resources.CptRsString.构件听测量工程量)
                            Catch ex As Exception

                            End Try

                        ' Same steps as case 0, but sourced from Treezdy with gjswlCol. The third
                        ' GetGoujianResult argument is fixed at False instead of following
                        ' rbtnBmcph.
                        Case 2 '自定义清单定额
                            If Me.Treezdy.Nodes.Count = 0 Then Exit Select
                            Dim clsname() As String = Nothing
                            AddClassName(Treezdy.Nodes(0), clsname)
                            AddDetailTreeListColumn(treeList)
                            Try
                                Dim gjqdde As New GjView
                                gjqdde.allCol = gjswlCol
                                ' The result column set follows the dialog's rule choice:
                                ' swlQDResultCol under the list rule and swlResultCol otherwise.
                                ' The other three result slots stay Nothing.
                                If BEF.isQDRule Then
                                    gjqdde.init(treeList,
                                                       swlQDResultCol, Nothing, Nothing, Nothing,
                                                       sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, Nothing, Nothing, Nothing, Nothing)
                                Else
                                    gjqdde.init(treeList,
                                                       swlResultCol, Nothing, Nothing, Nothing,
                                                       sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, Nothing, Nothing, Nothing, Nothing)
                                End If
                                gjqdde.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                                gjqdde.GetGoujianResult(clsname, True, False, False, True, isSameJdcGj, False, True)
                                gjqdde.LoadTree(treeList, treeView)
                                distributeExport.ExpDetailExcel(treeView, My.Resources.CptRsString.自定义清单定额)
                            Catch ex As Exception

                            End Try
                        ' Collect export of the custom list through FbQdView, which takes a single
                        ' result column set plus sgqdkResultCol. The rule again comes from
                        ' BEF.isQDRule.
                        Case 3 '自定义清单
                            Try
                                AddCollectTreeListColumn(treeList)
                                Dim DORLETORQdDe As New FbQdView
                                If BEF.isQDRule Then
                                    DORLETORQdDe.init(treeList, swlQDResultCol, sgqdkResultCol, Nothing)
                                Else
                                    DORLETORQdDe.init(treeList, swlResultCol, sgqdkResultCol, Nothing)
                                End If

                                DORLETORQdDe.DataInsert(False, False, False, Me.chkGirderCombine.Checked)
                                DORLETORQdDe.AddDORLETORTree(DORLETORQdDe.list, True, True, False, False, True, isSameJdcGj, False, True)
                                distributeExport.ExpCollectExcel(treeList, My.Resources.CptRsString.自定义清单, My.Resources.CptRsString.构件听测量工程量)
                            Catch ex As Exception

                            End Try
                    End Select
                End If
            Next
            ' Reached only after OK; cancelling the dialog never creates the export object.
            distributeExport.Save()
        End If
        ' Sits outside the If, so the dialog is disposed on both the OK and cancel paths.
        BEF.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the seven-column layout used by detail exports (cases 0 and 2). Captions and
    ''' FieldNames come from CptJs resources. The five visible columns span VisibleIndex 0 to 4 with
    ''' widths 45+373+62+60+440 = 980 pixels.
    ''' </summary>
    Private Sub AddDetailTreeListColumn(ByRef treeList As DevExpress.XtraTreeList.TreeList)
        Dim nodecol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        '层次
        nodecol.AppearanceHeader.Options.UseTextOptions = True
        nodecol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        nodecol.Caption = My.Resources.CptJs.层次
        nodecol.FieldName = My.Resources.CptJs.层次
        nodecol.Name = "层次"
        nodecol.OptionsColumn.AllowEdit = False
        nodecol.OptionsColumn.AllowSort = False
        nodecol.OptionsColumn.FixedWidth = True
        nodecol.OptionsColumn.ReadOnly = True
        nodecol.Visible = True
        nodecol.VisibleIndex = 0
        nodecol.Width = 45
        '名称
        Dim namecol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        namecol.AppearanceHeader.Options.UseTextOptions = True
        namecol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        namecol.Caption = My.Resources.CptJs.名称
        namecol.FieldName = My.Resources.CptJs.名称
        namecol.Name = "名称"
        namecol.OptionsColumn.AllowEdit = False
        namecol.OptionsColumn.AllowSort = False
        namecol.OptionsColumn.FixedWidth = True
        namecol.OptionsColumn.ReadOnly = True
        namecol.Visible = True
        namecol.VisibleIndex = 1
        namecol.Width = 373
        '综合系数
        Dim rateCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        rateCol.AppearanceHeader.Options.UseTextOptions = True
        rateCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        rateCol.Caption = My.Resources.CptJs.综合系数
        rateCol.FieldName = My.Resources.CptJs.综合系数
        rateCol.Name = My.Resources.CptJs.综合系数
        rateCol.OptionsColumn.AllowEdit = False
        rateCol.OptionsColumn.AllowSort = False
        rateCol.OptionsColumn.FixedWidth = True
        rateCol.OptionsColumn.ReadOnly = True
        rateCol.Visible = True
        rateCol.VisibleIndex = 2
        rateCol.Width = 62
        '单位
        Dim unitCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        unitCol.AppearanceHeader.Options.UseTextOptions = True
        unitCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        unitCol.Caption = My.Resources.CptJs.单位
        unitCol.FieldName = My.Resources.CptJs.单位
        unitCol.Name = My.Resources.CptJs.单位
        unitCol.OptionsColumn.AllowEdit = False
        unitCol.OptionsColumn.AllowSort = False
        unitCol.OptionsColumn.FixedWidth = True
        unitCol.OptionsColumn.ReadOnly = True
        unitCol.Visible = True
        unitCol.VisibleIndex = 3
        unitCol.Width = 60
        '工程量计算式
        Dim countCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        ' This is the only visible column without FixedWidth, so it is the one not pinned to its
        ' set width. Its Caption uses the 工程量计算 resource while its FieldName uses 工程量计算式.
        countCol.AppearanceHeader.Options.UseTextOptions = True
        countCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        countCol.Caption = My.Resources.CptJs.工程量计算
        countCol.FieldName = My.Resources.CptJs.工程量计算式
        countCol.Name = My.Resources.CptJs.工程量计算
        countCol.OptionsColumn.AllowEdit = False
        countCol.OptionsColumn.AllowSort = False
        countCol.OptionsColumn.ReadOnly = True
        countCol.Visible = True
        countCol.VisibleIndex = 4
        countCol.Width = 440
        '工程量
        Dim countvalueCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        ' The quantity and quota-workday columns get only header, caption, field and name
        ' settings. Visible, VisibleIndex, Width and the read-only options are left at their
        ' defaults.
        countvalueCol.AppearanceHeader.Options.UseTextOptions = True
        countvalueCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        countvalueCol.Caption = My.Resources.CptJs.工程量
        countvalueCol.FieldName = My.Resources.CptJs.工程量
        countvalueCol.Name = My.Resources.CptJs.工程量
        '定额工日
        Dim deGrayCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        deGrayCol.AppearanceHeader.Options.UseTextOptions = True
        deGrayCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        deGrayCol.Caption = My.Resources.CptJs.定额工日
        deGrayCol.FieldName = My.Resources.CptJs.定额工日
        deGrayCol.Name = My.Resources.CptJs.定额工日
        ' Columns are added only after they are configured. The add order sets their position in
        ' Columns, while VisibleIndex sets the display order of the first five.
        treeList.Columns.Add(nodecol)
        treeList.Columns.Add(namecol)
        treeList.Columns.Add(rateCol)
        treeList.Columns.Add(unitCol)
        treeList.Columns.Add(countCol)
        treeList.Columns.Add(countvalueCol)
        treeList.Columns.Add(deGrayCol)
    End Sub
    ''' <summary>
    ''' Eight-column layout for collect exports (cases 1 and 3). It uses 分类目录, 类别 and 款 in place of
    ''' 名称 and 综合系数, and has a wider level column. Its visible widths are 60+150+150+150+50+527 =
    ''' 1087 pixels across VisibleIndex 0 to 5.
    ''' </summary>
    Private Sub AddCollectTreeListColumn(ByRef treeList As DevExpress.XtraTreeList.TreeList)
        Dim nodecol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        '层次
        nodecol.AppearanceHeader.Options.UseTextOptions = True
        nodecol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        nodecol.Caption = My.Resources.CptJs.层次
        nodecol.FieldName = My.Resources.CptJs.层次
        nodecol.Name = "层次"
        nodecol.OptionsColumn.AllowEdit = False
        nodecol.OptionsColumn.AllowSort = False
        nodecol.OptionsColumn.FixedWidth = True
        nodecol.OptionsColumn.ReadOnly = True
        nodecol.Visible = True
        nodecol.VisibleIndex = 0
        nodecol.Width = 60
        '分类目录
        Dim namecol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        namecol.AppearanceHeader.Options.UseTextOptions = True
        namecol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        namecol.Caption = My.Resources.CptJs.分类目录
        namecol.FieldName = My.Resources.CptJs.分类目录
        ' Name and FieldName differ here: a lookup by Name uses the 名称 resource, while FieldName
        ' uses 分类目录. clsCol and itemCol likewise take their Names from 单位 and 综合系数.
        namecol.Name = My.Resources.CptJs.名称
        namecol.OptionsColumn.AllowEdit = False
        namecol.OptionsColumn.AllowSort = False
        namecol.OptionsColumn.FixedWidth = True
        namecol.OptionsColumn.ReadOnly = True
        namecol.Visible = True
        namecol.VisibleIndex = 1
        namecol.Width = 150
        '类别
        Dim clsCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        clsCol.AppearanceHeader.Options.UseTextOptions = True
        clsCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        clsCol.Caption = My.Resources.CptJs.类别
        clsCol.FieldName = My.Resources.CptJs.类别
        clsCol.Name = My.Resources.CptJs.单位
        clsCol.OptionsColumn.AllowEdit = False
        clsCol.OptionsColumn.AllowSort = False
        clsCol.OptionsColumn.FixedWidth = True
        clsCol.OptionsColumn.ReadOnly = True
        clsCol.Visible = True
        clsCol.VisibleIndex = 2
        clsCol.Width = 150
        '款
        Dim itemCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        itemCol.AppearanceHeader.Options.UseTextOptions = True
        itemCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        itemCol.Caption = My.Resources.CptJs.款
        itemCol.FieldName = My.Resources.CptJs.款
        itemCol.Name = My.Resources.CptJs.综合系数
        itemCol.OptionsColumn.AllowEdit = False
        itemCol.OptionsColumn.AllowSort = False
        itemCol.OptionsColumn.FixedWidth = True
        itemCol.OptionsColumn.ReadOnly = True
        itemCol.Visible = True
        itemCol.VisibleIndex = 3
        itemCol.Width = 150
        '单位
        Dim unitCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        unitCol.AppearanceHeader.Options.UseTextOptions = True
        unitCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        unitCol.Caption = My.Resources.CptJs.单位
        unitCol.FieldName = My.Resources.CptJs.单位
        unitCol.Name = My.Resources.CptJs.单位
        unitCol.OptionsColumn.AllowEdit = False
        unitCol.OptionsColumn.AllowSort = False
        unitCol.OptionsColumn.FixedWidth = True
        unitCol.OptionsColumn.ReadOnly = True
        unitCol.Visible = True
        unitCol.VisibleIndex = 4
        unitCol.Width = 50
        '工程量计算式
        Dim countCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        ' Again the only visible column without FixedWidth, and again its Caption and FieldName
        ' come from different resources.
        countCol.AppearanceHeader.Options.UseTextOptions = True
        countCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        countCol.Caption = My.Resources.CptJs.工程量计算
        countCol.FieldName = My.Resources.CptJs.工程量计算式
        countCol.Name = My.Resources.CptJs.工程量计算
        countCol.OptionsColumn.AllowEdit = False
        countCol.OptionsColumn.AllowSort = False
        countCol.OptionsColumn.ReadOnly = True
        countCol.Visible = True
        countCol.VisibleIndex = 5
        countCol.Width = 527
        '工程量
        Dim countvalueCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        ' As in the detail layout, these last two columns get no visibility, position, width or
        ' read-only settings.
        countvalueCol.AppearanceHeader.Options.UseTextOptions = True
        countvalueCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        countvalueCol.Caption = My.Resources.CptJs.工程量
        countvalueCol.FieldName = My.Resources.CptJs.工程量
        countvalueCol.Name = My.Resources.CptJs.工程量
        '定额工日
        Dim deGrayCol As New DevExpress.XtraTreeList.Columns.TreeListColumn
        deGrayCol.AppearanceHeader.Options.UseTextOptions = True
        deGrayCol.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        deGrayCol.Caption = My.Resources.CptJs.定额工日
        deGrayCol.FieldName = My.Resources.CptJs.定额工日
        deGrayCol.Name = My.Resources.CptJs.定额工日
        ' The add order matches VisibleIndex 0 to 5 for the visible columns, followed by the two
        ' columns left at their defaults.
        treeList.Columns.Add(nodecol)
        treeList.Columns.Add(namecol)
        treeList.Columns.Add(clsCol)
        treeList.Columns.Add(itemCol)
        treeList.Columns.Add(unitCol)
        treeList.Columns.Add(countCol)
        treeList.Columns.Add(countvalueCol)
        treeList.Columns.Add(deGrayCol)

    End Sub

End Class
