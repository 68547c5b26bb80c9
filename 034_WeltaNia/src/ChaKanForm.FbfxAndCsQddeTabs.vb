' Fills and lazily loads the formula and quantity views on this form. ZdyhzbGjTree_load builds a
' specialty/component tree from a data table, ordered by the configured specialty lists. Clicking
' a node in tvQddemx highlights it and turns it into "parent|leaf" keys through AddClassName. A
' GjView or GjdeView, chosen by mode, then shows results for those keys. The tab-change handlers
' route to LoadFBFXQDDE, the two LoadCSQDDE overloads and LoadGCLQDDE; most pages build a view
' object, fill its tree and set a per-page Boolean so later visits reuse the filled tree, each
' load wrapped in a progress indicator that is ended in Finally.
Imports Az3DModel.get3dData
Imports QGLDB.CostDataBase
Imports Export_ExcelFromDataGridView.ReportView.ProjectOverview.Context
Imports System.Management
Imports WeltaNia.AZRptInitCommon
Imports ReportCommonLib
Imports SqlDbOperating.AzSqlData
Imports ProjectXmlAndImge
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds tv as a two-level tree of specialty nodes with component-type children. Only pairs
    ''' found in the GetZdyDataTable rows appear. Their order follows
    ''' AzXmlConfig3DObj.SpecialtysByCptTypeList and each specialty's ClassificationItemList, not
    ''' the row order.
    ''' </summary>
    Private Sub ZdyhzbGjTree_load(ByVal isQDRule As Boolean, dicNotShowReusltType As Dictionary(Of String, String), ByRef tv As TreeView)
        tv.Nodes.Clear()
        Dim js As DataSet = Nothing
        Dim s1 As String
        s1 = String.Empty
        Dim pgxx As System.Data.DataTable = GetZdyDataTable()
        ' An empty table leaves tv cleared and exits before the row-0 read below.
        If pgxx.Rows.Count = 0 Then Exit Sub
        Dim dicZyGj As New Dictionary(Of String, Collection)

        Dim colGoujian As Collection
        ' The first row seeds the dictionary so the loop can start at 1; each later row either
        ' extends an existing specialty's set or opens a new one. Example: rows (A,x), (A,y),
        ' (B,x), (A,x) give A → {x, y} and B → {x}.
        Dim SpecName As String = pgxx.Rows(0)("专业名称")
        Dim gjName As String = pgxx.Rows(0)("构件类型")
        colGoujian = New Collection
        colGoujian.Add(gjName, gjName)
        dicZyGj.Add(SpecName, colGoujian)

        For i As Integer = 1 To pgxx.Rows.Count - 1
            SpecName = pgxx.Rows(i)("专业名称")
            gjName = pgxx.Rows(i)("构件类型")
            If dicZyGj.ContainsKey(SpecName) Then
                colGoujian = dicZyGj(SpecName)
                ' Collection.Add with a key that already exists raises an error, so this Contains
                ' check is what lets repeated rows pass.
                If Not colGoujian.Contains(gjName) Then
                    colGoujian.Add(gjName, gjName)
                End If
            Else
                colGoujian = New Collection
                dicZyGj.Add(SpecName, colGoujian)
                colGoujian.Add(gjName, gjName)

            End If

        Next

        ' Specialties or component types that are in the table but missing from these
        ' configuration lists are dropped here.
        For Each tmprec As RaldaZa.Az3D.Base.SpecialtyItem In AzXmlConfig3DObj.SpecialtysByCptTypeList
            If dicZyGj.ContainsKey(tmprec.Name) Then
                Dim zyNode As TreeNode = tv.Nodes.Add(tmprec.Name)

                colGoujian = dicZyGj(tmprec.Name)
                For Each rec As RaldaZa.Az3D.Base.ClassificationItem In tmprec.ClassificationItemList
                    If colGoujian.Contains(rec.Name) Then
                        zyNode.Nodes.Add(rec.Name)
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub TreeGouJian_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvQddemx.NodeMouseClick
        '工程量
        SelectGj(e.Node, tvQddemx, tlQddemx)
        ' SelectedNode is set after SelectGj has highlighted the node and loaded its results; the
        ' status is then read from tlQddemx with arguments 0, 2 and 3, unlike the 1, 2, 3 used by
        ' the formula pages.
        tvQddemx.SelectedNode = e.Node
        ShowInfoInStatus(tlQddemx, 0, 2, 3, tlStatusQddemx)
    End Sub

    ''' <summary>
    ''' Highlights node, converts it to component keys of the form "parent|leaf" and loads results
    ''' for them into tlData. A leaf gives one key; a branch gives one key per leaf below it. A leaf
    ''' with no parent leaves classname(0) as Nothing.
    ''' </summary>
    Private Sub SelectGj(node As TreeNode, tvClassname As TreeView, ByRef tlData As DevExpress.XtraTreeList.TreeList)
        '设置所有节点的背景颜色
        Dim nd As TreeNode
        ' Every node is reset to white first so only the newly chosen node stays sky blue.
        For i As Integer = 0 To tvClassname.Nodes.Count - 1
            nd = tvClassname.Nodes(i)
            nd.BackColor = Color.White
            If nd.Nodes.Count <> 0 Then
                SetColor(nd)
            End If
        Next

        Dim classname() As String = Nothing
        nd = node
        nd.BackColor = Color.SkyBlue
        If nd.Nodes.Count = 0 Then
            ReDim classname(0)
            If nd.Parent IsNot Nothing Then classname(0) = nd.Parent.Text + "|" + nd.Text
        Else
            '如果子节点是父节点 需要找出子节点
            AddClassName(nd, classname)
        End If


        Dim zzObj As New ReportCommonLib.LoadingProgressClass
        zzObj.StartProgress("正在取数据")
        Try
            ' With mode 0 the GjView is created and filled once and kept in gjviewObj, so later
            ' clicks only call GetGoujianResult on it; any other mode builds and fills a fresh
            ' GjdeView on every click.
            If mode = 0 Then
                If gjviewObj Is Nothing Then
                    gjviewObj = New GjView
                    gjviewObj.init(tlData, autoQdkResultCol, autoDekResultCol, autoCsqdResultcol, autoCsdeResultCol,
                 autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol, autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol)
                    gjviewObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)


                End If

                gjviewObj.GetGoujianResult(classname, False, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, False)

            Else

                Dim gjdeObj As New ReportCommonLib.GjdeView
                gjdeObj.init(tlData, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol,
                 sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)
                gjdeObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                gjdeObj.AddGjdeTree(classname)
            End If
        Finally
            ' EndProgress sits in Finally so the progress indicator closes even when loading
            ' throws.
            zzObj.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively whitens every descendant of node; a leaf returns at once.
    ''' </summary>
    Private Sub SetColor(node As TreeNode)
        If node.Nodes.Count = 0 Then Exit Sub
        Dim nd As TreeNode
        For i As Integer = 0 To node.Nodes.Count - 1
            nd = node.Nodes(i)
            nd.BackColor = Color.White
            If nd.Nodes.Count <> 0 Then
                SetColor(nd)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends one "parent|leaf" key per leaf under pnode, depth first, where parent is the leaf's
    ''' immediate parent rather than the top pnode. Example: pnode R with child A holding leaves a1
    ''' and a2, then leaf child b, yields "A|a1", "A|a2", "R|b".
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, ByRef classname() As String)
        For i As Integer = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes(i).Nodes.Count = 0 Then
                ' Starts the array when the caller passed Nothing.
                If classname Is Nothing Then
                    ReDim classname(0)
                Else
                    ' ReDim Preserve to the old length raises the upper bound by one, so a
                    ' 2-element array becomes 3 and the new key goes to index 2.
                    ReDim Preserve classname(classname.Length)
                End If
                classname(classname.Length - 1) = pnode.Text + "|" + pnode.Nodes(i).Text
            Else
                '如果子节点是父节点 需要找出子节点
                AddClassName(pnode.Nodes(i), classname)
            End If

        Next


    End Sub
    ''' <summary>
    ''' Both loaders run on every change; LoadFBFXQDDE acts on pages 0 to 2 and LoadCSQDDE on pages
    ''' 3 to 5 of TabFbFormula, so at most one of them does any work.
    ''' </summary>
    Private Sub TabFbFormula_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabFbFormula.SelectedIndexChanged
        LoadFBFXQDDE()
        LoadCSQDDE(TabZong, GRBFbqd)
    End Sub

    ''' <summary>
    ''' Each page sets the group box caption before its flag check, so the caption follows the page
    ''' even when the tree was filled earlier. The flag is set before loading, so a load that throws
    ''' is not repeated on a later visit.
    ''' </summary>
    Private Sub LoadFBFXQDDE()

        If TabFbFormula.SelectedIndex = 0 Then
            GRBFbqd.Text = "分部清单计算式子"
            If FbQdIsLoad Then Exit Sub
            FbQdIsLoad = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdView
                fbqdObj.init(tlFbfxqd, qdkResultCol, sgqdkResultCol, unionqdkResultCol)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()
            End Try
            ' Expanding and the status update run only on a first load that did not throw;
            ' revisits exit before reaching them.
            ExpandNodesByLevel(1, tlFbfxqd)
            ShowInfoInStatus(tlFbfxqd, 1, 2, 3, tlStatusFbfxqd)
        End If
        If TabFbFormula.SelectedIndex = 1 Then
            GRBFbqd.Text = "分部清单定额计算式子"
            If FbQdDeIsload Then Exit Sub
            FbQdDeIsload = True

            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdDeView
                fbqdObj.init(TreeFbDeFormual, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol,
                         unionqdkResultCol, unionDekResultCol, Nothing, Nothing)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdDeTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeFbDeFormual)
            ShowInfoInStatus(TreeFbDeFormual, 1, 2, 3, tlStatusFbfxqdde)
        End If

        If TabFbFormula.SelectedIndex = 2 Then
            GRBFbqd.Text = "定额计价计算式子"
            If fbDeJJIsload Then Exit Sub
            fbDeJJIsload = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbdejjObj As New ReportCommonLib.FbDeJJView
                fbdejjObj.init(TreeDEJJ, DekResultCol, sgDekResultCol, unionDekResultCol)
                fbdejjObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbdejjObj.AddTree(fbdejjObj.list)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeDEJJ)
            ShowInfoInStatus(TreeDEJJ, 1, 2, 3, tlStatusFbfxdejj)
        End If

    End Sub
    ''' <summary>
    ''' Pages of this tab control are loaded by the parameterless LoadCSQDDE into the controls
    ''' ending in 1.
    ''' </summary>
    Private Sub TabControCuos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControCuos.SelectedIndexChanged

        LoadCSQDDE()
    End Sub

    ''' <summary>
    ''' Handles TabFbFormula pages 3 to 5 with the same pattern as LoadFBFXQDDE: caption, once-only
    ''' flag, view build inside a progress indicator, then expand to level 1 and update the status.
    ''' </summary>
    Private Sub LoadCSQDDE(ByRef tb As TabControl, ByRef groupBx As GroupBox)

        ' These pages use CsQdIsload, CsQdDeIsload and CsDeJJIsload. The parameterless
        ' LoadCSQDDE keeps its own flags for the controls ending in 1.
        If TabFbFormula.SelectedIndex = 3 Then
            GRBFbqd.Text = "措施清单计算式子"
            If CsQdIsload Then Exit Sub
            CsQdIsload = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdView
                fbqdObj.init(tlCsqd, CsqdResultcol, sgCsqdResultcol, unionCsqdResultcol)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, tlCsqd)
            ShowInfoInStatus(tlCsqd, 1, 2, 3, tlStatusCsqd)
        End If

        '措施定额计算
        If TabFbFormula.SelectedIndex = 4 Then
            GRBFbqd.Text = "措施定额计算式子"
            If CsQdDeIsload Then Exit Sub
            CsQdDeIsload = True

            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdDeView
                fbqdObj.init(TreeCSqdde, CsqdResultcol, CsdeResultCol, sgCsqdResultcol, sgCsdeResultCol, unionCsqdResultcol, unionCsdeResultCol, Nothing, Nothing)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdDeTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeCSqdde)
            ShowInfoInStatus(TreeCSqdde, 1, 2, 3, tlStatusCsqdde)
        End If
        If TabFbFormula.SelectedIndex = 5 Then
            GRBFbqd.Text = "措施定额计价计算式子"
            If CsDeJJIsload Then Exit Sub
            CsDeJJIsload = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbdejjObj As New ReportCommonLib.FbDeJJView
                fbdejjObj.init(TreeCSJJ, CsdeResultCol, sgCsdeResultCol, unionCsdeResultCol)
                fbdejjObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbdejjObj.AddTree(fbdejjObj.list)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeCSJJ)
            ShowInfoInStatus(TreeCSJJ, 1, 2, 3, tlStatusCsdejj)
        End If
    End Sub

    ''' <summary>
    ''' Once-only flags for the three TabControCuos pages; this file sets them to True on first
    ''' visit and never clears them.
    ''' </summary>
    Private CsQdIsload1 As Boolean
    Private CsQdDeIsload1 As Boolean
    Private CsDeJJIsload1 As Boolean

    ''' <summary>
    ''' Unlike the TabFbFormula version this does not expand the trees after loading, and all three
    ''' pages report to tlStatusCsqd1.
    ''' </summary>
    Private Sub LoadCSQDDE()
        If TabControCuos.SelectedIndex = 0 Then
            GRBCS.Text = "措施清单计算式子"
            If CsQdIsload1 Then Exit Sub
            CsQdIsload1 = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdView
                fbqdObj.init(tlCsqd1, CsqdResultcol, sgCsqdResultcol, unionCsqdResultcol)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()

            End Try
            ShowInfoInStatus(tlCsqd1, 1, 2, 3, tlStatusCsqd1)
        End If

        '措施定额计算
        If TabControCuos.SelectedIndex = 1 Then
            GRBCS.Text = "措施定额计算式子"
            If CsQdDeIsload1 Then Exit Sub
            CsQdDeIsload1 = True

            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbqdObj As New ReportCommonLib.FbQdDeView
                fbqdObj.init(TreeCSqdde1, CsqdResultcol, CsdeResultCol, sgCsqdResultcol, sgCsdeResultCol, unionCsqdResultcol, unionCsdeResultCol, Nothing, Nothing)
                fbqdObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbqdObj.AddFbQdDeTree(fbqdObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)

            Finally
                zzObj.EndProgress()
            End Try
            ShowInfoInStatus(TreeCSqdde1, 1, 2, 3, tlStatusCsqd1)
        End If
        If TabControCuos.SelectedIndex = 2 Then
            GRBCS.Text = "措施定额计价计算式子"
            If CsDeJJIsload1 Then Exit Sub
            CsDeJJIsload1 = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim fbdejjObj As New ReportCommonLib.FbDeJJView
                fbdejjObj.init(TreeCSJJ1, CsdeResultCol, sgCsdeResultCol, unionCsdeResultCol)
                fbdejjObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                fbdejjObj.AddTree(fbdejjObj.list)

            Finally
                zzObj.EndProgress()
            End Try
            ShowInfoInStatus(TreeCSJJ1, 1, 2, 3, tlStatusCsqd1)

        End If
    End Sub

    ''' <summary>
    ''' Delegates to the parameterless LoadGCLQDDE.
    ''' </summary>
    Private Sub TabDORLETOR_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabDORLETOR.SelectedIndexChanged
        LoadGCLQDDE()
    End Sub


    ''' <summary>
    ''' Highlights tvSelectedNode in tv and builds component keys like SelectGj, except that a leaf
    ''' contributes its bare text instead of "parent|leaf"; a branch still yields "parent|leaf" keys
    ''' through AddClassName.
    ''' </summary>
    Private Sub LoadGCLQDDE_auto(tvSelectedNode As TreeNode, tv As TreeView)
        Dim nd As TreeNode
        For i As Integer = 0 To tv.Nodes.Count - 1
            nd = tv.Nodes(i)
            nd.BackColor = Color.White
            If nd.Nodes.Count <> 0 Then
                SetColor(nd)
            End If
        Next
        Dim classname() As String = Nothing
        nd = tvSelectedNode
        nd.BackColor = Color.SkyBlue
        If nd.Nodes.Count = 0 Then
            ReDim classname(0)
            classname(0) = nd.Text
        Else
            '如果子节点是父节点 需要找出子节点
            AddClassName(nd, classname)
        End If
        '工程量

        DORLETOR_FBQDIsLoad = False
        ' DORLETOR_FBQDIsLoad is cleared just above, so the check below never exits. Every call
        ' on tab 0 rebuilds the tree for the current selection.
        If TabZong.SelectedTab.Name = "qddegcl" AndAlso TabDORLETOR.SelectedIndex = 0 Then
            GRBDorletor.Text = "分部清单工程量（不含定额）"

            If DORLETOR_FBQDIsLoad Then Exit Sub
            DORLETOR_FBQDIsLoad = True

            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim qddegclObj As New ReportCommonLib.FbQdView
                ' Tab 0 uses the auto result collections and limits its tree to the keys in
                ' classname, so each new selection changes what it shows.
                qddegclObj.init(tlGclqd, autoQdkResultCol, autoSgqdkResultCol, autoUnionqdkResultCol)
                qddegclObj.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                qddegclObj.AddDORLETORTree(classname, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, True, "")
            Finally
                zzObj.EndProgress()
            End Try

            ExpandNodesByLevel(1, tlGclqd)
            ShowInfoInStatus(tlGclqd, 1, 3, 6, tlStatusGclqd)
            tlGclqd.Focus()
        ElseIf TabZong.SelectedTab.Name = "qddegcl" AndAlso TabDORLETOR.SelectedIndex = 1 Then
            GRBDorletor.Text = "分部清单工程量（含定额）"
            If DORLETOR_FBQdDeIsLoad Then Exit Sub
            DORLETOR_FBQdDeIsLoad = True
            Dim zzObj As New ReportCommonLib.LoadingProgressClass
            Try
                zzObj.StartProgress("正在取数据")
                Dim qddegclObj As New ReportCommonLib.FbQdDeView
                ' colQDDEDJ is handed to the view before init and DataInsert run.
                qddegclObj.colQDDEDJ = colQDDEDJ
                qddegclObj.init(TreeQdDeResult, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol,
                         unionqdkResultCol, unionDekResultCol, Nothing, Nothing)
                qddegclObj.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                qddegclObj.AddDORLETORTree(qddegclObj.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, True)

            Finally
                zzObj.EndProgress()
            End Try
            ExpandNodesByLevel(1, TreeQdDeResult)
            ' Status arguments 1, 4 and 5 here and 1, 3 and 6 on tab 0 differ from the 1, 2, 3
            ' used by the formula pages.
            ShowInfoInStatus(TreeQdDeResult, 1, 4, 5, tlStatusGclqdde)

        End If

    End Sub
End Class
