' Lazily builds the form's result trees the first time each sub-tab is shown, and serves the
' expand, collapse and print-preview buttons for whichever tree is visible. Every tab loader first
' calls GetDataClass.GetDataResluts once per form under the shared isFirst flag, then creates a
' view bound to its tree and a list. DataInsert fills each list only while that list's own
' first-use flag is set, so tabs that share a list, such as csQdList under TabControCuos and
' TabDORLETOR, reuse the same rows and the check-box options read at that moment. Per-tab load
' flags keep a built tree from being rebuilt on reselection. The room and component trees come
' from a database query and a fixed set of nodes, and clicking a node sends the identifiers under
' it to a view that fills a formula tree. The one-level collapse and the level count walk each
' tree depth-first, sharing the form's itemIdx array to remember each level's sibling position.
Imports Func
Imports CadLib

Imports System.Drawing.Printing

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the three sub-tabs of TabControCuos. Each branch sets the GRBCS caption, returns at
    ''' once if its own load flag is already set, and otherwise builds its tree under a marquee
    ''' progress display that the Finally block always closes, even when loading throws.
    ''' </summary>
    Private Sub TabConTroCuos_select()
        If TabControCuos.SelectedIndex = 0 Then
            GRBCS.Text = "措施清单计算式子"
            ' Once this flag is set, selecting the sub-tab again leaves the tree exactly as first
            ' built, because no routine in this file resets it.
            If CsQdIsload = True Then
                Exit Sub
            Else
                CsQdIsload = True
            End If

            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbqdview As New FbQdView
                ' isFirst is shared by every loader in this file: whichever tab is opened first
                ' calls GetDataResluts with mode and all nine result collections in one call, and
                ' later tabs reuse those collections without calling it again.
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If
                ' A fresh view object is created on every load and bound here to TreeCsqd,
                ' csQdList and the matching result collections, so anything that must persist
                ' between tabs lives in those shared fields rather than in the view.
                fbqdview.init(TreeCsqd, csQdList, CsqdResultcol, sgCsqdResultcol, addfloorcol)
                ' isCSQdFirst is also tested by TabDORLETOR index 2, which uses the same csQdList.
                ' DataInsert therefore runs once for both tabs, and CheckFs, CheckZero, CheckFloor
                ' and CheckGridCom are read only at that moment; changing them later does not
                ' refill the list through this path.
                If isCSQdFirst Then
                    fbqdview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSQdFirst = False
                End If
                ' CheckTz is read afresh on every build, unlike the four DataInsert options.
                fbqdview.AddFbQdTree(fbqdview.list, CheckTz.Checked)
            Finally
                show.EndProgress()
            End Try
        End If

        ' Same gate, fetch-once and insert-once pattern as index 0, but with FbQdDeView and
        ' csQdDelist, which it shares with TabDORLETOR index 3 through isCSQdDEFirst.
        If TabControCuos.SelectedIndex = 1 Then
            GRBCS.Text = "措施定额计算式子"
            If CsQdDeIsload = True Then
                Exit Sub
            Else
                CsQdDeIsload = True
            End If
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")

                Dim fbqdDeview As New FbQdDeView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If
                ' This view takes both the Csqd and the Csde collections plus their sg
                ' counterparts, whereas the single-collection views get only one pair.
                fbqdDeview.init(TreeCSqdde, csQdDelist, CsqdResultcol, CsdeResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                If isCSQdDEFirst Then
                    fbqdDeview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSQdDEFirst = False
                End If
                fbqdDeview.AddFbQdDeTree(fbqdDeview.list, CheckTz.Checked)

            Finally
                show.EndProgress()
            End Try
        End If

        ' Index 2 uses FbDeJJView, which receives only CsdeResultCol and sgCsdeResultCol and no
        ' addfloorcol. It shares csDeList and isCSDeFirst with TabDORLETOR index 5.
        If TabControCuos.SelectedIndex = 2 Then
            GRBCS.Text = "措施定额计价计算式子"
            If CsDeJJIsload = True Then
                Exit Sub
            Else
                CsDeJJIsload = True
            End If
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbdejjview As New FbDeJJView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If

                fbdejjview.init(TreeCSJJ, csDeList, CsdeResultCol, sgCsdeResultCol)
                If isCSDeFirst Then
                    fbdejjview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSDeFirst = False
                End If
                ' AddTree takes no CheckTz value, unlike the other two sub-tabs.
                fbdejjview.AddTree(fbdejjview.list)

            Finally
                show.EndProgress()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to TabDORLETOR.
    ''' </summary>
    Private Sub TabControl4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabDORLETOR.SelectedIndexChanged
        TabControDORLETOR_select()
    End Sub

    ''' <summary>
    ''' Loader for the TabDORLETOR sub-tabs. It follows the same load-flag, fetch-once and
    ''' insert-once pattern as TabConTroCuos_select, but draws each tree with AddDORLETORTree, or
    ''' with AddDorletorTree for index 5.
    ''' </summary>
    Private Sub TabControDORLETOR_select()
        If TabDORLETOR.SelectedIndex = 0 Then
            GRBDorletor.Text = "分部清单工程量（不含定额）"

            If DORLETOR_FBQDIsLoad = True Then
                Exit Sub
            Else
                DORLETOR_FBQDIsLoad = True
            End If

            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbqdview As New FbQdView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If

                ' fbQdList and isFbQdFirst are used by this sub-tab and by none of the
                ' TabControCuos branches above.
                fbqdview.init(TreeqdResult, fbQdList, qdkResultCol, sgqdkResultCol, addfloorcol)
                If isFbQdFirst Then
                    fbqdview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isFbQdFirst = False
                End If
                fbqdview.AddDORLETORTree(fbqdview.list)
            Finally
                show.EndProgress()
            End Try
            ' Exit Sub skips the remaining index tests. The other branches have no exit and simply
            ' rely on SelectedIndex not matching the later tests.
            Exit Sub
        End If

        If TabDORLETOR.SelectedIndex = 1 Then
            GRBDorletor.Text = "分部清单工程量（含定额）"

            If DORLETOR_FBQdDeIsLoad = True Then
                Exit Sub
            Else
                DORLETOR_FBQdDeIsLoad = True
            End If

            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbQDDeView As New FbQdDeView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If
                ' Uses the qdk/Dek pair of collections with fbQdDeList, rather than the Csqd/Csde
                ' pair the TabControCuos loaders use.
                fbQDDeView.init(TreeQdDeResult, fbQdDeList, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol, addfloorcol)
                If isFbQdDEFirst Then
                    fbQDDeView.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isFbQdDEFirst = False
                End If
                fbQDDeView.AddDORLETORTree(fbQDDeView.list)
            Finally
                show.EndProgress()
            End Try


        End If

        If TabDORLETOR.SelectedIndex = 2 Then
            GRBDorletor.Text = "措施清单工程量（不含定额）"

            If DORLETOR_CSQDIsload = True Then
                Exit Sub
            Else
                DORLETOR_CSQDIsload = True
            End If
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbqdview As New FbQdView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If

                ' Same list, flag and result collections as TabControCuos index 0 but a different
                ' tree, TreeCSQdResult. Whichever of the two tabs is opened first performs
                ' DataInsert, and the other only redraws.
                fbqdview.init(TreeCSQdResult, csQdList, CsqdResultcol, sgCsqdResultcol, addfloorcol)
                If isCSQdFirst Then
                    fbqdview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSQdFirst = False
                End If
                fbqdview.AddDORLETORTree(fbqdview.list)
            Finally
                show.EndProgress()
            End Try

        End If


        If TabDORLETOR.SelectedIndex = 3 Then
            GRBDorletor.Text = "措施清单工程量（含定额）"

            If DORLETOR_CSQdDeIsload = True Then
                Exit Sub
            Else
                DORLETOR_CSQdDeIsload = True
            End If

            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbQDDeView As New FbQdDeView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If
                ' Shares csQdDelist and isCSQdDEFirst with TabControCuos index 1, so DataInsert
                ' runs for whichever of the two opens first.
                fbQDDeView.init(TreeCSQdDeResults, csQdDelist, CsqdResultcol, CsdeResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                If isCSQdDEFirst Then
                    fbQDDeView.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSQdDEFirst = False
                End If
                fbQDDeView.AddDORLETORTree(fbQDDeView.list)
            Finally
                show.EndProgress()
            End Try


        End If

        ' Index 4 has no loader, so selecting it changes neither the GRBDorletor caption nor any
        ' tree.
        If TabDORLETOR.SelectedIndex = 4 Then


        End If
        If TabDORLETOR.SelectedIndex = 5 Then
            GRBDorletor.Text = "措施工程量定额"
            If DORLETOR_CSDeIsload = True Then
                Exit Sub
            Else
                DORLETOR_CSDeIsload = True
            End If

            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                Dim fbdejjview As New FbDeJJView
                If isFirst Then
                    Dim getdata As New GetDataClass
                    getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
                    isFirst = False
                End If
                ' Shares csDeList and isCSDeFirst with TabControCuos index 2.
                fbdejjview.init(TreeCSDe, csDeList, CsdeResultCol, sgCsdeResultCol)

                If isCSDeFirst Then
                    fbdejjview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isCSDeFirst = False
                End If

                ' AddDorletorTree also receives CheckFs.Checked, whereas the other TabDORLETOR
                ' views pass only the list.
                fbdejjview.AddDorletorTree(fbdejjview.list, CheckFs.Checked)
            Finally
                show.EndProgress()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds the room tree only on first selection. zs_load is set even when ZsTree_load returns
    ''' early after a failed or empty query, so that case is not retried on later visits.
    ''' </summary>
    Private Sub TabControlZS_select()
        If zs_load = True Then
            Exit Sub
        End If
        ZsTree_load()
        zs_load = True
    End Sub

    ''' <summary>
    ''' Rebuilds TreeViewZS as a single root with one child per row of the room query. Each child's
    ''' Name holds that row's id, which the click handler later collects.
    ''' </summary>
    Private Sub ZsTree_load()
        TreeViewZS.Nodes.Clear()

        Dim node1 As TreeNode = Nothing
        Dim pnode As TreeNode
        pnode = TreeViewZS.Nodes.Add("所有房间")
        Dim ssql As String
        Dim ds As DataSet = Nothing
        ssql = "select a.id,a.name,a.descript from pub_cpt_item a, pub_cpt_class b where a. pid =b.id and b. typename='房间' order by a.orderid "
        ' g_db keeps its parameter collection between calls, so it is cleared first to keep
        ' leftover parameters from another query off this statement, which has none.
        ReportModule.g_db.SqlParameters.Clear()
        ' If the query fails, the tree keeps only the childless root, because Nodes.Clear and the
        ' root Add have already run.
        If Not ReportModule.g_db.QueryInterfacePara(ssql, ds, "查询图层信息") Then Exit Sub
        ' With zero rows the DataSet is released early and the root stays childless and collapsed.
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If
        Dim i As Integer
        '房间
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' Node text is name(descript) from columns 1 and 2; for example, a name of Kitchen and
            ' a descript of K1 give Kitchen(K1). A database null in either column makes CStr raise
            ' an InvalidCastException.
            node1 = pnode.Nodes.Add(CStr(ds.Tables(0).Rows(i)(1)) & "(" & CStr(ds.Tables(0).Rows(i)(2)) & ")")
            ' Column 0 is converted implicitly to String for Name, and these Names are the IDs
            ' later passed to FjZsView.TreeAdd.
            node1.Name = ds.Tables(0).Rows(i)(0)
        Next
        pnode.Expand()

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Resets highlighting, gathers the room ids under the clicked node, and has a new FjZsView
    ''' fill TreeZsFormula for them.
    ''' </summary>
    Private Sub TreeViewZS_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewZS.NodeMouseClick
        Dim cin As Integer
        ' Only root nodes are set to White directly; for roots that have children, the deeper
        ' nodes are left to SetColor.
        For cin = 0 To TreeViewZS.Nodes.Count - 1
            Dim temp As TreeNode = TreeViewZS.Nodes.Item(cin)
            temp.BackColor = Color.White
            If Not temp.Nodes.Count = 0 Then
                SetColor(TreeViewZS.Nodes.Item(cin))
            End If
        Next

        Dim IDs() As String = Nothing

        Dim curnode As TreeNode = e.Node
        ' A leaf yields its own Name and is highlighted SkyBlue. A parent yields the Names of its
        ' direct children only, so clicking the root selects every room, while grandchildren would
        ' never be gathered.
        If curnode.Nodes.Count = 0 Then
            ReDim IDs(0)
            IDs(0) = e.Node.Name
            e.Node.BackColor = Color.SkyBlue
        Else
            ReDim IDs(curnode.Nodes.Count - 1)
            For cin = 0 To curnode.Nodes.Count - 1
                IDs(cin) = curnode.Nodes(cin).Name
            Next
        End If

        Dim marquee As New Func.MarqueeProgressClass()
        marquee.StartProgress("正在取数据")
        Try
            ' A new view is built on every click, but zslist is filled by DataInsert only once per
            ' form through isZsFirst. Later clicks reuse that data, and only the IDs given to
            ' TreeAdd change.
            Dim fbQDDeView As New FjZsView
            fbQDDeView.col = zscol
            fbQDDeView.cadobj = ReportModule.cadobj
            fbQDDeView.init(TreeZsFormula, zslist)
            If isZsFirst Then
                fbQDDeView.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                isZsFirst = False
            End If
            fbQDDeView.TreeAdd(IDs)

        Finally
            marquee.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Same load-once gate as TabControlZS_select, around a tree that needs no database access.
    ''' </summary>
    Private Sub TabControlMCD_select()
        If Mcd_load = True Then
            Exit Sub
        End If
        MCDTree_load()
        Mcd_load = True
    End Sub

    ''' <summary>
    ''' The component tree is fixed: one root and five type nodes with no Name set, which is why the
    ''' MCD click handler identifies nodes by Text.
    ''' </summary>
    Private Sub MCDTree_load()
        TreeMCD.Nodes.Clear()

        Dim pnode As TreeNode
        pnode = TreeMCD.Nodes.Add("所有构件")
        pnode.Nodes.Add("门")
        pnode.Nodes.Add("窗")
        pnode.Nodes.Add("洞")
        pnode.Nodes.Add("飘窗")
        pnode.Nodes.Add("转角飘窗")


    End Sub

    ''' <summary>
    ''' Mirrors TreeViewZS_NodeMouseClick but collects node Text instead of Name, so IDs holds the
    ''' type captions, or all five of them when the root is clicked.
    ''' </summary>
    Private Sub TreeMCD_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeMCD.NodeMouseClick
        Dim cin As Integer
        For cin = 0 To TreeMCD.Nodes.Count - 1
            Dim temp As TreeNode = TreeMCD.Nodes.Item(cin)
            temp.BackColor = Color.White
            If Not temp.Nodes.Count = 0 Then
                SetColor(TreeMCD.Nodes.Item(cin))
            End If
        Next

        Dim IDs() As String = Nothing

        Dim curnode As TreeNode = e.Node
        If curnode.Nodes.Count = 0 Then
            ReDim IDs(0)
            IDs(0) = e.Node.Text
            e.Node.BackColor = Color.SkyBlue
        Else
            ReDim IDs(curnode.Nodes.Count - 1)
            For cin = 0 To curnode.Nodes.Count - 1
                IDs(cin) = curnode.Nodes(cin).Text
            Next
        End If

        Dim marquee As New Func.MarqueeProgressClass()
        marquee.StartProgress("正在取数据")
        Try
            Dim mcdview As New MCDViewClass
            ' MCDViewClass is given zscol, the same collection the room view uses, while mcdList
            ' and isMCDFirst belong to it alone.
            mcdview.col = zscol
            mcdview.cadobj = ReportModule.cadobj
            mcdview.init(TreeListViewMCD, mcdList)
            If isMCDFirst Then
                mcdview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                isMCDFirst = False
            End If
            mcdview.TreeAdd(IDs)

        Finally
            marquee.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Collapses every level of the visible tree. Under TabDORLETOR, the final Else covers index 3 and
    ''' any higher index.
    ''' </summary>
    Private Sub BtnColse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnColse.Click
        ' TabZong indexes 0 to 5 each select one tree, going through the inner tab control for
        ' indexes 1, 2 and 3. TabZong index 6 has no branch here, so the button leaves TreeListZb
        ' unchanged.
        If TabZong.SelectedIndex = 0 Then
            TreeGJFormula.CollapseAll()
        End If
        If TabZong.SelectedIndex = 1 Then
            If TabFbFormula.SelectedIndex = 0 Then
                TreeFbQdFormula.CollapseAll()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.CollapseAll()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.CollapseAll()
            End If
        End If
        If TabZong.SelectedIndex = 2 Then
            If TabControCuos.SelectedIndex = 0 Then
                TreeCsqd.CollapseAll()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde.CollapseAll()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ.CollapseAll()
            End If
        End If
        If TabZong.SelectedIndex = 3 Then
            If TabDORLETOR.SelectedIndex = 0 Then
                TreeqdResult.CollapseAll()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.CollapseAll()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.CollapseAll()
            Else
                TreeCSQdDeResults.CollapseAll()
            End If
        End If
        If TabZong.SelectedIndex = 4 Then
            TreeZsFormula.CollapseAll()
        End If
        If TabZong.SelectedIndex = 5 Then
            TreeListViewMCD.CollapseAll()
        End If
    End Sub

    ''' <summary>
    ''' Same tab-to-tree mapping as BtnColse_Click, including the final Else under TabDORLETOR, but
    ''' every level is expanded instead of collapsed.
    ''' </summary>
    Private Sub BtnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExpand.Click
        If TabZong.SelectedIndex = 0 Then
            TreeGJFormula.ExpandAll()
        End If
        If TabZong.SelectedIndex = 1 Then
            If TabFbFormula.SelectedIndex = 0 Then
                TreeFbQdFormula.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.ExpandAll()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.ExpandAll()
            End If
        End If
        If TabZong.SelectedIndex = 2 Then
            If TabControCuos.SelectedIndex = 0 Then
                TreeCsqd.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde.ExpandAll()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ.ExpandAll()
            End If
        End If
        If TabZong.SelectedIndex = 3 Then
            If TabDORLETOR.SelectedIndex = 0 Then
                TreeqdResult.ExpandAll()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.ExpandAll()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.ExpandAll()
            Else
                TreeCSQdDeResults.ExpandAll()
            End If
        End If
        If TabZong.SelectedIndex = 4 Then
            TreeZsFormula.ExpandAll()
        End If
        If TabZong.SelectedIndex = 5 Then
            TreeListViewMCD.ExpandAll()
        End If
    End Sub

    ''' <summary>
    ''' Opens one further level of the visible tree through TreeListExpand. BeginUpdate and
    ''' EndUpdate hold off repainting until the whole pass is done.
    ''' </summary>
    Private Sub BtnItemExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnItemExpand.Click
        If TabZong.SelectedIndex = 0 Then
            TreeGJFormula.BeginUpdate()
            TreeListExpand(TreeGJFormula)
            TreeGJFormula.EndUpdate()
        ElseIf TabZong.SelectedIndex = 1 Then
            If TabFbFormula.SelectedIndex = 0 Then
                TreeFbQdFormula.BeginUpdate()
                TreeListExpand(TreeFbQdFormula)
                TreeFbQdFormula.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeFbDeFormual.BeginUpdate()
                TreeListExpand(TreeFbDeFormual)
                TreeFbDeFormual.EndUpdate()
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeDEJJ.BeginUpdate()
                TreeListExpand(TreeDEJJ)
                TreeDEJJ.EndUpdate()
            End If
        ElseIf TabZong.SelectedIndex = 2 Then
            If TabControCuos.SelectedIndex = 0 Then
                TreeCsqd.BeginUpdate()
                TreeListExpand(TreeCsqd)
                TreeCsqd.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeCSqdde.BeginUpdate()
                TreeListExpand(TreeCSqdde)
                TreeCSqdde.EndUpdate()
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeCSJJ.BeginUpdate()
                TreeListExpand(TreeCSJJ)
                TreeCSJJ.EndUpdate()
            End If
        ElseIf TabZong.SelectedIndex = 3 Then
            If TabDORLETOR.SelectedIndex = 0 Then
                TreeqdResult.BeginUpdate()
                TreeListExpand(TreeqdResult)
                TreeqdResult.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.BeginUpdate()
                TreeListExpand(TreeQdDeResult)
                TreeQdDeResult.EndUpdate()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.BeginUpdate()
                TreeListExpand(TreeCSQdResult)
                TreeCSQdResult.EndUpdate()
            Else
                TreeCSQdDeResults.BeginUpdate()
                TreeListExpand(TreeCSQdDeResults)
                TreeCSQdDeResults.EndUpdate()
            End If
        ElseIf TabZong.SelectedIndex = 4 Then
            TreeZsFormula.BeginUpdate()
            TreeListExpand(TreeZsFormula)
            TreeZsFormula.EndUpdate()
        End If

        ' Index 5 is tested after the ElseIf chain rather than inside it; since only one index can
        ' match, the effect is the same.
        If TabZong.SelectedIndex = 5 Then
            TreeListViewMCD.BeginUpdate()
            TreeListExpand(TreeListViewMCD)
            TreeListViewMCD.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Recursive step of TreeListExpand. Each collapsed child is expanded but not entered, and each
    ''' expanded child is descended into, so the pass stops at the first collapsed item on every
    ''' path.
    ''' </summary>
    Private Sub TreeIsExpand(ByVal item As TreeListViewItem)
        If item.Items.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To item.Items.Count - 1
            If item.Items(i).IsExpanded = False Then
                item.Items(i).Expand()
            Else
                TreeIsExpand(item.Items(i))
            End If

        Next
    End Sub

    ''' <summary>
    ''' For example, if root A is collapsed, one click expands A. A second click finds A already
    ''' expanded and expands each collapsed child of A, and so on deeper with each click.
    ''' </summary>
    Private Sub TreeListExpand(ByVal treeListItem As TreeListView)
        If treeListItem.Items.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To treeListItem.Items.Count - 1
            If treeListItem.Items(i).IsExpanded = False Then
                treeListItem.Items(i).Expand()
            Else
                TreeIsExpand(treeListItem.Items(i))
            End If

        Next
    End Sub

    ''' <summary>
    ''' Closes one level per click for TabZong 0, 1, 2, 4 and 5 through TreeisCollApse, whereas the
    ''' TabDORLETOR trees under index 3 are collapsed completely.
    ''' </summary>
    Private Sub BtnItemClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnItemClose.Click
        If TabZong.SelectedIndex = 0 Then
            TreeisCollApse(TreeGJFormula, 4)
        End If

        If TabZong.SelectedIndex = 1 Then
            If TabFbFormula.SelectedIndex = 0 Then
                TreeisCollApse(TreeFbQdFormula, 5)
            ElseIf TabFbFormula.SelectedIndex = 1 Then
                TreeisCollApse(TreeFbDeFormual, 5)
            ElseIf TabFbFormula.SelectedIndex = 2 Then
                TreeisCollApse(TreeDEJJ, 5)
            End If

        End If
        If TabZong.SelectedIndex = 2 Then
            If TabControCuos.SelectedIndex = 0 Then
                TreeisCollApse(TreeCsqd, 5)
            ElseIf TabControCuos.SelectedIndex = 1 Then
                TreeisCollApse(TreeCSqdde, 5)
            ElseIf TabControCuos.SelectedIndex = 2 Then
                TreeisCollApse(TreeCSJJ, 5)
            End If
        End If
        If TabZong.SelectedIndex = 3 Then
            If TabDORLETOR.SelectedIndex = 0 Then
                TreeqdResult.CollapseAll()
            ElseIf TabDORLETOR.SelectedIndex = 1 Then
                TreeQdDeResult.CollapseAll()
            ElseIf TabDORLETOR.SelectedIndex = 2 Then
                TreeCSQdResult.CollapseAll()
            Else
                TreeCSQdDeResults.CollapseAll()
            End If
        End If

        If TabZong.SelectedIndex = 4 Then
            TreeisCollApse(TreeZsFormula, 3)
        End If
        If TabZong.SelectedIndex = 5 Then
            TreeisCollApse(TreeListViewMCD, 3)
        End If
    End Sub

    ''' <summary>
    ''' Collapses every expanded item on the deepest expanded level found by GetMasLevel and leaves
    ''' shallower items open. For example, with A (level 0) open and its child B (level 1) open,
    ''' maxlevel is 1 and B closes; the next click gives 0 and closes A.
    ''' </summary>
    Private Sub TreeisCollApse(ByVal data As TreeListView, ByVal index As Integer)

        If data.ItemsCount = 0 Then
            Exit Sub
        End If

        Dim cur As TreeListViewItem = data.Items(0)
        Dim maxlevel As Integer = 0

        ' GetMasLevel walks the tree using the same itemIdx array, so the walk state is reset
        ' below before this second pass.
        maxlevel = GetMasLevel(data)

        ' Restart from the first root, because GetMasLevel has just overwritten itemIdx.
        cur = data.Items(0)
        ' itemIdx(level) holds the current item's position among its siblings, so the array must
        ' have a slot for every level the tree reaches.
        itemIdx(cur.Level) = 0
        data.BeginUpdate()
        ' Preorder walk over all items, collapsed or not. The loop has no condition and ends only
        ' through Exit Sub after the last root's subtree.
        While 1

            ' And evaluates both sides; an item is collapsed only if it has children and sits
            ' exactly on maxlevel.
            If (Not cur.Items.Count = 0) And cur.Level = maxlevel Then
                If cur.IsExpanded Then
                    cur.Collapse()
                End If
            End If

            If cur.ChildrenCount > 0 Then
                cur = cur.Items(0)
                itemIdx(cur.Level) = 0
            Else
                ' At a leaf, climb until a next sibling exists. A level-0 item moves to the next
                ' root or ends the walk; an item that is its parent's last child moves up to the
                ' parent, which was already visited and is not reprocessed; otherwise the walk
                ' steps to the next sibling.
                Dim tempparent As TreeListViewItem = cur.Parent
                While 1
                    ' The root test comes before tempparent is used, so a level-0 item's parent is
                    ' never dereferenced.
                    If cur.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            ' This is the only exit after BeginUpdate, so repainting resumes here.
                            data.EndUpdate()
                            Exit Sub
                        Else
                            itemIdx(0) += 1

                            cur = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(cur.Level) = tempparent.Items.Count - 1 Then
                        cur = tempparent
                        tempparent = cur.Parent
                    Else
                        itemIdx(cur.Level) += 1
                        cur = tempparent.Items(itemIdx(cur.Level))
                        Exit While
                    End If
                End While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Returns the deepest Level among items that have children and are expanded, or 0 for an empty
    ''' tree. The walk matches TreeisCollApse: with roots R0 (children C0 and C1) and R1, it visits
    ''' R0, C0, C1 and R1, then returns.
    ''' </summary>
    Private Function GetMasLevel(ByVal data As TreeListView) As Integer
        If data.ItemsCount = 0 Then
            Return 0
        End If
        Dim cur As TreeListViewItem = data.Items(0)
        Dim maxlevel As Integer = 0

        itemIdx(cur.Level) = 0

        While 1
            ' The strict comparison means an expanded root alone and no expanded item both give 0;
            ' TreeisCollApse then collapses any open level-0 items.
            If (Not cur.Items.Count = 0) AndAlso cur.IsExpanded AndAlso maxlevel < cur.Level Then
                maxlevel = cur.Level
            End If

            If cur.ChildrenCount > 0 Then
                cur = cur.Items(0)
                itemIdx(cur.Level) = 0
            Else
                Dim tempparent As TreeListViewItem = cur.Parent
                While 1
                    If cur.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then

                            Return maxlevel
                        Else
                            itemIdx(0) += 1

                            cur = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(cur.Level) = tempparent.Items.Count - 1 Then
                        cur = tempparent
                        tempparent = cur.Parent
                    Else
                        itemIdx(cur.Level) += 1
                        cur = tempparent.Items(itemIdx(cur.Level))
                        Exit While
                    End If
                End While
            End If
        End While
    End Function

    ''' <summary>
    ''' Like GetMasLevel but returns one more than the deepest expanded level, that is, how many
    ''' levels below the roots are open. With root A and its child B open it gives 2, with only A
    ''' open 1, and with nothing open 0.
    ''' </summary>
    Private Function GetLevel(ByVal data As TreeListView) As Integer
        If data.ItemsCount = 0 Then
            Return 0
        End If
        Dim cur As TreeListViewItem = data.Items(0)
        Dim maxlevel As Integer = 0

        itemIdx(cur.Level) = 0

        While 1
            ' Using <= lets an item on the current deepest level still raise the result to Level +
            ' 1, which is how the first open root moves maxlevel from 0 to 1.
            If (Not cur.Items.Count = 0) AndAlso cur.IsExpanded AndAlso maxlevel <= cur.Level Then
                maxlevel = cur.Level + 1
            End If

            If cur.ChildrenCount > 0 Then
                cur = cur.Items(0)
                itemIdx(cur.Level) = 0
            Else
                Dim tempparent As TreeListViewItem = cur.Parent
                While 1
                    If cur.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then

                            Return maxlevel
                        Else
                            itemIdx(0) += 1

                            cur = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If
                    If itemIdx(cur.Level) = tempparent.Items.Count - 1 Then
                        cur = tempparent
                        tempparent = cur.Parent
                    Else
                        itemIdx(cur.Level) += 1
                        cur = tempparent.Items(itemIdx(cur.Level))
                        Exit While
                    End If
                End While
            End If
        End While
    End Function

    ''' <summary>
    ''' Print preview for the visible tab. The WELSAVIOLockClass.MyCheck test must pass first;
    ''' otherwise an information message is shown and nothing is printed.
    ''' </summary>
    Private Sub BtnReadreport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReadreport.Click

        If Not WELSAVIOLockClass.MyCheck Then
            MsgBox("识别不到正式版狗！", MsgBoxStyle.Information, "提示信息")
            Exit Sub
        End If

        ' One PrintDocument is created per click and handed to whichever report's Init runs.
        ' PreviewPrint is called only when that Init returns True.
        Dim openPrintDialog As PrintDocument = New PrintDocument()
        If TabZong.SelectedIndex = 0 Then
            Dim gj As New GjReportView
            ' The tab-0 report is given a fixed level of 5 rather than the depth currently
            ' expanded on screen.
            If gj.Init(Me.TreeGJFormula, openPrintDialog, 5) Then
                gj.PreviewPrint()
            End If

        ElseIf TabZong.SelectedIndex = 1 Then
            ' TabZong indexes 1 to 3 are handed to their inner-tab selectors with True.
            FbReportSelect(True)

        ElseIf TabZong.SelectedIndex = 2 Then
            CsReportSelect(True)
        ElseIf TabZong.SelectedIndex = 3 Then
            DORLETOR_ReportSelect(True)
        ElseIf TabZong.SelectedIndex = 4 Then
            Dim zs As New ZsReport
            Dim ReportLevel As Integer = 0
            ' The report level is the number of levels currently open on screen as counted by
            ' GetLevel, so a tree with nothing expanded is passed 0.
            ReportLevel = GetLevel(TreeZsFormula)
            If zs.Init(Me.TreeZsFormula, openPrintDialog, ReportLevel) Then
                zs.PreviewPrint()
            End If

        ElseIf TabZong.SelectedIndex = 5 Then
            '构件属性
            Dim zs As New MCDReport
            Dim ReportLevel As Integer = 0
            ' Same level rule as the room report, applied to TreeListViewMCD.
            ReportLevel = GetLevel(TreeListViewMCD)
            If zs.Init(Me.TreeListViewMCD, openPrintDialog, ReportLevel) Then
                zs.PreviewPrint()
            End If

        ElseIf TabZong.SelectedIndex = 6 Then
            ' Tab 6 prints TreeListZb with a fixed level of 1.
            Dim zb As New ZBReport
            If zb.Init(Me.TreeListZb, openPrintDialog, 1) Then
                zb.PreviewPrint()
            End If

        End If

    End Sub

End Class
