' Drives the automatic-report tabs of ChaKanReportForm. Clicking a node in the section tree
' tvFBName_auto builds a class-name list and fills either ItemTree (tab 0) or tlCSQD_auto (tab 1)
' through FbQdView. Clicking a level-1 row in either tree builds a grouped detail tree in
' FirstTreeList or SecondTreeList from a result dictionary keyed by section name plus item code.
' Focusing a level-2 detail row lists its stored attributes, and double-clicking it passes its id
' to ShowElementsCenterAndHighlight. The selected tab index decides which tree, dictionary and
' status bar every handler uses, and s_isShowZero, m_isRuleFrmShow and m_isCheckFrmShow are shared
' between handlers.
Imports ReportCommonLib
Imports System.Data.SqlClient
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Imports ReportCommonLib.ReportBaseClass
Imports ReportCommonLib.ReportAlgrithom

Imports ReportCommonLib.ReportSqlBaseClassN
Imports CommonLib.SQLite
Imports SqlDbOperating

Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Repaints the section tree, works out which class names and section name the clicked node
    ''' stands for, and rebuilds the tree list of the current tab from them. Top-level nodes are
    ''' first reset to white, and SetColor is applied only to those that have children. The clicked
    ''' node is then painted sky blue, so exactly one selection stands out.
    ''' </summary>
    Private Sub LoadGCLQDDE_auto(tvSelectedNode As TreeNode, tv As TreeView)
        Dim tempNode As TreeNode
        Dim FBName As String = ""
        Dim classname() As String
        Dim scount As Integer = tv.Nodes.Count - 1
        Dim i As Integer

        For i = 0 To scount

            tempNode = tv.Nodes(i)
            tempNode.BackColor = Color.White
            If tempNode.Nodes.Count = 0 Then Continue For
            SetColor(tempNode)
        Next

        classname = Nothing

        tempNode = tvSelectedNode
        tempNode.BackColor = Color.SkyBlue
        ' A leaf gives a one-item list of its own text, and its parent's text becomes FBName. For
        ' example, clicking leaf "X" under "Y" yields classname = {"X"} and FBName = "Y". A
        ' top-level leaf leaves FBName empty.
        If tempNode.Nodes.Count = 0 Then
            ReDim classname(0)
            classname(0) = tempNode.Text
            If Not tempNode.Parent Is Nothing Then FBName = tempNode.Parent.Text
        Else
            If tempNode.Parent Is Nothing Then
                '如果是各分部
                If tempNode.Nodes(0).Nodes.Count = 0 Then
                    '如果第一个子节点没有子节点则是分部
                    AddClassName(tempNode, classname)
                Else
                    ' Here the root's children have children of their own, so each child is
                    ' collected in turn into the same classname array, and FBName stays empty.
                    For Each child As TreeNode In tempNode.Nodes
                        AddClassName(child, classname)
                    Next
                End If

            Else
                '如果是具体分部分项
                FBName = tempNode.Text
                ' A non-root node with children is itself a section, so its text is FBName and its
                ' subtree supplies the class names.
                AddClassName(tempNode, classname)

            End If
        End If

        '工程量清单
        DORLETOR_FBQDIsLoad = False

        ' Tab 0 pairs ItemTree with m_dicFbfxmxDataResultKeyIsFBNameAndXmbh and the qdk result
        ' columns. Tab 1 pairs tlCSQD_auto with m_dicCsmxDataResultKeyIsFBNameAndXmbh and the csqd
        ' columns. Any other index loads nothing.
        If tabControlFBFXQD_auto.SelectedIndex = 0 Then

            If DORLETOR_FBQDIsLoad Then
                Exit Sub
            End If
            DORLETOR_FBQDIsLoad = True
            Dim progressclass = New LoadingProgressClass
            ' Finally closes the progress indicator even when FbQdView throws. The exception still
            ' propagates, so the expand, status and focus steps below are then skipped.
            Try
                progressclass.StartProgress("正在加载,请稍后...")

                ' FbQdView is used in a fixed order: assign the result dictionary, init with the
                ' target tree and three column sets, DataInsert with the display flags, then
                ' AddWaterDORLETORTree with the class names and FBName from above.
                Dim fbview As New FbQdView()
                fbview.m_dicDataResultKeyIsFBNameAndXmbh = m_dicFbfxmxDataResultKeyIsFBNameAndXmbh
                fbview.init(ItemTree, autoQdkResultCol, autoSgqdkResultCol, autoUnionqdkResultCol)
                fbview.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                fbview.AddWaterDORLETORTree(classname, s_isShowCharacter, False, s_isAfterArrangement,
                                       s_isUnitTransform, True, "prjstandardclass", False, True, FBName, s_isShowZero, singleName)
            Finally
                progressclass.EndProgress()

            End Try
            ExpandNodesByLevel(1, ItemTree)
            ShowInfoInStatus(ItemTree, 1, 3, 5, tlstatusFBFXQD_auto)
            ItemTree.Focus()
        Else

            DORLETOR_CSQDIsload = False

            If tabControlFBFXQD_auto.SelectedIndex = 1 Then

                If DORLETOR_CSQDIsload Then
                    Exit Sub
                End If
                DORLETOR_CSQDIsload = True
                Dim progressclass = New LoadingProgressClass
                Try
                    progressclass.StartProgress("正在加载,请稍后...")

                    ' Same sequence as the tab 0 branch, but against the measures tree, its
                    ' columns and its own result dictionary.
                    Dim fbview As New FbQdView()
                    fbview.m_dicDataResultKeyIsFBNameAndXmbh = m_dicCsmxDataResultKeyIsFBNameAndXmbh
                    fbview.init(tlCSQD_auto, autoCsqdResultcol, autoSgCsqdResultcol, autoUnionCsqdResultcol)
                    fbview.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                    fbview.AddWaterDORLETORTree(classname, s_isShowCharacter, False, s_isAfterArrangement,
                                           s_isUnitTransform, True, "prjstandardclass",
                                            False, True, FBName, s_isShowZero, singleName)
                Finally
                    progressclass.EndProgress()
                End Try

                ExpandNodesByLevel(1, tlCSQD_auto)
                ShowInfoInStatus(tlCSQD_auto, 1, 3, 5, tlstatusCSQD_auto)
                tlCSQD_auto.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only on the tree of the selected tab. Other tab indexes do nothing.
    ''' </summary>
    Private Sub btnExpandAll_auto_Click(sender As Object, e As EventArgs) Handles btnExpandAll_auto.Click
        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            ItemTree.ExpandAll()
        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then
            tlCSQD_auto.ExpandAll()
        End If

    End Sub

    Private Sub btnColapseAll_auto_Click(sender As Object, e As EventArgs) Handles btnColapseAll_auto.Click
        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            ItemTree.CollapseAll()
        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then
            tlCSQD_auto.CollapseAll()
        End If

    End Sub

    ''' <summary>
    ''' The node is made the tree's SelectedNode after loading, so the tab-change handler can reload
    ''' the same node later.
    ''' </summary>
    Private Sub tvFBName_auto_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvFBName_auto.NodeMouseClick
        LoadGCLQDDE_auto(e.Node, tvFBName_auto)
        tvFBName_auto.SelectedNode = e.Node

    End Sub

    ''' <summary>
    ''' A new ZdytemplateFrm is created on every click but shown only while m_isRuleFrmShow is
    ''' False. It is shown owned by the host application's main window. The flag is set once it is
    ''' shown, so a second window is not opened while one is up.
    ''' </summary>
    Private Sub btnSetRule_auto_Click(sender As Object, e As EventArgs) Handles btnSetRule_auto.Click
        Dim zdf = New CommonLib.ZdytemplateFrm()
        If Not m_isRuleFrmShow Then
            Dim rvtWindow = System.Windows.Forms.Control.FromHandle(Autodesk.Windows.ComponentManager.ApplicationWindow)
            zdf.g_db = g_db
            zdf.Show(rvtWindow)
            m_isRuleFrmShow = True

        End If

        ' Closing the window runs ResetRuleFormState, which clears the flag so the button can show
        ' the rule window again.
        AddHandler zdf.FormClosing, AddressOf ResetRuleFormState

    End Sub

    Private Sub ResetRuleFormState()
        m_isRuleFrmShow = False
    End Sub


    ''' <summary>
    ''' Reloads the tree list for the newly chosen tab. If no section node is selected, the first
    ''' root node is selected and loaded, so the tab is filled whenever the section tree has nodes.
    ''' </summary>
    Private Sub tabControlFBFXQD_auto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabControlFBFXQD_auto.SelectedIndexChanged
        If Not tvFBName_auto Is Nothing AndAlso tvFBName_auto.Nodes.Count > 0 Then
            If Not tvFBName_auto.SelectedNode Is Nothing Then
                LoadGCLQDDE_auto(tvFBName_auto.SelectedNode, tvFBName_auto)
            Else
                tvFBName_auto.SelectedNode = tvFBName_auto.Nodes(0)
                LoadGCLQDDE_auto(tvFBName_auto.Nodes(0), tvFBName_auto)
            End If
        End If
    End Sub

    Private Sub btnCheck_auto_Click(sender As Object, e As EventArgs) Handles btnCheck_auto.Click

        Dim qdde = New ReportCommonLib.TJ.AutoQDDEApplication()
        ' ApplyQDByZdyResult is given the unmatched-bill and unmatched-quota dictionaries together
        ' with AutoMode.AotuCal2, before the check window reads m_dicUnMatchedQD.
        qdde.ApplyQDByZdyResult(Nothing, m_dicUnMatchedQD, m_dicUnMatchedDE, ReportCommonLib.TJ.AutoMode.AotuCal2)

        Dim checkfrm = New ReportCheckFrm()
        ' Copies the unmatched dictionary into a new one whose keys are converted with CStr. The
        ' ?. operator makes the check form receive Nothing when the source is Nothing.
        checkfrm.m_dicUnMatchedQD = m_dicUnMatchedQD?.ToDictionary(Function(kv) CStr(kv.Key), Function(kv) kv.Value)
        checkfrm.m_dicNotShowResultType = m_dicNotShowResultType
        checkfrm.isSw = True
        ' Same single-window guard as the rule form, using m_isCheckFrmShow and
        ' ResetCheckFormState.
        If Not m_isCheckFrmShow Then
            Dim rvtWindow = System.Windows.Forms.Control.FromHandle(Autodesk.Windows.ComponentManager.ApplicationWindow)

            checkfrm.Show(rvtWindow)
            m_isCheckFrmShow = True

        End If
        AddHandler checkfrm.FormClosing, AddressOf ResetCheckFormState
    End Sub

    Private Sub ResetCheckFormState()
        m_isCheckFrmShow = False
    End Sub

    ''' <summary>
    ''' Exports the tree of the current tab to PDF with the same title and layout arguments.
    ''' ExportPDF runs only when ReportInit returns True.
    ''' </summary>
    Private Sub btnExportPdf_Click(sender As Object, e As EventArgs) Handles btnExportPdf.Click
        Dim doc As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Dim pagecount = 5
            Dim fbfxgclqdrpt As New SumModeReport
            If fbfxgclqdrpt.ReportInit(ItemTree, doc, pagecount, "工程量清单汇总表", "",
                            ItemTree.Columns, False, False,
                            3, ReportMode.DCitem2, True) Then
                fbfxgclqdrpt.ExportPDF()
            End If

        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then
            Dim pagecount = 5
            Dim csgclqdrpt As New SumModeReport
            If csgclqdrpt.ReportInit(tlCSQD_auto, doc, pagecount, "工程量清单汇总表", "",
                            tlCSQD_auto.Columns, False, False,
                           3, ReportMode.DCitem2, True) Then
                csgclqdrpt.ExportPDF()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Fills tlDest with a three-level tree (component class, member name, individual result) for
    ''' one bill row. The lookup key is fbName concatenated with xmbh, e.g. "A" + "010101" gives
    ''' "A010101". tlDest is cleared first, so any blank argument, missing key or empty list leaves
    ''' it empty rather than showing stale rows.
    ''' </summary>
    Private Sub BindFbDetailResult(ByVal dicDataResultKeyIsFBNameAndXmbh As Dictionary(Of String, ArrayList),
                                            ByVal fbName As String,
                                            ByVal xmbh As String, ByRef tlDest As TreeList)
        tlDest.Nodes.Clear()
        If String.IsNullOrWhiteSpace(fbName) OrElse String.IsNullOrWhiteSpace(xmbh) Then
            Exit Sub
        End If
        If dicDataResultKeyIsFBNameAndXmbh Is Nothing OrElse
                       dicDataResultKeyIsFBNameAndXmbh.Count = 0 OrElse
                        Not dicDataResultKeyIsFBNameAndXmbh.ContainsKey(fbName + xmbh) Then
            Exit Sub
        End If

        Dim lstSgQDResult As ArrayList = dicDataResultKeyIsFBNameAndXmbh(fbName + xmbh)
        If lstSgQDResult Is Nothing OrElse lstSgQDResult.Count = 0 Then
            Exit Sub
        End If
        ' Sorts the list stored in the dictionary in place with FBDetailResultOrder. Groups below
        ' are created in the order this sorted list first yields each class and member name.
        lstSgQDResult.Sort(New FBDetailResultOrder)
        Dim dicCpt_Lst_KeepOrder As New Dictionary(Of String, Dictionary(Of String, ArrayList))

        Dim dicGj As Dictionary(Of String, ArrayList) = Nothing
        Dim lstGj As ArrayList = Nothing


        Dim dataResultTmp As DataResluts
        For Each result As DataResluts In lstSgQDResult
            dataResultTmp = result
            ' Results with a blank class are dropped. A result with a class but a blank member
            ' name still creates the class entry, which may end up with no members and is removed
            ' further down.
            If String.IsNullOrWhiteSpace(dataResultTmp.cptclass) Then
                Continue For
            End If

            If dicCpt_Lst_KeepOrder.ContainsKey(dataResultTmp.cptclass) Then
                dicGj = dicCpt_Lst_KeepOrder(dataResultTmp.cptclass)
            Else
                dicGj = New Dictionary(Of String, ArrayList)
                dicCpt_Lst_KeepOrder.Add(dataResultTmp.cptclass, dicGj)
            End If

            If String.IsNullOrWhiteSpace(dataResultTmp.Gj_name) Then
                Continue For
            End If
            If dicGj.ContainsKey(dataResultTmp.Gj_name) Then
                lstGj = dicGj(dataResultTmp.Gj_name)
            Else
                lstGj = New ArrayList
                dicGj.Add(dataResultTmp.Gj_name, lstGj)
            End If
            lstGj.Add(dataResultTmp)

        Next
        For Each cptclass As String In dicCpt_Lst_KeepOrder.Keys
            ' Rows hold three columns: name, amount and id. Group rows leave amount and id blank
            ' until totals are known.
            Dim arrExp() As String = {cptclass, "", ""}
            Dim cptclassNode As TreeListNode = tlDest.Nodes.Add(arrExp)
            If dicCpt_Lst_KeepOrder.Values Is Nothing OrElse dicCpt_Lst_KeepOrder.Values.Count = 0 Then
                Continue For
            End If
            For Each gjname As String In dicCpt_Lst_KeepOrder(cptclass).Keys
                Dim arrExp2() As String = {gjname, "", ""}
                Dim goujianNode As TreeListNode = cptclassNode.Nodes.Add(arrExp2)
                If dicCpt_Lst_KeepOrder(cptclass)(gjname) Is Nothing OrElse
                    dicCpt_Lst_KeepOrder(cptclass)(gjname).Count = 0 Then
                    Continue For
                End If

                Dim count As Double = 0
                For Each resultData As DataResluts In dicCpt_Lst_KeepOrder(cptclass)(gjname)
                    Dim dtrlt As DataResluts = resultData
                    ' Leaf rows carry position, result and fid. Zero results are skipped, the
                    ' shown amount is rounded to 3 decimals, and the member total adds these
                    ' rounded values. For example, 1.23456 and 2.0004 show as 1.235 and 2,
                    ' totalling 3.235.
                    Dim arr() As String = {dtrlt.position, dtrlt.result, dtrlt.fid}
                    If dtrlt.result = 0 Then
                        Continue For
                    End If
                    arr(1) = Math.Round(dtrlt.result, 3)
                    Dim sonNode As TreeListNode = goujianNode.Nodes.Add(arr)
                    If Not String.IsNullOrWhiteSpace(dtrlt.result) Then
                        count += Math.Round(dtrlt.result, 3)

                    End If
                Next

                ' A member whose results were all zero has no rows and a zero total, so its node
                ' is removed. Otherwise the rounded total goes into column 1.
                If count = 0 Then
                    goujianNode.Remove()
                Else
                    goujianNode.SetValue(1, Math.Round(count, 3))
                End If
            Next
            ' A class left without member nodes is removed, so only classes with non-zero results
            ' remain.
            If cptclassNode.Nodes.Count = 0 Then
                cptclassNode.Remove()
            End If
        Next
        tlDest.ExpandAll()
    End Sub

    Private Sub btnExpandFbfxqdmx_Click(sender As Object, e As EventArgs) Handles btnExpandFbfxqdmx.Click
        FirstTreeList.ExpandAll()
    End Sub

    Private Sub btnCollapseFbfxqdmx_Click(sender As Object, e As EventArgs) Handles btnCollapseFbfxqdmx.Click
        FirstTreeList.CollapseAll()
    End Sub

    Private Sub btnExpandCsqdmx_Click(sender As Object, e As EventArgs) Handles btnExpandCsqdmx.Click
        SecondTreeList.ExpandAll()
    End Sub

    Private Sub btnCollapseCsqdmx_Click(sender As Object, e As EventArgs) Handles btnCollapseCsqdmx.Click
        SecondTreeList.CollapseAll()
    End Sub

    ''' <summary>
    ''' Only a level-1 row identifies a bill item. FBName comes from column 1 of its parent and xmbh
    ''' from its own column 1. Any other level leaves both empty, so BindFbDetailResult just clears
    ''' FirstTreeList.
    ''' </summary>
    Private Sub tlFBFXGCLQD_auto_MouseClick(sender As Object, e As MouseEventArgs) Handles ItemTree.MouseClick
        Dim selectionNodes As TreeListMultiSelection = ItemTree.Selection
        If selectionNodes Is Nothing OrElse selectionNodes.Count = 0 Then
            Exit Sub
        End If
        Dim FBName = ""
        Dim xmbh = ""
        Dim CurSelectedNode = selectionNodes(0)

        If CurSelectedNode.Level = 1 Then
            FBName = CurSelectedNode.ParentNode(1)
            xmbh = CurSelectedNode(1)
        End If
        BindFbDetailResult(m_dicFbfxmxDataResultKeyIsFBNameAndXmbh, FBName, xmbh, FirstTreeList)
    End Sub

    ''' <summary>
    ''' Same as the ItemTree handler, but reads the measures dictionary and fills SecondTreeList.
    ''' </summary>
    Private Sub tlCSQD_auto_MouseClick(sender As Object, e As MouseEventArgs) Handles tlCSQD_auto.MouseClick
        Dim selectionNodes As TreeListMultiSelection = tlCSQD_auto.Selection
        If selectionNodes Is Nothing OrElse selectionNodes.Count = 0 Then
            Exit Sub
        End If
        Dim FBName = ""
        Dim xmbh = ""
        Dim CurSelectedNode = selectionNodes(0)

        If CurSelectedNode.Level = 1 Then
            FBName = CurSelectedNode.ParentNode(1)
            xmbh = CurSelectedNode(1)
        End If
        BindFbDetailResult(m_dicCsmxDataResultKeyIsFBNameAndXmbh, FBName, xmbh, SecondTreeList)
    End Sub

    ''' <summary>
    ''' The character list is cleared first, so non-detail rows show nothing. Level 2 is the result
    ''' row built by BindFbDetailResult, whose column 2 holds the fid and whose parent's column 0
    ''' holds the member name.
    ''' </summary>
    Private Sub tlFbfxqdmx_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles FirstTreeList.FocusedNodeChanged
        Dim selectionNodes As TreeListMultiSelection = FirstTreeList.Selection
        tlCharacter_fb.Nodes.Clear()
        If selectionNodes Is Nothing OrElse selectionNodes.Count = 0 Then
            Exit Sub
        End If
        Dim CurSelectedNode As TreeListNode = selectionNodes(0)
        If CurSelectedNode.Level <> 2 Then
            Exit Sub
        End If
        If (Not IsNumeric(CurSelectedNode(2))) Then
            Exit Sub
        End If

        Dim gjId As Integer = CInt(CurSelectedNode(2))
        Dim gjName As String = CurSelectedNode.ParentNode(0).ToString()
        AddCharacterList(gjName, gjId, tlCharacter_fb)
        tlCharacter_fb.ExpandAll()

    End Sub

    ''' <summary>
    ''' Looks up the row with the given id and lists its attributes in tl. Two fixed rows come
    ''' first: the type name and the holeRoomCharacter value. Then designAttribute is split on "∑",
    ''' and each piece is split at its first "∏" into name and value. For example, "A∏1∑B∏2" adds
    ''' (A,1) and (B,2). A missing row or empty designAttribute adds nothing at all, not even the
    ''' two fixed rows.
    ''' </summary>
    Private Sub AddCharacterList(ByVal gjName As String, ByVal gjId As Integer, ByRef tl As TreeList)
        ' gjId is an Integer, so the formatted id is always plain digits.
        Dim sqlstr As String = String.Format("select designAttribute,holeRoomCharacter from revit_分项工程清单 where id={0}", gjId)
        Dim resultSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, resultSet, "")

        If resultSet Is Nothing OrElse resultSet.Tables.Count = 0 OrElse resultSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim designAttribute As String = resultSet.Tables(0).Rows(0)(0).ToString()

        If String.IsNullOrEmpty(designAttribute) Then
            Exit Sub
        End If
        Dim arr As String() = designAttribute.Split("∑"c)


        Dim nodeArr1() As String = {"分项工程类型名称", gjName}
        tl.Nodes.Add(nodeArr1)

        Dim nodeArr2() As String = {"默认特征值", resultSet.Tables(0).Rows(0)(1).ToString()}
        tl.Nodes.Add(nodeArr2)

        For Each strAll In arr
            If String.IsNullOrWhiteSpace(strAll) Then
                Continue For
            End If
            Dim str = strAll.Substring(0, strAll.IndexOf("∏"))
            Dim strval = strAll.Substring(strAll.IndexOf("∏") + 1)
            ' Pieces with an empty name, such as "∏5", are not listed.
            If Not str Is Nothing AndAlso str.Length > 0 Then
                Dim nodeArr3() As String = {str, strval}
                tl.Nodes.Add(nodeArr3)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Double-clicking a level-2 result row converts its column 2 id with CInt and hands it,
    ''' together with m_uidoc, to ShowElementsCenterAndHighlight. Empty or blank ids are ignored.
    ''' </summary>
    Private Sub tlFbfxqdmx_DoubleClick(sender As Object, e As EventArgs) Handles FirstTreeList.DoubleClick
        If (FirstTreeList.Selection Is Nothing OrElse FirstTreeList.Selection.Count = 0) Then
            Exit Sub
        End If
        Dim node As TreeListNode = FirstTreeList.Selection(0)
        If node.Level <> 2 Then
            Exit Sub
        End If
        If node(2) Is Nothing Then
            Exit Sub
        End If
        Dim value As String = node(2)
        Dim elementId As Integer = 0
        If Trim(value) = "" Then
            Exit Sub
        End If
        elementId = CInt(value)
        ShowElementsCenterAndHighlight(m_uidoc, elementId)
    End Sub

    ''' <summary>
    ''' Mirror of the FirstTreeList focus handler for the measures detail tree, writing into
    ''' tlCharacter_cs.
    ''' </summary>
    Private Sub tlcsqdmx_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles SecondTreeList.FocusedNodeChanged
        Dim selectionNodes As TreeListMultiSelection = SecondTreeList.Selection
        tlCharacter_cs.Nodes.Clear()
        If selectionNodes Is Nothing OrElse selectionNodes.Count = 0 Then
            Exit Sub
        End If
        Dim CurSelectedNode As TreeListNode = selectionNodes(0)
        If CurSelectedNode.Level <> 2 Then
            Exit Sub
        End If
        If (Not IsNumeric(CurSelectedNode(2))) Then
            Exit Sub
        End If


        Dim gjId As Integer = CInt(CurSelectedNode(2))
        Dim gjName As String = CurSelectedNode.ParentNode(0).ToString()
        AddCharacterList(gjName, gjId, tlCharacter_cs)
        tlCharacter_cs.ExpandAll()
    End Sub

    ''' <summary>
    ''' Mirror of the FirstTreeList double-click handler for SecondTreeList.
    ''' </summary>
    Private Sub tlcsqdmx_DoubleClick(sender As Object, e As EventArgs) Handles SecondTreeList.DoubleClick
        If (SecondTreeList.Selection Is Nothing OrElse SecondTreeList.Selection.Count = 0) Then
            Exit Sub
        End If
        Dim node As TreeListNode = SecondTreeList.Selection(0)
        If node.Level <> 2 Then
            Exit Sub
        End If
        If node(2) Is Nothing Then
            Exit Sub
        End If
        Dim value As String = node(2)
        Dim elementId As Integer = 0
        If Trim(value) = "" Then
            Exit Sub
        End If
        elementId = CInt(value)
        ShowElementsCenterAndHighlight(m_uidoc, elementId)
    End Sub

    ''' <summary>
    ''' Toggles the detail panel of the split container that belongs to the current tab.
    ''' </summary>
    Private Sub btnShowDetail_Click(sender As Object, e As EventArgs) Handles btnShowDetail.Click
        Select Case tabControlFBFXQD_auto.SelectedIndex
            Case 0
                SplitContainer_fbfxqdmx.Panel2Collapsed = Not SplitContainer_fbfxqdmx.Panel2Collapsed
            Case 1
                SplitContainer_csqdmx.Panel2Collapsed = Not SplitContainer_csqdmx.Panel2Collapsed
        End Select
    End Sub

    ''' <summary>
    ''' s_isShowZero is read by BindFBName_Auto and by later tree loads, so it is stored before the
    ''' section tree is rebound and the data is reinitialised and repainted.
    ''' </summary>
    Private Sub chkShowZero_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowZero.CheckedChanged
        s_isShowZero = chkShowZero.Checked

        BindFBName_Auto(m_dicNotShowResultType, s_isShowZero, tvFBName_auto)
        InitData()
        RepaintData()
    End Sub

    ''' <summary>
    ''' Each chosen CSV is handed to a new PriceOperation with SetPriceData(filename, 1). Any
    ''' exception stops the loop, so later files are not read, and its message is shown. The combo
    ''' lists are refreshed after success or failure, but Exit Sub skips the refresh when the dialog
    ''' is cancelled.
    ''' </summary>
    Private Sub btnGetPrice_Click(sender As Object, e As EventArgs) Handles btnGetPrice.Click
        Dim filenames As String() = Nothing
        Try

            filenames = OpenFile()

            If filenames Is Nothing Then
                Exit Sub
            End If
            For Each filename As String In filenames
                If String.IsNullOrEmpty(filename) Then
                    Continue For
                End If

                Dim priceOper = New PriceOperation()
                priceOper.SetPriceData(filename, 1)
            Next


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        '刷新下拉列表的数据源
        RefreshComboxDataSource()

    End Sub

    '打开某个文本文件
    Private Function OpenFile() As String()
        ' Returns every selected .csv path, or Nothing when the dialog is not confirmed with OK.
        Dim openDialog As OpenFileDialog = New OpenFileDialog()
        With openDialog
            .Filter = "文本文件(*.csv)|*.csv"
            .Multiselect = True
        End With
        If openDialog.ShowDialog() = DialogResult.OK Then
            Return openDialog.FileNames
        End If
        Return Nothing
    End Function

    Private Sub btnDeletePrice_Click(sender As Object, e As EventArgs) Handles btnDeletePrice.Click
        ' TRUNCATE removes every row of the price table at once.
        Dim sql = "truncate table  price"
        g_db.SqlParameters.Clear()

        ' The success message appears only when ExecSQLPara returns True. The combo lists are
        ' refreshed in both cases.
        If g_db.ExecSQLPara(sql, True, "删除价格失败！", CommandType.Text) Then
            MessageBox.Show(Me, "删除价格成功！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        RefreshComboxDataSource()
    End Sub


End Class
