' Refreshes whichever page of the form's TabZong control is selected by reloading its tree list
' and status bar, and handles the toolbar and tree events around those views. RepaintData picks
' the work by the selected page's Name. For the "zbhz" page it refills the index-type combo box
' from pub_zb_type and the area text box from prj_project. Every query on the shared db and g_db
' objects first clears SqlParameters, so the positional ? markers match only the values added
' after it. Selectzdy builds a key list from the clicked tree node and creates zdyviewObj on first
' use; later expansions of tlSwlmx and tlQddemx load child levels on demand through zdyviewObj and
' gjviewObj.
Imports System.Windows.Forms
Imports RaldaZa.Az3D.Base
Imports ReportCommonLib
Partial Public Class ChaKanForm
    Inherits Form

#Region "Windows 窗体设计器生成的代码"

#End Region

    ''' <summary>
    ''' The page checks are split over several If blocks, but a page has one Name, so at most one
    ''' branch does work per call. Pages backed by a tree view return early when that tree has no
    ''' selected node, which leaves the grid showing its old data.
    ''' </summary>
    Public Sub RepaintData()
        If TabZong.SelectedTab.Name = "qddegj" Then
            If Me.tvQddemx.SelectedNode Is Nothing Then
                Return
            End If
            SelectGj(Me.tvQddemx.SelectedNode, Me.tvQddemx, Me.tlQddemx)
            ' The three integers passed to ShowInfoInStatus differ per grid (0,2,3 here; 1,4,5 for
            ' tlSwlhz), so each grid's status line is built from its own column positions.
            Me.ShowInfoInStatus(Me.tlQddemx, 0, 2, 3, Me.tlStatusQddemx)
        ElseIf TabZong.SelectedTab.Name = "qddefbfx" Then
            ' mode = 0 shows the first formula page; any other mode value jumps to index 2. The
            ' two pages below follow the same rule, using index 2 and index 4.
            If mode = 0 Then
                TabFbFormula.SelectedIndex = 0
            Else
                TabFbFormula.SelectedIndex = 2

            End If
            LoadFBFXQDDE()
        ElseIf TabZong.SelectedTab.Name = "qddecsqd" Then
            If mode = 0 Then
                TabControCuos.SelectedIndex = 0
            Else
                TabControCuos.SelectedIndex = 2
            End If
            LoadCSQDDE()
        ElseIf TabZong.SelectedTab.Name = "qddegcl" Then
            If mode = 0 Then
                TabDORLETOR.SelectedIndex = 0
            Else
                TabDORLETOR.SelectedIndex = 4
            End If
            LoadGCLQDDE()
        End If
        If TabZong.SelectedTab.Name = "zdyhzb" Then

            If Me.tvZdyhzb Is Nothing OrElse Me.tvZdyhzb.Nodes.Count = 0 Then
                Return
            End If
            If Me.tvZdyhzb.SelectedNode Is Nothing Then
                Return
            End If

            ' The bind is given the selected node, the rule flag, both dictionaries,
            ' CalculationMode.chakan and a fresh table from GetZdyDataTable. The status line is
            ' then written and refreshed again from the same dictionaries.
            Me.zdyhzbView.BindZdyhzbData(Me.tvZdyhzb.SelectedNode, Me.m_isQDUserdefinedRule, Me.tvZdyhzb, False, "", Me.m_dicCharacter, Me.m_dicCountItem, CalculationMode.chakan, True, Me.GetZdyDataTable(), Me.tlZdyhzb)

            Me.ShowInfoInUserdefineStatus(Me.tlZdyhzb, Me.tlStatusZdyhzb)
            Me.zdyhzbView.UpdateZdyhzbStatusData(Me.tvZdyhzb, Me.m_dicCharacter, Me.m_dicCountItem, Me.tlZdyhzb, Me.tlStatusZdyhzb)

        ElseIf TabZong.SelectedTab.Name = "swlgj" Then
            If tvSwlmx.SelectedNode Is Nothing Then
                Return
            End If

            Selectzdy(Me.tvSwlmx.SelectedNode, m_isQDMxRule, Me.tvSwlmx, Me.tlSwlmx)
            Me.ShowInfoInStatus(Me.tlSwlmx, 0, 2, 3, Me.tlStatusSwlmx)

        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then

            LoadGCLSWL(m_isQDHzRule, Me.tlSwlhz)
            Me.ShowInfoInStatus(Me.tlSwlhz, 1, 4, 5, Me.tlStatusSwlhz)
        End If
        If TabZong.SelectedTab.Name = "qddezshz" Then


            LoadFJZS(tvZshz)
            Me.ShowInfoInStatus(Me.tlZshz, 2, 3, 4, Me.tlStatusZshz)
        End If


        If TabZong.SelectedTab.Name = "qddemcdhz" Then
            LoadMCD(tvMcdhz)
            Me.ShowInfoInStatus(Me.tlMcdhz, 1, 3, 4, Me.tlStatusMcdhz)
        End If
        If TabZong.SelectedTab.Name = "zbhz" Then
            ' Load_ComboBoxType also handles Setzbtypeform.LoadEvent, so the combo box is refilled
            ' both here and whenever that form raises the event.
            Load_ComboBoxType()
            Load_TextBoxJZMJ()


            Me.ShowInfoInStatus(Me.tlZbhz, 1, 2, 3, Me.tlStatusZbhz)
        End If

    End Sub
    ''' <summary>
    ''' 新建报表
    ''' </summary>
    Private Sub BtnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFirst.Click
        ' The project's name, design organization, construction unit and organizing personnel are
        ' passed, with an empty last argument, before the report is bound to a new PrintDocument
        ' and previewed.
        Dim pdoc As New Printing.PrintDocument
        Dim jxGjLib As New FirstRportClass
        Dim project As Project3DInfo = Me.ProjectDocumentManager.ProjectInfo
        jxGjLib.GetProjectSettingInformationAZ(project.Name, project.DesignOrganization, project.ConstructionUnit, project.OrganizePersonnel, "")
        jxGjLib.Init(pdoc)
        jxGjLib.PreviewPrint()
    End Sub

    Private Sub Load_ComboBoxType() Handles Setzbtypeform.LoadEvent
        Me.ComboBoxType.Items.Clear()
        ' Items follow the orderid column. The second query joins pub_zb_pro_type on pid to find
        ' the type already chosen for the project.
        Dim sql As String = "select * from pub_zb_type order by orderid "
        Dim ds As DataSet = Nothing

        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询指标类型出错") = False Then
            Exit Sub
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            Me.ComboBoxType.Items.Add(dr("type"))
        Next

        sql = "select a.type from pub_zb_type a ,pub_zb_pro_type b where b.pid=a.id "
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询当前工程指标出错") = False Then
            Exit Sub
        End If
        ' With no project row, the first item is selected if there is one. Otherwise the box shows
        ' the first joined type: a pub_zb_pro_type row with pid 3 displays the type of pub_zb_type
        ' row id 3.
        If ds.Tables(0).Rows.Count = 0 Then
            If Me.ComboBoxType.Items.Count <> 0 Then Me.ComboBoxType.SelectedIndex = 0
        Else
            Me.ComboBoxType.Text = ds.Tables(0).Rows(0)(0)
        End If

        ds.Dispose()
        ds = Nothing
    End Sub
    Private Sub Load_TextBoxJZMJ()
        ' The default 1 survives whenever GetJzmj exits early, so a NULL or non-numeric area
        ' appears as "1".
        Dim tmpjzmj As Double = 1
        GetJzmj(tmpjzmj)
        Me.TextBoxJZMJ.Text = tmpjzmj
    End Sub


    ''' <summary>
    ''' The area is read through g_db rather than db, and only the first row of prj_project is used.
    ''' </summary>
    Private Sub GetJzmj(ByRef jzmj As Double)

        Dim sql As String = "select area from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询工程信息出错") = False Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

        ' Both the DBNull and the IsNumeric checks must pass before the value is assigned;
        ' otherwise the caller's value stays unchanged.
        If IsDBNull(ds.Tables(0).Rows(0)(0)) OrElse IsNumeric(ds.Tables(0).Rows(0)(0)) = False Then Exit Sub

        jzmj = ds.Tables(0).Rows(0)(0)

        ds.Dispose()
        ds = Nothing
    End Sub

    Private Sub Update_jzmj(ByVal jzmj As Double)
        ' The update has no WHERE clause, so every row of prj_project receives the area.
        Dim sql As String = "update prj_project set  area =? "
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(jzmj)
        g_db.ExecSQLPara(sql, True, "更新建筑面积出错")
    End Sub
    ''' <summary>
    ''' The type name is resolved to its pub_zb_type id. An unknown name or a failed query leaves
    ''' pub_zb_pro_type untouched.
    ''' </summary>
    Private Sub Set_pub_zb_pro_type(ByVal name As String)

        Dim sql As String = "select * from pub_zb_type where type =?"
        Dim ds As DataSet = Nothing
        db.SqlParameters.Clear()
        db.SqlParameters.Add(name)
        If db.QueryInterfacePara(sql, ds, "查询指标ID出错") = False Then
            Exit Sub
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim pid As Integer = ds.Tables(0).Rows(0)("id")
        updatepub_zb_pro_type(pid)

    End Sub
    ''' <summary>
    ''' pub_zb_pro_type is treated as a single mapping. An empty table gets a new row (1, pid);
    ''' otherwise pid is overwritten on all its rows.
    ''' </summary>
    Private Sub updatepub_zb_pro_type(ByVal pid As Integer)
        Dim sql As String = "select * from pub_zb_pro_type"
        Dim ds As DataSet = Nothing
        db.SqlParameters.Clear()
        If db.QueryInterfacePara(sql, ds, "查询工程指标类型出错") = False Then
            Exit Sub
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ADD_pub_zb_pro_type(1, pid)
        Else
            sql = "update pub_zb_pro_type set pid=? "
            db.SqlParameters.Clear()
            db.SqlParameters.Add(pid)
            db.ExecSQLPara(sql, True, "更新工程指标类型出错")
        End If
    End Sub
    Private Sub ADD_pub_zb_pro_type(ByVal id As Integer, ByVal pid As Integer)
        ' The values are bound by position, so the table's first column receives id and its second
        ' receives pid.
        Dim sql As String = "insert into pub_zb_pro_type values(?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(id)
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "新增工程指标不成功！")
    End Sub
    ''' <summary>
    ''' The settings form gets the rule data, the floor data and this form as its result form. It
    ''' also gets a result list chosen by the active page and that page's rule flag, which selects
    ''' either swlQDResultCol or swlResultCol.
    ''' </summary>
    Private Sub BtnSetFloor_Click(sender As Object, e As EventArgs) Handles BtnSetFloor.Click
        Dim frm As AZSetGuiZeForm = AZSetGuiZeForm.InitForm()
        frm.RuleData = ruleData
        frm.SetColFloorData(floorSWLData)
        frm.s_resultFrm = Me
        If TabZong.SelectedTab.Name = "swlgj" Then
            If (m_isQDMxRule) Then
                frm.m_SpecShowReusltModelList = SwlListToAzSpecShowReusltModelList(swlQDResultCol)
            Else
                frm.m_SpecShowReusltModelList = SwlListToAzSpecShowReusltModelList(swlResultCol)
            End If
            If Not tvSwlmx.SelectedNode Is Nothing Then
                ' A level-1 node is itself a spec, so the type name is cleared. A level-2 node
                ' passes its parent's text as the spec and its own text as the type.
                If tvSwlmx.SelectedNode.Level = 1 Then
                    frm.m_specName = tvSwlmx.SelectedNode.Text
                    frm.m_curTypename = String.Empty
                ElseIf tvSwlmx.SelectedNode.Level = 2 Then
                    frm.m_specName = tvSwlmx.SelectedNode.Parent.Text
                    frm.m_curTypename = tvSwlmx.SelectedNode.Text
                End If
            End If
        ElseIf TabZong.SelectedTab.Name = "swlgcl" Then
            If (m_isQDHzRule) Then
                frm.m_SpecShowReusltModelList = SwlListToAzSpecShowReusltModelList(swlQDResultCol)
            Else
                frm.m_SpecShowReusltModelList = SwlListToAzSpecShowReusltModelList(swlResultCol)
            End If
        End If
        frm.Show()
        ' After a Yes result the data is rebuilt with InitData before RepaintData redraws the
        ' current page.
        If frm.DialogResult = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the data and redraws the current page.
    ''' </summary>
    Private Sub CheckFloor_CheckedChanged(sender As Object, e As EventArgs)
        InitData()
        RepaintData()
    End Sub
    Private Sub TreeFbQdFormula_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub 标记ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If tlQddemx.Selection Is Nothing Then Return
        Dim cnt = tlQddemx.Selection.Count() - 1
        For i = 0 To cnt
            Dim tmpColor As Color = Color.FromArgb(196, 215, 155)
        Next
    End Sub

    ''' <summary>
    ''' Children are loaded lazily by tree level 0 to 2 through gjviewObj; deeper levels load
    ''' nothing. Without a selection the handler returns and the node expands with no new children.
    ''' </summary>
    Private Sub TreeGJFormula_BeforeExpand(sender As Object, e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles tlQddemx.BeforeExpand
        If tlQddemx.Selection Is Nothing Then Return
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = CType(e, DevExpress.XtraTreeList.NodeEventArgs).Node
        Select Case node.Level
            Case 0
                gjviewObj.LoadNodeLeve1(node)
            Case 1
                gjviewObj.LoadNodeLeve2(node)
            Case 2
                gjviewObj.LoadNodeLeve3(node)
            Case Else
        End Select
    End Sub

    Private Sub Btnjj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnjj.Click
        Dim frmout As New XmlOutForm
        frmout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Selectzdy receives e.Node directly and runs before SelectedNode is updated, then the status
    ''' line is refreshed for tlSwlmx.
    ''' </summary>
    Private Sub Treezdy_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvSwlmx.NodeMouseClick
        Selectzdy(e.Node, Me.m_isQDMxRule, Me.tvSwlmx, Me.tlSwlmx)
        tvSwlmx.SelectedNode = e.Node
        Me.ShowInfoInStatus(Me.tlSwlmx, 0, 2, 3, Me.tlStatusSwlmx)
    End Sub
    ''' <summary>
    ''' Resets the tree colours, highlights the chosen node, turns it into "parent|child" keys in
    ''' aryGuanjian and queries zdyviewObj with them while a progress indicator is shown.
    ''' </summary>
    Private Sub Selectzdy(ByVal node As TreeNode, ByVal isQDRule As Boolean, ByVal tvClassname As TreeView, ByRef tlData As DevExpress.XtraTreeList.TreeList)
        Dim i As Integer
        Dim pNode As System.Windows.Forms.TreeNode

        Dim aryGuanjian() As String = Nothing
        ' Top-level nodes are reset to white here; their descendants are recoloured by SetColor.
        For i = 0 To tvClassname.Nodes.Count - 1
            pNode = tvClassname.Nodes.Item(i)
            pNode.BackColor = Color.White
            If pNode.Nodes.Count <> 0 Then
                SetColor(pNode)
            End If

        Next
        pNode = node
        pNode.BackColor = System.Drawing.Color.SkyBlue
        ' A root node collects keys from each child through AddClassName, reusing the node
        ' parameter as the loop variable. A leaf yields one key: a leaf "B" under "A" gives "A|B".
        ' An inner node is passed to AddClassName itself.
        If pNode.Parent Is Nothing Then
            For Each node In pNode.Nodes
                AddClassName(node, aryGuanjian)
            Next
        Else
            If pNode.Nodes.Count = 0 Then
                ReDim aryGuanjian(0)
                aryGuanjian(0) = pNode.Parent.Text & "|" & pNode.Text

            Else

                AddClassName(pNode, aryGuanjian)
            End If
        End If
        ' Finally makes sure EndProgress runs even if building or querying the view throws.
        Dim progress As New ReportCommonLib.LoadingProgressClass
        progress.StartProgress("正在取数据")
        Try
            If mode = 0 Then
                ' zdyviewObj is created and initialized only once. Later calls reuse that data
                ' even if isQDRule has changed since.
                If zdyviewObj Is Nothing Then
                    zdyviewObj = New GjView
                    If isQDRule = True Then
                        Dim tmpSwlData As Collection = FiltrateSwlData(Me.swlQDResultCol)
                        zdyviewObj.init(tlData, tmpSwlData, Nothing, Nothing, Nothing, Me.sgqdkResultCol, Me.sgDekResultCol, Me.sgCsqdResultcol, Me.sgCsdeResultCol, Me.zdyQDUnionqdkResultCol, Me.zdyQDUnionDekResultCol, Me.zdyQDUnionCsqdResultcol, Me.zdyQDUnionCsdeResultCol)
                    Else
                        Dim tmpSwlData As Collection = FiltrateSwlData(Me.swlResultCol)
                        zdyviewObj.init(tlData, tmpSwlData, Nothing, Nothing, Nothing, Me.sgqdkResultCol, Me.sgDekResultCol, Me.sgCsqdResultcol, Me.sgCsdeResultCol, Me.zdyUnionqdkResultCol, Me.zdyUnionDekResultCol, Me.zdyUnionCsqdResultcol, Me.zdyUnionCsdeResultCol)
                    End If
                    zdyviewObj.DataInsert(s_isShowNegative, s_isShowZero, False, s_isUnionGirderFormula)
                End If
                ' s_isShowCharacter is forced to False before the query and stays False for other
                ' code that reads it.
                s_isShowCharacter = False
                zdyviewObj.GetGoujianResult(aryGuanjian, s_isShowCharacter, False, False, True, "sys_qd_xmtz2", False, False)
            End If
        Finally
            progress.EndProgress()
        End Try

    End Sub
    ''' <summary>
    ''' Same lazy per-level loading as the tlQddemx handler, but through zdyviewObj.
    ''' </summary>
    Private Sub TreezdyFormula_BeforeExpand(sender As Object, e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles tlSwlmx.BeforeExpand
        If tlSwlmx.Selection Is Nothing Then Return
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = CType(e, DevExpress.XtraTreeList.NodeEventArgs).Node
        Select Case node.Level
            Case 0
                zdyviewObj.LoadNodeLeve1(node)
            Case 1
                zdyviewObj.LoadNodeLeve2(node)
            Case 2
                zdyviewObj.LoadNodeLeve3(node)
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Only level-3 rows react. Column 6 must be present and neither blank nor "0". Column 5 is
    ''' converted into digID, and the column 6 value is passed as the floor to
    ''' ShowElementsCenterAndHighlight.
    ''' </summary>
    Private Sub TreezdyFormula_DoubleClick(sender As Object, e As EventArgs) Handles tlSwlmx.DoubleClick
        If tlSwlmx.Selection Is Nothing Then Return
        Dim n As DevExpress.XtraTreeList.Nodes.TreeListNode = tlSwlmx.Selection(0)
        If n Is Nothing Then Return
        If n.Level = 3 Then
            If n(5) Is Nothing Then Return
            If n(6) Is Nothing Then Return
            Dim name As String = n(5)
            Dim id As String = n(6)
            Dim digID As Integer = 0
            Dim currentFloor As Integer = 0
            If Trim(id) = "" Then Return
            If Trim(id) = "0" Then Return
            digID = CInt(name)
            currentFloor = CInt(id)
            ShowElementsCenterAndHighlight(m_Uidoc, currentFloor)
        End If

    End Sub

End Class
