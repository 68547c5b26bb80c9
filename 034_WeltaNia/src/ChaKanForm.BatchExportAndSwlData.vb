' Builds a multi-sheet Excel workbook from the reports chosen in a batch-export dialog, and keeps
' the on-screen quantity views in step with the rule radio buttons. For each checked report, the
' export handler fills a throwaway DevExpress TreeList through a view object, calling init, then
' DataInsert, then a tree-building method. It hands that list and a sheet name to the matching
' BatchExport method, and calls Save once after the loop. The rule radio handlers store the choice
' in a form flag, then call InitSwlData to clear cached state before RepaintSwlData rebuilds the
' tab that is showing. Double-clicking a custom-summary row passes that row's element ids to
' FocusElements.
Imports Az3D.Base
Imports NPOI.SS.UserModel
Imports SqlDB
Imports System.Data.SQLite
Imports Autodesk.Revit.UI
Imports ReportCommonLib

Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole batch export from one dialog by walking the top level of tlType once. Most
    ''' entries are exported when their own node is checked. 清单定额明细, 清单定额汇总表 and 自定义报表 ignore the
    ''' parent's check and export each checked child instead. Save is only reached after the loop,
    ''' so an exception while building any sheet leaves the method with no workbook saved.
    ''' </summary>
    Private Sub btnBatchExport_Click(sender As Object, e As EventArgs) Handles btnBatchExport.Click
        ' The Using disposes the dialog on every path, including the early Return when
        ' BatchExport.Init fails.
        Using frm As New BatchExportForm

        ' tv is filled once, before the dialog is shown, from the QD-rule radio's state at that
        ' moment. It is given to the dialog and later searched by name for the 自定义报表 sheets, so
        ' those lookups use the tree exactly as built here.
        Dim tv As New TreeView

        '展示指定的名称节点
        ZdyhzbGjTree_load(frm.rbtnQDRule.Checked, m_dicNotShowReusltType, tv)
        frm.m_tvZdyType = tv

        ' The shared field on BatchExportForm is reset before AddExportType fills tlType, so
        ' nothing from an earlier dialog remains in it.
        BatchExportForm.s_dicZdyhzType = Nothing
        frm.AddExportType(frm.tlType)

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A missing or empty export-type tree skips export entirely, and Save is not called.
            If frm.tlType Is Nothing = False AndAlso frm.tlType.Nodes.Count > 0 Then
                Dim batchExport As New BatchExport()
                Dim sheetNameStr As String = ""

                ' If Init returns False the method returns before any sheet is built or saved.
                If batchExport.Init() = False Then
                    Return
                End If


                ' One progress helper is reused across sheets; several cases replace it with a
                ' fresh instance before starting their own progress.
                Dim w As New LoadingProgressClass()

                ' tempTl is a scratch TreeList with ten columns, all made visible, shared by most
                ' sheets. Every case clears its nodes before filling it, so rows from the previous
                ' sheet are not carried into the next.
                Dim tempTl As New DevExpress.XtraTreeList.TreeList()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()
                tempTl.Columns.Add()

                For Each col As DevExpress.XtraTreeList.Columns.TreeListColumn In tempTl.Columns
                    col.Visible = True
                Next


                For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In frm.tlType.Nodes
                    ' The sheet name starts as the top-level text. Child-level cases overwrite it
                    ' with the child's text, and rule-dependent cases prefix it with 清单规则- or
                    ' 定额规则-.
                    sheetNameStr = node.GetDisplayText(0)
                    Select Case node.GetDisplayText(0)
                        Case "实物量明细"
                            If node.Checked = True Then

                                tempTl.Nodes.Clear()
                                Dim tv2 As New TreeView()
                                AZSWLGjTree_load(m_dicNotShowResultClassname, tv2)
                                ' A root with at least one child is required, otherwise no 实物量明细
                                ' sheet is added. The whole root tv2.Nodes(0) is passed here,
                                ' while RepaintSwlData passes only its first child.
                                If tv2.Nodes.Count > 0 AndAlso tv2.Nodes(0).Nodes.Count > 0 Then
                                    ' The form-level zdyviewObj is cleared, as InitSwlData also
                                    ' does, before Selectzdy fills tempTl for this sheet.
                                    zdyviewObj = Nothing
                                    Me.Selectzdy(tv2.Nodes(0), frm.rbtnQDRule.Checked, tv2, tempTl)

                                    ' Example: with the QD rule checked this sheet is named
                                    ' 清单规则-实物量明细, otherwise 定额规则-实物量明细.
                                    If frm.rbtnQDRule.Checked = True Then

                                        sheetNameStr = "清单规则-" + sheetNameStr
                                    Else
                                        sheetNameStr = "定额规则-" + sheetNameStr
                                    End If
                                    batchExport.ExpQDDEOrSWLExcel(tempTl, sheetNameStr)
                                End If

                            End If
                        Case "实物量汇总"
                            If node.Checked = True Then

                                tempTl.Nodes.Clear()

                                w = New LoadingProgressClass
                                Try
                                    Dim fbfxqdView As New FbQdView
                                    ' The rule radio picks the column sets that feed the view.
                                    ' 清单规则 uses swlQDResultCol and zdyQDUnionqdkResultCol, the
                                    ' other rule uses swlResultCol and zdyUnionqdkResultCol, and
                                    ' both use sgqdkResultCol.
                                    If frm.rbtnQDRule.Checked = True Then
                                        fbfxqdView.init(tempTl, Me.swlQDResultCol, Me.sgqdkResultCol, zdyQDUnionqdkResultCol)
                                        sheetNameStr = "清单规则-" + sheetNameStr
                                    Else
                                        fbfxqdView.init(tempTl, Me.swlResultCol, Me.sgqdkResultCol, zdyUnionqdkResultCol)
                                        sheetNameStr = "定额规则-" + sheetNameStr
                                    End If
                                    fbfxqdView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                    fbfxqdView.AddDORLETORTree(fbfxqdView.list, s_isShowCharacter, True, False, False, True, "sys_qd_xmtz2_Az", False, False)
                                Finally
                                    w.EndProgress()
                                End Try

                                ' Called after the Finally, so it is reached only when the view
                                ' was built without an exception.
                                batchExport.ExpSwlHzExcel(tempTl, sheetNameStr, "")
                            End If

                        Case "清单定额构件明细"
                            If node.Checked = True Then

                                tempTl.Nodes.Clear()
                                Dim tv2 As New TreeView()
                                AZSWLGjTree_load(m_dicNotShowResultClassname, tv2)
                                If tv2.Nodes.Count > 0 AndAlso tv2.Nodes(0).Nodes.Count > 0 Then
                                    ' gjviewObj is cleared before SelectGj, mirroring the
                                    ' zdyviewObj reset above. This sheet keeps its plain name with
                                    ' no rule prefix.
                                    gjviewObj = Nothing
                                    Me.SelectGj(tv2.Nodes(0), tv2, tempTl)
                                    batchExport.ExpQDDEOrSWLExcel(tempTl, sheetNameStr)
                                End If

                            End If


                        Case "清单定额明细"
                            ' Only checked children are exported; the parent's own check state is
                            ' not read. Each child becomes a separate sheet named by the child's
                            ' text.
                            If node.Nodes.Count > 0 Then

                                For Each CsNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes

                                    If CsNode.Checked = False Then
                                        Continue For
                                    End If

                                    sheetNameStr = CsNode.GetDisplayText(0)
                                    Select Case CsNode.GetDisplayText(0)

                                        ' Sub-item sheets use the qdk, sgqdk and unionqdk column
                                        ' sets and pass sys_qd_xmtz2_Az. The measure sheets below
                                        ' use the Csqd and Csde sets and pass sys_qd_xmtz2
                                        ' instead.
                                        Case "分部分项清单"

                                            tempTl.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据 - 清单定额明细（分部分项清单）")
                                                Dim fbfxqdView As New FbQdView
                                                fbfxqdView.init(tempTl, Me.qdkResultCol, Me.sgqdkResultCol, unionqdkResultCol)

                                                fbfxqdView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                fbfxqdView.AddFbQdTree(fbfxqdView.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbFxMxExcel(tempTl, sheetNameStr)

                                        Case "分部分项清单与定额"

                                            tempTl.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据 - 清单定额明细（分部分项清单与定额）")
                                                ' FbQdDeView.init takes bill and norm column sets
                                                ' for the plain, sg and union results, with the last
                                                ' two arguments left as Nothing.
                                                Dim fbfxqdView As New FbQdDeView
                                                fbfxqdView.init(tempTl, Me.qdkResultCol, Me.DekResultCol, Me.sgqdkResultCol, Me.sgDekResultCol, Me.unionqdkResultCol, Me.unionDekResultCol, Nothing, Nothing)
                                                fbfxqdView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                fbfxqdView.AddFbQdDeTree(fbfxqdView.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbFxMxExcel(tempTl, sheetNameStr)

                                        Case "措施清单"

                                            tempTl.Nodes.Clear()
                                            w = New LoadingProgressClass
                                            Try
                                                w.StartProgress("正在取数据")
                                                Dim csclsuView As New FbQdView
                                                csclsuView.init(tempTl, Me.CsqdResultcol, Me.sgCsqdResultcol, Me.unionCsqdResultcol)
                                                csclsuView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                csclsuView.AddFbQdTree(csclsuView.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbFxMxExcel(tempTl, sheetNameStr)

                                        Case "措施清单与定额"

                                            tempTl.Nodes.Clear()
                                            w = New LoadingProgressClass
                                            Try
                                                w.StartProgress("正在取数据")
                                                Dim csclsuView As New FbQdDeView
                                                csclsuView.init(tempTl, Me.CsqdResultcol, Me.CsdeResultCol, Me.sgCsqdResultcol, Me.sgCsdeResultCol, Me.unionCsqdResultcol, Me.unionCsdeResultCol, Nothing, Nothing)
                                                csclsuView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                csclsuView.AddFbQdDeTree(csclsuView.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbFxMxExcel(tempTl, sheetNameStr)

                                        Case "措施定额计价"

                                            tempTl.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据")
                                                ' This sheet uses FbDeJJView, which takes only the
                                                ' Csde norm column sets and builds its tree with
                                                ' AddTree rather than AddFbQdTree.
                                                Dim csclsuView As New FbDeJJView
                                                csclsuView.init(tempTl, Me.CsdeResultCol, Me.sgCsdeResultCol, Me.unionCsdeResultCol)
                                                csclsuView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                csclsuView.AddTree(csclsuView.list)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            ' Every 清单定额明细 child, whatever its view type, is
                                            ' written through ExpFbFxMxExcel.
                                            batchExport.ExpFbFxMxExcel(tempTl, sheetNameStr)

                                    End Select
                                Next

                            End If



                        Case "清单定额汇总表"
                            If node.Nodes.Count > 0 Then

                                For Each CsNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes

                                    If CsNode.Checked = False Then
                                        Continue For
                                    End If

                                    sheetNameStr = CsNode.GetDisplayText(0)
                                    ' A fresh six-column TreeList is built for each checked
                                    ' summary child. Only the two 分部 cases fill it; the two 措施
                                    ' cases fill the shared ten-column tempTl instead.
                                    Dim tempTl2 As New DevExpress.XtraTreeList.TreeList()
                                    tempTl2.Columns.Add()
                                    tempTl2.Columns.Add()
                                    tempTl2.Columns.Add()
                                    tempTl2.Columns.Add()
                                    tempTl2.Columns.Add()
                                    tempTl2.Columns.Add()

                                    For Each col As DevExpress.XtraTreeList.Columns.TreeListColumn In tempTl2.Columns
                                        col.Visible = True
                                    Next
                                    Select Case CsNode.GetDisplayText(0)
                                        Case "分部清单-汇总表"
                                            tempTl2.Nodes.Clear()

                                            Try
                                                w.StartProgress("正在取数据 - 分部清单-汇总表")

                                                Dim Zhbview As New FbQdView
                                                ' 分部 summaries read the auto* result column sets
                                                ' rather than the detail sets used in 清单定额明细.
                                                Zhbview.init(tempTl2, Me.autoQdkResultCol, Me.autoSgqdkResultCol, Me.autoUnionqdkResultCol)

                                                Zhbview.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                ' Characteristics are always shown on this sheet; the
                                                ' field s_isShowCharacter keeps its setting.
                                                Zhbview.AddDORLETORTree(Zhbview.list, True, False, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbfxqdOrCSqdHzbExcel(tempTl2, sheetNameStr)

                                        Case "分部清单含定额-汇总表"
                                            tempTl2.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据 - 分部清单含定额-汇总表")
                                                Dim Zhbview As New FbQdDeView
                                                ' The form's colQDDEDJ is handed to the view before
                                                ' init. The bill-only FbQdView cases do not set it.
                                                Zhbview.colQDDEDJ = Me.colQDDEDJ
                                                Zhbview.init(tempTl2, Me.autoQdkResultCol, Me.autoDekResultCol, Me.autoSgqdkResultCol, Me.autoSgDekResultCol, Me.autoUnionqdkResultCol, Me.autoUnionDekResultCol, Nothing, Nothing)

                                                Zhbview.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                Zhbview.AddDORLETORTree(Zhbview.list, True, s_isAfterArrangement, s_isUnitTransform, False, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            ' Bill-with-norm summaries go to
                                            ' ExpFbfxqddeOrCSqddeHzbExcel, while bill-only
                                            ' summaries go to ExpFbfxqdOrCSqdHzbExcel.
                                            batchExport.ExpFbfxqddeOrCSqddeHzbExcel(tempTl2, sheetNameStr)

                                        Case "措施清单-汇总表"

                                            tempTl.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据")
                                                Dim csqdzonghermView As New FbQdView
                                                csqdzonghermView.init(tempTl, Me.CsqdResultcol, Me.sgCsqdResultcol, Me.unionCsqdResultcol)
                                                csqdzonghermView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                csqdzonghermView.AddDORLETORTree(csqdzonghermView.list, s_isShowCharacter, False, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try

                                            batchExport.ExpFbfxqdOrCSqdHzbExcel(tempTl, sheetNameStr)

                                        Case "措施清单含定额-汇总表"
                                            tempTl.Nodes.Clear()
                                            Try
                                                w.StartProgress("正在取数据")
                                                Dim csqdandzonghermView As New FbQdDeView
                                                csqdandzonghermView.colQDDEDJ = Me.colQDDEDJ
                                                csqdandzonghermView.init(tempTl, Me.CsqdResultcol, Me.CsdeResultCol, Me.sgCsqdResultcol, Me.sgCsdeResultCol, Me.unionCsqdResultcol, Me.unionCsdeResultCol, Nothing, Nothing)
                                                csqdandzonghermView.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)

                                                csqdandzonghermView.AddDORLETORTree(csqdandzonghermView.list, s_isShowCharacter, s_isAfterArrangement, s_isUnitTransform, True, "sys_qd_xmtz2_Az", False, False)
                                            Finally
                                                w.EndProgress()
                                            End Try
                                            batchExport.ExpFbfxqddeOrCSqddeHzbExcel(tempTl, sheetNameStr)


                                    End Select
                                Next

                            End If



                        Case "装饰汇总表"
                            If node.Checked = True Then

                                ' No sheet is added unless ZsTree_load yields a root with at least
                                ' one child. The texts of that root's children are what is passed
                                ' to TreeAdd.
                                Dim zstv As New TreeView()
                                ZsTree_load(zstv)

                                tempTl.Nodes.Clear()
                                If zstv.Nodes.Count > 0 AndAlso zstv.Nodes(0).Nodes.Count > 0 Then

                                    Dim TreeNode As TreeNode = zstv.Nodes(0)
                                    Dim nodeName() As String = Nothing
                                    ' Example: a root with three children gives ReDim nodeName(2),
                                    ' so indices 0 to 2 hold the three child texts in tree order.
                                    If TreeNode.Nodes.Count = 0 Then
                                        ReDim nodeName(0)
                                        nodeName(0) = TreeNode.Text
                                    Else
                                        ReDim nodeName(TreeNode.Nodes.Count - 1)
                                        For i As Integer = 0 To TreeNode.Nodes.Count - 1
                                            nodeName(i) = TreeNode.Nodes(i).Text
                                        Next
                                    End If
                                    w.StartProgress("正在取数据")

                                    Try
                                        Dim zsview As New FjZsView()
                                        ' fjidnameCol comes from the loaded tree's Tag. CType
                                        ' gives Nothing for an empty Tag and throws if the Tag
                                        ' holds an object that is not a Collection.
                                        zsview.fjidnameCol = CType(zstv.Tag, Collection)
                                        zsview.init(tempTl, False)
                                        zsview.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula, False, False, False, False)
                                        zsview.TreeAdd(nodeName, False, False)
                                    Finally
                                        w.EndProgress()
                                    End Try
                                    batchExport.ExpZshzExcel(tempTl, sheetNameStr)
                                End If

                            End If

                        Case "门窗洞汇总表"
                            If node.Checked = True Then

                                Dim mcdtv As New TreeView()
                                MCDTree_load(mcdtv)

                                tempTl.Nodes.Clear()
                                ' This follows the same pattern as 装饰汇总表. There is no sheet unless
                                ' MCDTree_load yields a root with children, and those children's
                                ' texts are passed to MCDViewClass.TreeAdd.
                                If mcdtv.Nodes.Count > 0 AndAlso mcdtv.Nodes(0).Nodes.Count > 0 Then

                                    Dim nodeName() As String = Nothing
                                    Dim TreeNode As TreeNode = mcdtv.Nodes(0)
                                    If TreeNode.Nodes.Count = 0 Then
                                        ReDim nodeName(0)
                                        nodeName(0) = TreeNode.Text
                                    Else
                                        ReDim nodeName(TreeNode.Nodes.Count - 1)
                                        For i As Integer = 0 To TreeNode.Nodes.Count - 1
                                            nodeName(i) = TreeNode.Nodes(i).Text
                                        Next
                                    End If
                                    w.StartProgress("正在取数据")

                                    Try
                                        Dim mcdview As New ReportCommonLib.MCDViewClass
                                        mcdview.init(tempTl)
                                        mcdview.DataInsert(s_isShowNegative, s_isShowZero, True, s_isUnionGirderFormula)
                                        mcdview.TreeAdd(nodeName)
                                    Finally
                                        w.EndProgress()
                                    End Try
                                    batchExport.ExpMcdhzExcel(tempTl, sheetNameStr)
                                End If

                            End If

                        Case "自定义报表"
                            If node.Nodes.Count > 0 Then
                                ' Custom reports sit two levels deep: node1 is a group and node2 a
                                ' report. Only checked node2 entries are exported, and the group
                                ' and parent checks are not read.
                                For Each node1 As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                                    For Each node2 As DevExpress.XtraTreeList.Nodes.TreeListNode In node1.Nodes

                                        If node2.Checked = False Then
                                            Continue For
                                        End If
                                        ' Example: group A and report B give 自定义报表-A-B. Once a
                                        ' matching tree node is found below, this becomes
                                        ' 清单规则-自定义报表-A-B or 定额规则-自定义报表-A-B.
                                        sheetNameStr = node.GetDisplayText(0) + "-" + node1.GetDisplayText(0) + "-" + node2.GetDisplayText(0)

                                        ' A separate hidden TreeList is made for each report and
                                        ' added to the form's controls. The Finally removes and
                                        ' disposes it on every path, so it does not stay on the
                                        ' form even if binding or export throws.
                                        Dim tl2 As New DevExpress.XtraTreeList.TreeList()
                                        Me.Controls.Add(tl2)
                                        tl2.Visible = False
                                        Try


                                        ' The report is located in tv by matching node1's text
                                        ' against the root nodes and node2's text against their
                                        ' children. The first match wins, so duplicate names
                                        ' resolve to the earliest one. If nothing matches, the
                                        ' report is skipped without a sheet or message.
                                        Dim tempTreeNode As TreeNode = Nothing
                                        For Each cpNode As TreeNode In tv.Nodes
                                            If cpNode.Text = node1.GetDisplayText(0) Then
                                                For Each bxNode As TreeNode In cpNode.Nodes
                                                    If bxNode.Text = node2.GetDisplayText(0) Then
                                                        tempTreeNode = bxNode
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If tempTreeNode IsNot Nothing Then
                                                Exit For
                                            End If
                                        Next
                                        If Not tempTreeNode Is Nothing Then


                                            If frm.rbtnQDRule.Checked = True Then
                                                sheetNameStr = "清单规则-" + sheetNameStr
                                            Else
                                                sheetNameStr = "定额规则-" + sheetNameStr
                                            End If

                                            ' Binds the found report into tl2 using the dialog's
                                            ' rule choice and the full tv, always in
                                            ' CalculationMode.Detail.
                                            zdyhzbView.BindZdyhzbData(tempTreeNode, frm.rbtnQDRule.Checked, tv, False, "", m_dicCharacter, m_dicCountItem, CalculationMode.Detail, True, GetZdyDataTable(), tl2)

                                            ' tl2's own columns are passed, rather than a fixed
                                            ' column set like the other exports use.
                                            batchExport.ExpZdyhzbExcel(tl2, sheetNameStr, tl2.Columns, False, Nothing)
                                        End If

                                        Finally
                                            Me.Controls.Remove(tl2)
                                            tl2.Dispose()
                                        End Try
                                    Next
                                Next

                            End If


                    End Select
                Next
                ' Saving happens once, after every selected sheet has been added, and it still
                ' runs when no node was checked.
                w.StartProgress("正在保存数据中....")
                Try
                    batchExport.Save(False)
                Finally
                    w.EndProgress()
                End Try

            End If
        End If
        End Using
    End Sub

    '清单定额明细-模型规则
    Private Sub rbtnDERule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnDERule.CheckedChanged


    End Sub


    '清单定额明细-模型规则
    Private Sub rbtnQDRule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDRule.CheckedChanged
        ' While m_firstLoad is True the handler does nothing, so checks set before the flag is
        ' cleared trigger no reload. Otherwise m_isQDMxRule follows this button's Checked state,
        ' whether it is being checked or unchecked.
        If m_firstLoad = True Then
            Return
        End If

        If rbtnQDRule.Checked = True Then
            m_isQDMxRule = True
        Else
            m_isQDMxRule = False
        End If

        '按钮被切换时
        InitSwlData()
        RepaintSwlData()
    End Sub

    ''' <summary>
    ''' Resets the quantity views ahead of a rebuild. It clears SWLGCL_FBQDIsLoad, drops the cached
    ''' zdyviewObj, and empties the detail tree and both lists. Each rule handler calls it
    ''' immediately before RepaintSwlData.
    ''' </summary>
    Public Sub InitSwlData()
        SWLGCL_FBQDIsLoad = False
        zdyviewObj = Nothing
        tvSwlmx.Nodes.Clear()
        tlSwlmx.Nodes.Clear()
        tlSwlhz.Nodes.Clear()

    End Sub

    ''' <summary>
    ''' Rebuilds only the tab currently selected in TabZong, chosen by its Name. swlgj reloads the
    ''' detail tree, swlgcl reloads the summary list under m_isQDHzRule, and zdyhzb rebinds the
    ''' selected custom report under m_isQDUserdefinedRule. Any other tab is left as it is, although
    ''' InitSwlData has already cleared the views.
    ''' </summary>
    Public Sub RepaintSwlData()
        If TabZong.SelectedTab.Name = "swlgj" Then

            AZSWLGjTree_load(m_dicNotShowResultClassname, tvSwlmx)
            ' The first child of the first root is bound and made the selected node, so the detail
            ' list opens on that entry.
            If Not tvSwlmx Is Nothing AndAlso tvSwlmx.Nodes(0).Nodes.Count > 0 Then

                Me.Selectzdy(tvSwlmx.Nodes(0).Nodes(0), m_isQDMxRule, tvSwlmx, tlSwlmx)

                tvSwlmx.SelectedNode = tvSwlmx.Nodes(0).Nodes(0)
                Me.ShowInfoInStatus(Me.tlSwlmx, 0, 2, 3, Me.tlStatusSwlmx)
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then
            Me.LoadGCLSWL(m_isQDHzRule, tlSwlhz)
            Me.ShowInfoInStatus(Me.tlSwlhz, 1, 4, 5, Me.tlStatusSwlhz)

        ElseIf TabZong.SelectedTab.Name = "zdyhzb" Then
            ' Nothing is rebound when no custom report node is selected.
            If tvZdyhzb.SelectedNode IsNot Nothing AndAlso tvZdyhzb.Nodes.Count > 0 Then
                zdyhzbView.BindZdyhzbData(tvZdyhzb.SelectedNode, m_isQDUserdefinedRule, tvZdyhzb, False, "", m_dicCharacter, m_dicCountItem, CalculationMode.Detail, True, GetZdyDataTable(), tlZdyhzb)
                '设置统计的状态栏
                Me.ShowInfoInUserdefineStatus(tlZdyhzb, tlStatusZdyhzb)

                ' Both status updates run after BindZdyhzbData has filled tlZdyhzb.
                zdyhzbView.UpdateZdyhzbStatusData(tvZdyhzb, m_dicCharacter, m_dicCountItem, tlZdyhzb, tlStatusZdyhzb)
            End If
        End If
    End Sub

    '清单定额明细-清单规则
    Private Sub rbtnQDHz_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDHz.CheckedChanged
        ' Same pattern as the QD-rule handler, but for m_isQDHzRule, which RepaintSwlData reads
        ' for the swlgcl tab.
        If m_firstLoad = True Then
            Return
        End If

        If rbtnQDHz.Checked = True Then
            m_isQDHzRule = True
        Else
            m_isQDHzRule = False
        End If

        '按钮被切换时
        InitSwlData()
        RepaintSwlData()

    End Sub


    '清单定额明细-自定义规则
    Private Sub rbtnQDUserdefined_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDUserdefined.CheckedChanged
        ' Same pattern again, for m_isQDUserdefinedRule, which RepaintSwlData reads for the zdyhzb
        ' tab.
        If m_firstLoad = True Then
            Return
        End If

        If rbtnQDUserdefined.Checked = True Then
            m_isQDUserdefinedRule = True
        Else
            m_isQDUserdefinedRule = False
        End If

        '按钮被切换时
        InitSwlData()
        RepaintSwlData()

    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
    End Sub


    Private Sub rbtnQDUserdefined_TabIndexChanged(sender As Object, e As EventArgs) Handles rbtnQDUserdefined.TabIndexChanged

    End Sub


    ''' <summary>
    ''' Focuses the elements listed in the 图形定位id cell of the first selected row. The cell holds
    ''' comma-separated integer ids, each parsed with CInt, which throws on non-numeric text, and
    ''' repeats are dropped by IntegerValue. Example: "12,15,12" yields ids 12 and 15 in that order,
    ''' which go to FocusElements with PubModule.m_uidoc.
    ''' </summary>
    Private Sub tlZdyhzb_DoubleClick(sender As Object, e As EventArgs) Handles tlZdyhzb.DoubleClick


        Dim cut As DevExpress.XtraTreeList.TreeList = tlZdyhzb
        If cut.Selection Is Nothing Then
            Return
        End If

        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = cut.Selection(0)
        If node Is Nothing OrElse node("图形定位id") Is Nothing Then Return

        Dim tzid As String = CStr(node("图形定位id"))
        ' Rows with an empty id string are ignored.
        If String.IsNullOrEmpty(tzid) = True Then
            Return
        End If

        Dim idArr() As String = tzid.Split(","c)
        Dim lstId As New List(Of Autodesk.Revit.DB.ElementId)
        For Each idStr As String In idArr
            Dim elemId As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(CInt(idStr))
            If Not lstId.Any(Function(item) item.IntegerValue = elemId.IntegerValue) Then lstId.Add(elemId)
        Next

        '定位至需要的工程量
        FocusElements(PubModule.m_uidoc, lstId)

    End Sub

End Class
