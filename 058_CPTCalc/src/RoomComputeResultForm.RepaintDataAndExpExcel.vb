' Handles reloading and Excel export for the room calculation result form. Each lazy loader checks
' an "IsLoad" flag and a "First" flag. InitData resets all of these flags, so every option handler
' calls InitData and then RepaintData to rebuild the active tab under the new settings.
' ExpandNodesByLevel opens a tree down to a chosen depth. The export handler builds a throwaway
' TreeList for each checked dialog entry, fills it through FjZsView, writes it as one sheet of a
' RoomBatchExport, and saves the workbook once after the loop.
Imports BaseControlLib.Progress
Imports LockClass
Imports ReportCommonLib
Imports TJReportData

Partial Public Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form

#Region "加载方法"
#Region "字段"
#End Region
    ''' <summary>
    ''' Loads the multi-segment quantity tree into TreeQdDeResult only once, until InitData clears
    ''' DORLETOR_FBQdDeIsLoad. A marquee progress indicator shows while it works and always closes
    ''' in Finally.
    ''' </summary>
    Private Sub LoadGCLQDDE()
        ' 负筋多段总工程量
        If Not DORLETOR_FBQdDeIsLoad Then
            ' The flag is set before any work runs. A load that throws therefore still counts as
            ' done, and nothing retries it until InitData runs again.
            DORLETOR_FBQdDeIsLoad = True
            MarqueeProgress.Start()
            Try
                MarqueeProgress.SetTipInfo("正在加载数据......")

                Dim fbqdObj As New FbQdDeView
                fbqdObj.init(TreeQdDeResult, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol, Nothing, Nothing, Nothing, Nothing)
                ' DataInsert runs only on the first pass since the last reset. It takes the
                ' current girder-combine checkbox state, so toggling that box must go through
                ' InitData for the change to take effect.
                If isFbQdDEFirst Then
                    fbqdObj.DataInsert(False, False, False, chkGirderCombine.Checked)
                    isFbQdDEFirst = False
                End If
                ' The tree is rebuilt from fbqdObj.list on every guarded load, and
                ' rbtnBmcph.Checked selects the layout variant passed in.
                fbqdObj.AddDORLETORTree(fbqdObj.list, True, rbtnBmcph.Checked, False, True, "负筋多段总工程量表", False, True)
            Catch ex As Exception
            Finally
                MarqueeProgress.close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Invalidates all cached results without reloading anything. Every "IsLoad" flag goes to
    ''' False, every "First" flag goes to True, and the cached gjviewObj and zdyviewObj are dropped,
    ''' so the next loader call recomputes from scratch. Callers follow it with RepaintData.
    ''' </summary>
    Private Sub InitData()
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
        gjviewObj = Nothing
        zdyviewObj = Nothing
    End Sub
    ''' <summary>
    ''' Reloads only the tab currently shown, and only when its tree has a selected node. Tab 0
    ''' reads TreeGouJian with both options False. Tabs 1 and 2 both read Treezdy with True and the
    ''' current m_isQDRule. Tab 3 and any other index do nothing.
    ''' </summary>
    Private Sub RepaintData()
        If Me.TabQDItem.SelectedIndex = 0 Then
            If Me.TreeGouJian.SelectedNode IsNot Nothing Then
                Me.LoadZSData(Me.TreeGouJian.SelectedNode, Me.TreeGouJian, False, False)
            End If
        ElseIf Me.TabQDItem.SelectedIndex = 1 Then
            If Me.Treezdy.SelectedNode IsNot Nothing Then
                Me.LoadZSData(Me.Treezdy.SelectedNode, Me.Treezdy, True, m_isQDRule)
            End If
        ElseIf Me.TabQDItem.SelectedIndex = 2 Then
            If Me.Treezdy.SelectedNode IsNot Nothing Then
                Me.LoadZSData(Me.Treezdy.SelectedNode, Me.Treezdy, True, m_isQDRule)
            End If
        ElseIf Me.TabQDItem.SelectedIndex = 3 Then
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Changing the girder-combine option invalidates every cached table, because DataInsert
    ''' results depend on it, and then redraws the visible tab.
    ''' </summary>
    Private Sub chkGirderCombine_CheckedChanged(sender As Object, e As EventArgs) Handles chkGirderCombine.CheckedChanged
        InitData()
        RepaintData()
    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged. Both radio buttons are set by hand so exactly one
    ''' stays checked before the reset and repaint.
    ''' </summary>
    Private Sub rbtnBmcpq_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBmcpq.Click
        rbtnBmcph.Checked = False
        rbtnBmcpq.Checked = True
        InitData()
        RepaintData()
    End Sub
    Private Sub rbtnBmcph_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnBmcph.Click
        rbtnBmcpq.Checked = False
        rbtnBmcph.Checked = True
        InitData()
        RepaintData()
    End Sub
    ''' <summary>
    ''' m_isQDRule must be assigned before RepaintData, because RepaintData passes it to LoadZSData
    ''' for tabs 1 and 2.
    ''' </summary>
    Private Sub rbtnQDRule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDRule.Click
        m_isQDRule = True
        rbtnDERule.Checked = False
        rbtnQDRule.Checked = True
        InitData()
        RepaintData()
    End Sub
    ''' <summary>
    ''' Mirror of the QD-rule handler: it clears m_isQDRule first, so the repaint uses the DE rule.
    ''' </summary>
    Private Sub rbtnDERule_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnDERule.Click
        m_isQDRule = False
        rbtnQDRule.Checked = False
        rbtnDERule.Checked = True
        InitData()
        RepaintData()
    End Sub
    ''' <summary>
    ''' Entry overload for a whole TreeList. Returns at once for a null or empty list, then walks
    ''' the root nodes and hands each child to the node overload.
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef tl As DevExpress.XtraTreeList.TreeList)
        If tl Is Nothing OrElse tl.Nodes.Count = 0 Then
            Return
        End If
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If node.Level < level Then
                node.Expand()
            Else
                node.Collapse()
                Return
            End If
            If node.Nodes.Count > 0 Then
                Dim childNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                For Each childNode In node.Nodes
                    ExpandNodesByLevel(level, childNode)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recursively expands nodes whose Level is below the target and collapses the first node that
    ''' reaches it, without visiting that node's descendants. Example with level 2: a root at level
    ''' 0 and its child at level 1 are expanded; a grandchild at level 2 is collapsed, and its
    ''' children are not visited.
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If node Is Nothing Then
            Exit Sub
        End If
        If node.Level < level Then
            node.Expand()
        Else
            node.Collapse()
            Exit Sub
        End If

        If node.Nodes.Count > 0 Then
            Dim childNode As DevExpress.XtraTreeList.Nodes.TreeListNode
            For Each childNode In node.Nodes
                ExpandNodesByLevel(level, childNode)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Batch-exports the chosen result tables to one Excel workbook.
    ''' </summary>
    Private Sub btnExpExcel_Click(sender As Object, e As EventArgs) Handles btnExpExcel.Click
        ' When Init.CheckGreen returns False, CaclTJCheckDog must return exactly 1. Otherwise a
        ' prompt is shown and nothing is exported.
        If Init.CheckGreen() = False Then
            If WELSAVIOLockClass.CaclTJCheckDog() <> 1 Then
                Dim promptDlg As New Prompt
                promptDlg.ShowWithOutElementMessage(PubModule.isNotShowRoomStudyMSG)
                Exit Sub
            End If
        End If
        ' The dialog is filled with the room-calculation entries, and export proceeds only when it
        ' returns OK.
        Dim BatchExportObj As New BatchExportForm
        BatchExportObj.AddRoomCalcNode()
        If BatchExportObj.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' One RoomBatchExport collects every sheet: Init first, then ExpExcel once per checked
            ' entry, then a single Save.
            Dim sdsd As New TJReportData.RoomBatchExport
            sdsd.Init()
            For Each childNode As DevExpress.XtraTreeList.Nodes.TreeListNode In BatchExportObj.TreeList1.Nodes
                ' A fresh hidden TreeList is created and given columns for each dialog node,
                ' checked or not, so sheets never share rows.
                Dim tltmp As New DevExpress.XtraTreeList.TreeList
                AddDetailTreeListColumn(tltmp)
                If childNode.Checked Then
                    ' The node Tag selects the source tree: 0 exports from TreeGouJian and 1
                    ' exports from Treezdy. Any other Tag adds no sheet.
                    Select Case childNode.Tag
                        Case 0 '构件
                            If TreeGouJian.Nodes.Count <> 0 Then
                                Dim zsnodenames() As String = Nothing
                                ' Only the first root is used. If it has no children its own text
                                ' is the single name; otherwise each child's text is taken. For
                                ' example, 3 children give ReDim upper bound 2 and three names.
                                Dim tmpnode As TreeNode = TreeGouJian.Nodes.Item(0)
                                If tmpnode.Nodes.Count = 0 Then
                                    ReDim zsnodenames(0)
                                    zsnodenames(0) = tmpnode.Text
                                Else
                                    ReDim zsnodenames(tmpnode.Nodes.Count - 1)
                                    For i As Integer = 0 To tmpnode.Nodes.Count - 1
                                        zsnodenames(i) = tmpnode.Nodes.Item(i).Text
                                    Next
                                End If
                                Try
                                    ' FjZsView is given the tree's Tag collection and zsfjidCol,
                                    ' initialized in non-custom mode, filled, and built for the
                                    ' names above. Any exception skips this sheet and does not
                                    ' stop the other entries.
                                    Dim ZajjView As New FjZsView()
                                    ZajjView.fjidnameCol = TreeGouJian.Tag
                                    ZajjView.fjnameidCol = zsfjidCol
                                    ZajjView.col = New Collection
                                    ZajjView.init(tltmp, False)
                                    ZajjView.DataInsert(False, False, False, False, False, False, True, True)
                                    ZajjView.TreeAdd(zsnodenames, False, True)
                                    sdsd.ExpExcel(tltmp, "构件信息表")
                                Catch ex As Exception
                                End Try
                            End If
                        Case 1 '指定分类
                            If Treezdy.Nodes.Count <> 0 Then
                                If Treezdy.Nodes.Count <> 0 Then
                                    Dim zsnodenames() As String = Nothing
                                    ' Same name gathering as the component case, using the first
                                    ' root of Treezdy.
                                    Dim tmpnode As TreeNode = Treezdy.Nodes.Item(0)
                                    If tmpnode.Nodes.Count = 0 Then
                                        ReDim zsnodenames(0)
                                        zsnodenames(0) = tmpnode.Text
                                    Else
                                        ReDim zsnodenames(tmpnode.Nodes.Count - 1)
                                        For i As Integer = 0 To tmpnode.Nodes.Count - 1
                                            zsnodenames(i) = tmpnode.Nodes.Item(i).Text
                                        Next
                                    End If
                                    Try
                                        Dim ZajjView As New FjZsView()
                                        ZajjView.fjidnameCol = Treezdy.Tag
                                        ZajjView.fjnameidCol = zsfjidCol
                                        ' Custom mode: init receives True, and zdyCol is assigned
                                        ' after init. DataInsert takes the dialog's isQDRule
                                        ' rather than the form's m_isQDRule.
                                        ZajjView.init(tltmp, True)
                                        ZajjView.zdyCol = New Collection
                                        ZajjView.DataInsert(False, False, False, False, True, BatchExportObj.isQDRule, True, True)
                                        ZajjView.TreeAdd(zsnodenames, True, True)
                                        sdsd.ExpExcel(tltmp, "指定原位标注构件信息表")
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                    End Select


                End If
            Next
            ' Save runs after the loop even when no entry was checked or every sheet failed.
            sdsd.Save()

        End If
        ' The dialog is disposed whatever ShowDialog returned.
        BatchExportObj.Dispose()
    End Sub
    ''' <summary>
    ''' Adds eight columns with empty captions, field and column names, and centered headers.
    ''' Columns 1 to 6 are visible at indices 0 to 5, with widths 45, 180, 200, 60, 5 and 100, and
    ''' are read-only and unsortable. Columns 7 and 8 get only header alignment and names. Callers
    ''' add these columns before FjZsView.init receives the list.
    ''' </summary>
    Private Sub AddDetailTreeListColumn(ByRef treeList As DevExpress.XtraTreeList.TreeList)
        Dim column1 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column1.AppearanceHeader.Options.UseTextOptions = True
        column1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column1.Caption = ""
        column1.FieldName = ""
        column1.Name = ""
        column1.OptionsColumn.AllowEdit = False
        column1.OptionsColumn.AllowSort = False
        column1.OptionsColumn.FixedWidth = True
        column1.OptionsColumn.ReadOnly = True
        column1.Visible = True
        column1.VisibleIndex = 0
        column1.Width = 45
        Dim column2 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column2.AppearanceHeader.Options.UseTextOptions = True
        column2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column2.Caption = ""
        column2.FieldName = ""
        column2.Name = ""
        column2.OptionsColumn.AllowEdit = False
        column2.OptionsColumn.AllowMove = False
        column2.OptionsColumn.AllowMoveToCustomizationForm = False
        column2.OptionsColumn.AllowSort = False
        column2.OptionsColumn.FixedWidth = True
        column2.OptionsColumn.ReadOnly = True
        column2.Visible = True
        column2.VisibleIndex = 1
        column2.Width = 180
        Dim column3 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column3.AppearanceHeader.Options.UseTextOptions = True
        column3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column3.Caption = ""
        column3.FieldName = ""
        column3.Name = ""
        column3.OptionsColumn.AllowEdit = False
        column3.OptionsColumn.AllowSort = False
        column3.OptionsColumn.FixedWidth = True
        column3.OptionsColumn.ReadOnly = True
        column3.Visible = True
        column3.VisibleIndex = 2
        column3.Width = 200
        Dim column4 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column4.AppearanceHeader.Options.UseTextOptions = True
        column4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column4.Caption = ""
        column4.FieldName = ""
        column4.Name = ""
        column4.OptionsColumn.AllowEdit = False
        column4.OptionsColumn.AllowSort = False
        column4.OptionsColumn.FixedWidth = True
        column4.OptionsColumn.ReadOnly = True
        column4.Visible = True
        column4.VisibleIndex = 3
        column4.Width = 60
        Dim column5 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column5.AppearanceHeader.Options.UseTextOptions = True
        column5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column5.Caption = ""
        column5.FieldName = ""
        column5.Name = ""
        column5.OptionsColumn.AllowEdit = False
        column5.OptionsColumn.AllowSort = False
        column5.OptionsColumn.ReadOnly = True
        column5.Visible = True
        column5.VisibleIndex = 4
        column5.Width = 5
        Dim column6 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column6.AppearanceHeader.Options.UseTextOptions = True
        column6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column6.Caption = ""
        column6.FieldName = ""
        column6.Name = ""
        column6.OptionsColumn.AllowEdit = False
        column6.OptionsColumn.AllowMove = False
        column6.OptionsColumn.AllowMoveToCustomizationForm = False
        column6.OptionsColumn.AllowSort = False
        column6.OptionsColumn.ReadOnly = True
        column6.Visible = True
        column6.VisibleIndex = 5
        column6.Width = 100
        Dim column7 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column7.AppearanceHeader.Options.UseTextOptions = True
        column7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column7.Caption = ""
        column7.FieldName = ""
        column7.Name = ""
        Dim column8 As New DevExpress.XtraTreeList.Columns.TreeListColumn
        column8.AppearanceHeader.Options.UseTextOptions = True
        column8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        column8.Caption = ""
        column8.FieldName = ""
        column8.Name = ""
        ' Columns are added in index order, so the list's column order matches column1 to column8.
        treeList.Columns.Add(column1)
        treeList.Columns.Add(column2)
        treeList.Columns.Add(column3)
        treeList.Columns.Add(column4)
        treeList.Columns.Add(column5)
        treeList.Columns.Add(column6)
        treeList.Columns.Add(column7)
        treeList.Columns.Add(column8)
    End Sub
End Class
