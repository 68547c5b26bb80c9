' Merges selected TreeList rows into one summed row stored in a union table, and lets the user
' delete or rename such rows, then reloads the result collections and redraws. UnionFormula checks
' that the selection shares one level and one root unit. GetUnionFormulaAndResult builds the
' formula text and the total, GetNextId picks the id, and InsertData writes the row. DeleteFormula
' and ModifyProperty use GetLevelNode to reach the level-3 node under a selection and pass its
' column-6 id to DeleteData or UpdateData. In every SQL helper, isZdy with isQDRule selects
' pub_cpt_zdy_union_qd, isZdy alone selects pub_cpt_zdy_union, and otherwise pub_cpt_qdde_union is
' used. Because g_db.SqlParameters is shared, each helper clears it before adding its own values.
Imports ReportCommonLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Imports System.Runtime.InteropServices.Marshal
Imports ProjectXmlAndImge
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form



#Region "合并计算式"
#End Region

    ''' <summary>
    ''' 获取合并结果和公式
    ''' </summary>
    ''' <param name="tl"></param>
    ''' <param name="tv"></param>
    ''' <remarks></remarks>
    Private Sub UnionFormula(ByRef tl As TreeList, ByRef tv As System.Windows.Forms.TreeView, isZdy As Boolean, isQDRule As Boolean)
        ' With no selection the method does nothing. Otherwise one pass validates the selection, a
        ' second pass builds the formula, and a row is inserted only after the dialog is
        ' confirmed.
        If Not tl.Selection Is Nothing Then
            Dim treeMulSel As TreeListMultiSelection = tl.Selection
            ' isUnsure becomes 1 when a root unit is read while the reference unit is still blank
            ' and that unit is not "m3". It is later stored through the is_cs parameter of
            ' InsertData.
            Dim isUnsure As Integer = 0
            Dim nodeUnit As String = ""
            Dim isSameUnit As Boolean = True

            ' Integer.MinValue means "no level seen yet", because real node levels start at 0. The
            ' first node sets the reference level and each later node must match it.
            Dim nodeLevel As Integer = Integer.MinValue
            Dim isSameLevel As Boolean = True
            ' The loop leaves at the first mismatch. A level mismatch is detected before that
            ' node's unit is compared, so only the level message appears in that case.
            For Each treeNode As TreeListNode In treeMulSel
                If nodeLevel = Integer.MinValue Then
                    nodeLevel = treeNode.Level
                ElseIf Not nodeLevel = treeNode.Level Then
                    isSameLevel = False
                    Exit For
                End If

                Dim rootNode As TreeListNode = GetRootParentNode(treeNode)
                ' The unit comes from column 2 of the node's root. Blank root units are skipped
                ' until a non-blank one becomes the reference. After that, a blank or different
                ' unit breaks the match, so roots "m3", "m3" pass and "m3", "m2" are refused.
                If String.IsNullOrWhiteSpace(nodeUnit) Then
                    nodeUnit = rootNode(2)
                    If Not nodeUnit = "m3" Then
                        isUnsure = 1
                    End If
                    If String.IsNullOrWhiteSpace(nodeUnit) Then
                        Continue For
                    End If
                Else
                    If Not nodeUnit = rootNode(2) Then
                        isSameUnit = False
                        Exit For
                    End If
                End If

            Next
            If Not isSameLevel Then
                MsgBox("当前节点不统一不能合并", , "提示")
                Exit Sub
            End If
            If Not isSameUnit Then
                MsgBox("当前计算式单位不一致不能合并", , "提示")
                Exit Sub
            End If

            Dim formula As String = ""
            Dim result As Double = 0
            ' formula starts empty and result starts at zero. Both are filled through ByRef
            ' parameters.
            GetUnionFormulaAndResult(treeMulSel, formula, result)

            ' Only a positive total is saved. If every selected value in column 3 is blank, result
            ' stays 0 and the method ends without a message.
            If result > 0 Then
                ' The tree node is added before the dialog opens, so it is added even if the user
                ' then cancels.
                AddZdyTreeNode(result, tv)
                Dim unionProFrme As New UnionPropertyFrm
                unionProFrme.m_isZdy = isZdy
                ' Cancelling the property dialog ends here and nothing is inserted.
                If Not unionProFrme.ShowDialog() = DialogResult.OK Then
                    Exit Sub
                End If

                Dim qdX As Integer = 0
                Dim no As String = ""
                Dim cpt_name As String = "自定义合并计算项目"
                Dim na As String = ""

                ' The dialog's name replaces the default label and fills both the name and the
                ' gjName fields of the new row.
                no = unionProFrme.m_strNo
                na = unionProFrme.m_strName
                cpt_name = unionProFrme.m_strName
                ' Both branches pass the new id as id, pid, parentid and orderid. They write an
                ' empty parent number, "清单" as the project name and False for is_insert, and
                ' differ only in the isZdy flag.
                If isZdy Then
                    qdX = GetNextId(True, isQDRule)
                    InsertData(qdX, qdX, "", no, na, nodeUnit, result.ToString, formula, "清单", qdX, qdX, isUnsure, False, cpt_name, True, isQDRule)
                Else
                    qdX = GetNextId(False, isQDRule)
                    InsertData(qdX, qdX, "", no, na, nodeUnit, result.ToString, formula, "清单", qdX, qdX, isUnsure, False, cpt_name, False, isQDRule)
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Recurses up through ParentNode until it reaches a node without a parent. A node that is
    ''' already a root returns itself.
    ''' </summary>
    Private Function GetRootParentNode(ByVal tlNode As TreeListNode) As TreeListNode
        If Not tlNode.ParentNode Is Nothing Then
            Return GetRootParentNode(tlNode.ParentNode)
        Else
            Return tlNode
        End If
    End Function

    ''' <summary>
    ''' Each selected node adds one bracketed term to formula and its column-3 value to result. The
    ''' floor label comes from the level-0 ancestor or first-child descendant, and the region label
    ''' comes from the level-1 one.
    ''' </summary>
    Private Sub GetUnionFormulaAndResult(ByVal treeMulSel As TreeListMultiSelection, ByRef formula As String, ByRef result As Double)
        For Each selectNode As TreeListNode In treeMulSel
            Dim floorNode As TreeListNode = GetLevelNode(selectNode, 0)
            Dim regionNode As TreeListNode = GetLevelNode(selectNode, 1)
            Dim floorName As String = ""
            '楼层
            If Not floorNode Is Nothing Then
                ' The floor text is read from column 1 of floorNode.
                Dim tmpFloor As String = floorNode(1)
                ' The floor cell is split into lines, and only the first two pieces are joined
                ' with line feeds removed. For example, "1F", "desc", "more" on three lines gives
                ' "1Fdesc".
                Dim strSplit() As String = tmpFloor.ToString.Split(vbCrLf)
                tmpFloor = ""
                ' Floor text with fewer than two lines leaves floorName empty, so the bracket then
                ' shows only the region, or nothing at all.
                If Not strSplit.Length < 2 Then
                    For j As Integer = 0 To 1              '1为楼层 和 描述
                        tmpFloor = tmpFloor + strSplit(j).Replace(vbLf, "")
                    Next
                End If

                floorName = tmpFloor
            End If
            Dim strRegionName As String = ""
            '区域(中庭)
            If Not regionNode Is Nothing Then
                strRegionName = regionNode(1)
            End If
            ' Column 3 holds the quantity. A blank cell adds nothing to either the formula or the
            ' sum.
            If Not String.IsNullOrWhiteSpace(selectNode(3)) Then
                Select Case selectNode.Level
                    Case 0
                        ' Level-0 rows show only the floor. For example, floor "1F" and value 3
                        ' give "【1F】3+".
                        formula = formula + ("【" + floorName + "】" + selectNode(3) + "+")
                    ' Rows at levels 1 to 3 also append the region. Rows deeper than level 3 still
                    ' add to the sum but add no formula text.
                    Case 1, 2, 3
                        formula = formula + ("【" + floorName + strRegionName + "】" + selectNode(3) + "+")
                    Case Else
                End Select
            End If


            If Not String.IsNullOrWhiteSpace(selectNode(3)) Then
                ' CDbl throws when the column-3 text is not numeric, and that exception leaves the
                ' whole merge.
                result = result + CDbl(selectNode(3))
            End If

        Next
        ' Removes the last separator. For example, "【1F】3+【2F】4+" becomes "【1F】3+【2F】4", with
        ' result 7.
        If Not String.IsNullOrWhiteSpace(formula) AndAlso formula.EndsWith("+") Then
            formula = formula.Substring(0, formula.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Looks among the children of the first root of tv for a node titled "自定义". If one exists the
    ''' method returns at once; otherwise it creates one and appends it. tv must already have a root
    ''' node.
    ''' </summary>
    Private Sub AddZdyTreeNode(ByVal result As Double, ByRef tv As System.Windows.Forms.TreeView)
        If result > 0 Then
            Dim topNode As System.Windows.Forms.TreeNode = Nothing
            For Each treeNode As System.Windows.Forms.TreeNode In tv.Nodes(0).Nodes
                If treeNode.Text = "自定义" Then
                    topNode = treeNode
                    Exit Sub
                End If
            Next
            If topNode Is Nothing Then
                topNode = New System.Windows.Forms.TreeNode("自定义")
            End If
            tv.Nodes(0).Nodes.Add(topNode)
        End If
    End Sub
    ''' <summary>
    ''' Reads every qd_no from the selected table and takes the largest numeric part after the first
    ''' two characters of values containing "AB". It returns that number plus one, padded to three
    ''' digits.
    ''' </summary>
    Private Function GetNextQDNo(ByVal isZdy As Boolean, isQDRule As Boolean) As String
        Dim dsCpt As DataSet = Nothing
        Dim strSql As String = ""
        If isZdy Then
            If isQDRule Then
                strSql = "select qd_no from pub_cpt_zdy_union_qd"
            Else
                strSql = "select qd_no from pub_cpt_zdy_union"
            End If
        Else
            strSql = "select qd_no from pub_cpt_qdde_union"
        End If

        g_db.SqlParameters.Clear()
        ' When the query fails the If body is empty, so control falls through to the empty-result
        ' checks below.
        If Not g_db.QueryInterfacePara(strSql, dsCpt, "查询构件实例计算项目失败！") Then

        End If
        ' An empty or missing result starts numbering at "AB001".
        If dsCpt Is Nothing OrElse dsCpt.Tables Is Nothing OrElse dsCpt.Tables(0).Rows.Count = 0 Then
            Return "AB001"
        End If

        Dim maxNum As Integer = 0
        Dim curNum As Integer = 0
        For Each drRow As DataRow In dsCpt.Tables(0).Rows
            If Not drRow Is Nothing AndAlso Not IsDBNull(drRow("qd_no")) Then
                Dim qdnostr As String = drRow("qd_no")
                ' The test is Contains, not StartsWith, so "XAB5" passes here. Its Substring(2),
                ' "B5", then fails IsNumeric and is ignored.
                If Not String.IsNullOrWhiteSpace(qdnostr) AndAlso qdnostr.Contains("AB") Then
                    Dim qdno As String = qdnostr.Substring(2)
                    If IsNumeric(qdno) Then
                        curNum = qdno
                        If curNum > maxNum Then
                            maxNum = curNum
                        End If
                    End If
                End If
            End If
        Next
        ' For example, existing AB007 and AB012 give 13, which becomes "AB013". A fourth digit is
        ' kept unpadded, so 1000 becomes "AB1000".
        maxNum = maxNum + 1
        If maxNum.ToString.Length = 1 Then
            Return "AB00" + maxNum.ToString
        ElseIf maxNum.ToString.Length = 2 Then
            Return "AB0" + maxNum.ToString
        Else
            Return "AB" + maxNum.ToString
        End If

    End Function

    ''' <summary>
    ''' Returns max(id) plus one from the selected table. An empty table returns a single NULL row,
    ''' so the DBNull check yields 1.
    ''' </summary>
    Private Function GetNextId(ByVal isZdy As Boolean, isQDRule As Boolean) As Integer
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        If isZdy Then
            If isQDRule Then
                strSql = "select max(id) from pub_cpt_zdy_union_qd"
            Else
                strSql = "select max(id) from pub_cpt_zdy_union"
            End If
        Else
            strSql = "select max(id) from pub_cpt_qdde_union"
        End If

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, ds, "查询构件实例计算项目失败！") Then

        End If
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' The statement names no columns, so the 14 values must follow the table's column order. That
    ''' order differs from the argument order: is_cs is bound before parentid, and parentqdno comes
    ''' after parentid.
    ''' </summary>
    Private Sub InsertData(ByVal id As Integer, ByVal pid As Integer, ByVal parentqdno As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal result As String, ByVal formula As String, ByVal proname As String, ByVal parentid As String, ByVal orderid As Integer, ByVal is_cs As Integer, is_insert As Boolean, ByVal gjName As String, ByVal isZdy As Boolean, isQDRule As Boolean)
        Dim stSQL As String = ""
        If isZdy Then
            If isQDRule Then
                stSQL = "insert into pub_cpt_zdy_union_qd values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            Else
                stSQL = "insert into pub_cpt_zdy_union values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            End If
        Else
            stSQL = "insert into pub_cpt_qdde_union values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        End If
        ' The shared parameter list is cleared first so that values left by an earlier query are
        ' not bound to these placeholders.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(na)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(result)
        g_db.SqlParameters.Add(formula)
        g_db.SqlParameters.Add(proname)
        g_db.SqlParameters.Add(is_cs)
        g_db.SqlParameters.Add(parentid)
        g_db.SqlParameters.Add(parentqdno)
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(is_insert)
        g_db.SqlParameters.Add(gjName)

        If Not g_db.ExecSQLPara(stSQL, True, "插入数据不成功！", CommandType.Text) Then

        End If
    End Sub

    ''' <summary>
    ''' Changes qd_no, qd_name and gj_name of the row with the given id. gjName is bound to both
    ''' name placeholders, and id is bound last for the where clause.
    ''' </summary>
    Private Sub UpdateData(ByVal id As Integer, ByVal qd_no As String, ByVal gjName As String, ByVal isZdy As Boolean, isQDRule As Boolean)
        Dim stSQL As String = ""
        If isZdy Then
            If isQDRule Then
                stSQL = "update pub_cpt_zdy_union_qd set qd_no=?,qd_name=?,gj_name=? where id=?"
            Else
                stSQL = "update pub_cpt_zdy_union set qd_no=?,qd_name=?,gj_name=? where id=?"
            End If
        Else
            stSQL = "update pub_cpt_qdde_union set qd_no=?,qd_name=?,gj_name=? where id=?"
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        g_db.SqlParameters.Add(gjName)
        g_db.SqlParameters.Add(gjName)
        g_db.SqlParameters.Add(id)
        If Not g_db.ExecSQLPara(stSQL, True, "更新数据出错!", CommandType.Text) Then

        End If
    End Sub

    ''' <summary>
    ''' Removes one row by id from the selected table. The tree is left untouched, and DeleteFormula
    ''' removes the tree nodes itself.
    ''' </summary>
    Private Sub DeleteData(ByVal id As Integer, ByVal isZdy As Boolean, isQDRule As Boolean)
        Dim strSql As String = ""
        If isZdy Then
            If isQDRule Then
                strSql = "delete from pub_cpt_zdy_union_qd where id=?"

            Else
                strSql = "delete from pub_cpt_zdy_union where id=?"
            End If
        Else
            strSql = "delete from pub_cpt_qdde_union where id=?"
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.ExecSQLPara(strSql, True, "删除数据出错!", CommandType.Text) Then

        End If
    End Sub

    ''' <summary>
    ''' Tab 0 works on tlSwlmx with isZdy True and reloads the collections that match m_isQDMxRule.
    ''' Tab 2 works on tlQddemx with isZdy False. Other tabs do nothing.
    ''' </summary>
    Private Sub 删除计算式ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除计算式ToolStripMenuItem.Click
        Dim getDataFunCls As ReportCommonLib.GetDataClass = New ReportCommonLib.GetDataClass
        If Me.TabZong.SelectedIndex = 0 Then
            DeleteFormula(Me.tlSwlmx, True, m_isQDMxRule)
            If m_isQDMxRule Then
                ClearZdyQD()
                getDataFunCls.GetZDYDataResluts(mode, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)
            Else
                ClearZdy()
                getDataFunCls.GetZDYDataResluts(mode, m_dicNotShowResultClassname, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)
            End If
            ' InitData and RepaintData run after the collections are reloaded so that the view
            ' shows the state left by the delete.
            Me.InitData()
            Me.RepaintData()
        ElseIf Me.TabZong.SelectedIndex = 2 Then
            DeleteFormula(Me.tlQddemx, False, m_isQDMxRule)
            ClearQdde()
            getDataFunCls.GetDataResluts(mode, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            Me.InitData()
            Me.RepaintData()
        End If

    End Sub

    ''' <summary>
    ''' Deletion is refused unless every selected node passes IsTotalUnionNode. Each selection's
    ''' level-3 row id is deleted in the database, and the root nodes are collected and removed from
    ''' the tree afterwards.
    ''' </summary>
    Private Sub DeleteFormula(ByVal tl As TreeList, ByVal isZdy As Boolean, isQDRule As Boolean)
        Dim treeNodeSel As TreeListMultiSelection = tl.Selection
        If treeNodeSel Is Nothing Then
            MsgBox("未选中节点!", , "提示")
            Exit Sub
        End If
        If Not IsTotalUnionNode(treeNodeSel) Then
            MsgBox("当前选项中含非自定义项,不能删除!", , "提示")
            Exit Sub
        End If
        Dim dicNodes As Collection = New Collection
        Dim delId As Integer
        For Each selectNode As TreeListNode In treeNodeSel
            ' LoadNode runs first so that the first-child chain down to level 3 is filled before
            ' GetLevelNode walks it.
            LoadNode(selectNode, isZdy)
            ' For a level-0 or level-1 selection, only the first level-3 descendant along the
            ' first-child chain is reached. Only that row's id is deleted for that selection.
            Dim node As TreeListNode = GetLevelNode(selectNode, 3)
            If Not node Is Nothing Then
                delId = node.Item(6)
                If IsDBNull(delId) Then
                    Continue For
                End If
                DeleteData(delId, isZdy, isQDRule)
                Dim rootNode As TreeListNode = GetRootParentNode(selectNode)
                If rootNode Is Nothing Then
                    Continue For
                End If
                dicNodes.Add(rootNode)
            End If
        Next
        ' Tree nodes are removed only after every selected row id has been read and deleted.
        If dicNodes.Count > 0 Then
            For Each treeNode As TreeListNode In dicNodes
                tl.DeleteNode(treeNode)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Calls the view object's level loaders on the node and on its first child at each level below
    ''' it, choosing zdyviewObj or gjviewObj by isZdy. Each loader must leave at least one child, or
    ''' the following Nodes(0) fails.
    ''' </summary>
    Private Sub LoadNode(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal isZdy As Boolean)
        If isZdy Then
            Select Case node.Level
                Case 0
                    zdyviewObj.LoadNodeLeve1(node)
                    zdyviewObj.LoadNodeLeve2(node.Nodes(0))
                    zdyviewObj.LoadNodeLeve3(node.Nodes(0).Nodes(0))

                Case 1
                    zdyviewObj.LoadNodeLeve2(node)
                    zdyviewObj.LoadNodeLeve3(node.Nodes(0))

                Case 2
                    zdyviewObj.LoadNodeLeve3(node)
                Case Else

            End Select
        Else
            Select Case node.Level
                Case 0
                    gjviewObj.LoadNodeLeve1(node)
                    gjviewObj.LoadNodeLeve2(node.Nodes(0))
                    gjviewObj.LoadNodeLeve3(node.Nodes(0).Nodes(0))

                Case 1
                    gjviewObj.LoadNodeLeve2(node)
                    gjviewObj.LoadNodeLeve3(node.Nodes(0))

                Case 2
                    gjviewObj.LoadNodeLeve3(node)
                Case Else

            End Select
        End If


    End Sub

    ''' <summary>
    ''' Clicking either tree refreshes which context-menu items are shown for the current selection.
    ''' </summary>
    Private Sub TreezdyFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlSwlmx.Click
        SetState(tlSwlmx)
    End Sub
    Private Sub TreeGJFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlQddemx.Click
        SetState(tlQddemx)
    End Sub
    ''' <summary>
    ''' Menu items 1 and 2 are shown only when every selected node is a union node. With no
    ''' selection, only item 1 is hidden.
    ''' </summary>
    Private Sub SetState(ByVal tl As TreeList)
        Dim selectItemNode As TreeListMultiSelection = tl.Selection
        If selectItemNode Is Nothing Then
            cmUnion.Items(1).Visible = False
            Exit Sub
        End If
        Dim isTotal As Boolean = IsTotalUnionNode(selectItemNode)
        If isTotal Then
            cmUnion.Items(1).Visible = True
            cmUnion.Items(2).Visible = True
        Else
            cmUnion.Items(1).Visible = False
            cmUnion.Items(2).Visible = False
        End If

        For Each treeNode As TreeListNode In selectItemNode
            Dim levelNode As TreeListNode = GetLevelNode(treeNode, 1)
            If Not levelNode Is Nothing AndAlso levelNode.Item(1) = "自定义计算" Then
                If treeNode.Level = 1 Then

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 是否是合并节点
    ''' </summary>
    ''' <param name="mulSel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsTotalUnionNode(ByVal mulSel As TreeListMultiSelection) As Boolean
        ' Returns True only if every selected node's level-1 node has "自定义计算" in column 1. For a
        ' level-0 selection that is its first child. An empty selection returns True.
        Dim result As Boolean = True
        For Each selectItem As TreeListNode In mulSel
            Dim levelNode As TreeListNode = GetLevelNode(selectItem, 1)
            If levelNode Is Nothing OrElse Not (levelNode.Item(1) = "自定义计算") Then
                result = False
                Exit For
            End If

        Next
        Return result
    End Function

    ''' <summary>
    ''' 获取指定层级的节点
    ''' </summary>
    ''' <param name="tlNode"></param>
    ''' <param name="level"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLevelNode(ByVal tlNode As TreeListNode, ByVal level As Integer) As TreeListNode
        ' A node at the requested level returns itself. A deeper target follows first children
        ' down, and a shallower one follows parents up. For example, a level-3 node asked for
        ' level 1 returns its grandparent.
        If tlNode.Level = level Then
            Return tlNode
        End If
        Dim retriveNode As TreeListNode = Nothing
        If tlNode.Level < level Then
            GetChildNode(tlNode, level, retriveNode)
        Else
            GetParentNode(tlNode, level, retriveNode)
        End If
        Return retriveNode
    End Function

    ''' <summary>
    ''' level must not be below 0. Otherwise the walk passes the root, whose ParentNode is Nothing,
    ''' and the next call fails.
    ''' </summary>
    Private Sub GetParentNode(ByVal tlNode As TreeListNode, ByVal level As Integer, ByRef retriveNode As TreeListNode)
        If tlNode.Level = level Then
            retriveNode = tlNode
            Exit Sub
        End If
        GetParentNode(tlNode.ParentNode, level, retriveNode)

    End Sub
    Private Sub GetChildNode(ByVal tlNode As TreeListNode, ByVal level As Integer, ByRef retriveNode As TreeListNode)
        If tlNode.Level = level Then
            retriveNode = tlNode
            Exit Sub
        End If
        ' Only the first child is followed at each step. When a leaf is reached first, that leaf
        ' is returned, so callers can get a node shallower than the level they asked for.
        If tlNode.Nodes.Count > 0 Then
            GetChildNode(tlNode.Nodes(0), level, retriveNode)
        Else
            retriveNode = tlNode
        End If

    End Sub

    ''' <summary>
    ''' Each cell edit goes straight to ModifyProperty. For rows not at level 1, this opens the edit
    ''' dialog.
    ''' </summary>
    Private Sub TreezdyFormula_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CellValueChangedEventArgs) Handles tlSwlmx.CellValueChanged
        ModifyProperty(e.Node, True, m_isQDMxRule)
    End Sub

    Private Sub TreeGJFormula_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CellValueChangedEventArgs) Handles tlQddemx.CellValueChanged
        ModifyProperty(e.Node, False, m_isQDMxRule)
    End Sub


    ''' <summary>
    ''' Only the first selected node of the active tab's tree is edited. Tabs other than 0 and 2
    ''' leave the node as Nothing and return.
    ''' </summary>
    Private Sub 修改计算式ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 修改计算式ToolStripMenuItem.Click
        Dim treeMulSel As TreeListNode = Nothing
        Dim isZdy As Boolean = False
        If Me.TabZong.SelectedIndex = 0 Then
            treeMulSel = tlSwlmx.Selection(0)
            isZdy = True
        ElseIf Me.TabZong.SelectedIndex = 2 Then
            treeMulSel = tlQddemx.Selection(0)
            isZdy = False
        End If
        If treeMulSel Is Nothing Then Exit Sub

        ModifyProperty(treeMulSel, isZdy, m_isQDMxRule)
    End Sub

    Private Sub ModifyProperty(ByVal tlNode As TreeListNode, ByVal isZdy As Boolean, isQDRule As Boolean)
        If tlNode Is Nothing Then Exit Sub
        ' For a level-1 node, only column 1 is overwritten with m_unionFloor. The database is not
        ' touched.
        If tlNode.Level = 1 Then
            tlNode.Item(1) = m_unionFloor
            Exit Sub
        End If

        LoadNode(tlNode, isZdy)
        Dim formulaNode As TreeListNode = GetLevelNode(tlNode, 3)
        If formulaNode Is Nothing Then Exit Sub
        ' Column 6 of the level-3 node holds the row id, which UpdateData uses in its where
        ' clause.
        Dim rowid As Integer = formulaNode.Item(6)
        If IsDBNull(rowid) Then Exit Sub
        Dim isModify As Boolean = False
        Dim modifyFrm As New ModifyProFrm()
        modifyFrm.m_isZdy = isZdy
        modifyFrm.m_id = rowid
        ' Cancelling the dialog leaves the stored row unchanged.
        If Not modifyFrm.ShowDialog() = DialogResult.OK Then Exit Sub
        Dim qd_no As String = ""
        Dim qd_na As String = ""
        Dim gjName As String = ""

        qd_no = modifyFrm.m_strNo
        qd_na = modifyFrm.m_strName
        gjName = modifyFrm.m_strName

        UpdateData(rowid, qd_no, gjName, isZdy, isQDRule)
        isModify = True

        If isModify Then
            Dim getDataFunCls As ReportCommonLib.GetDataClass = New ReportCommonLib.GetDataClass
            ' The custom branch reloads the collections that match isQDRule.
            If isZdy Then
                If isQDRule Then
                    ClearZdyQD()
                    getDataFunCls.GetZDYDataResluts(mode, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)
                Else
                    ClearZdy()
                    getDataFunCls.GetZDYDataResluts(mode, m_dicNotShowResultClassname, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)
                End If
            Else
                ' The non-custom branch reloads every collection group, whatever the value of
                ' isQDRule.
                ClearQdde()
                getDataFunCls.GetDataResluts(mode, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            End If
            InitData()
            RepaintData()
        End If
    End Sub



    Private Sub ShowInfoInUserdefineStatus(ByVal tl As TreeList, ByRef tlStatus As System.Windows.Forms.ToolStripLabel)

    End Sub

    ''' <summary>
    ''' 获取单位 和合计
    ''' </summary>
    ''' <param name="tl"></param>
    ''' <param name="nodeLevel"></param>
    ''' <param name="unitColumnIndex"></param>
    ''' <param name="resultColumnIndex"></param>
    ''' <param name="tlStatus"></param>
    ''' <remarks></remarks>
    Private Sub ShowInfoInStatus(ByVal tl As TreeList, ByVal nodeLevel As Integer, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef tlStatus As System.Windows.Forms.ToolStripLabel)
        ' The label is cleared first, so an empty tree leaves it blank. Column resultColumnIndex
        ' is summed per unit, taken from unitColumnIndex, at nodes of exactly nodeLevel.
        tlStatus.Text = ""
        If tl.Nodes.Count = 0 Then Exit Sub
        Dim dicUnitResult As New Dictionary(Of String, Double)
        Dim totalResult As Double = 0
        For Each treeNode As TreeListNode In tl.Nodes
            GetNodeResult(treeNode, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)


        Next
        Dim strStatus As String = ""
        Dim resultDic As KeyValuePair(Of String, Double)
        For Each resultDic In dicUnitResult
            ' Each total is rounded to 3 decimals before it is turned into text. For example,
            ' 12.3456 shows as 12.346.
            Dim resultValue As String = Math.Round(resultDic.Value, 3)
            strStatus += "【" & resultDic.Key & "】" & vbTab & resultValue & vbTab
        Next
        ' "m3" and "m2" are replaced before the bare "m", because otherwise they would become
        ' "长度3" and "长度2". For example, "【m3】 5 【m】 4" becomes "【总体积】 5 【长度】 4".
        If strStatus.Length > 0 Then
            strStatus = strStatus.Replace("m3", "总体积")
            strStatus = strStatus.Replace("m2", "总面积")
            strStatus = strStatus.Replace("m³", "总体积")
            strStatus = strStatus.Replace("㎡", "总面积")
            strStatus = strStatus.Replace("m", "长度")
            strStatus = strStatus.Replace("樘", "个数")
        End If


        tlStatus.Text = strStatus
    End Sub


    ''' <summary>
    ''' Visits every child, not just the first, until nodes of nodeLevel are reached. Deeper nodes
    ''' are never visited because the descent stops at that level.
    ''' </summary>
    Private Sub GetNodeResult(ByVal destNode As TreeListNode, ByVal nodeLevel As Integer, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If destNode.Level = nodeLevel Then
            GetNodeResult(destNode, unitColumnIndex, resultColumnIndex, dicUnitResult)
        Else
            If destNode.Nodes.Count > 0 Then
                For Each treeNode As TreeListNode In destNode.Nodes
                    GetNodeResult(treeNode, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows with a blank unit are skipped. A unit already present gets the new value added to its
    ''' total, so m3 rows of 5 and 2.5 give 7.5.
    ''' </summary>
    Private Sub GetNodeResult(ByVal destNode As TreeListNode, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If String.IsNullOrWhiteSpace(destNode(unitColumnIndex)) Then Return

        Dim tmpResult As Double = 0
        Dim strUnit As String = destNode(unitColumnIndex)
        If dicUnitResult.ContainsKey(strUnit) Then
            tmpResult = dicUnitResult(strUnit)
            tmpResult = tmpResult + destNode.Item(resultColumnIndex)
            ' The key is removed and then added again below, because Add throws when the key
            ' already exists.
            dicUnitResult.Remove(strUnit)
        Else
            tmpResult = destNode.Item(resultColumnIndex)
        End If
        dicUnitResult.Add(strUnit, tmpResult)
    End Sub

    Private Sub btnDisplaySetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDisplaySetting.Click
        Dim displayCFrm As DisplayControlFrm = DisplayControlFrm.InitForm()

        ' Show returns without waiting. The check therefore reads whatever DialogResult the form
        ' holds at that moment, and the data is reloaded only if that value is Yes.
        displayCFrm.Show()
        If displayCFrm.DialogResult = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If

    End Sub

End Class
