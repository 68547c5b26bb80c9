''' <summary>
''' Edits the calculation rule, the comparison condition and a free-text remark of one chosen count,
''' and keeps all three in the database through g_db. On load it fills a tree of insertable items
''' and a combo of counts for graphyID. Choosing a count rebuilds the rule and condition text from
''' stored token rows and loads the remark. Text is composed by typing, or by buttons and tree
''' double-clicks that splice tokens into whichever box was last clicked. Each edit splits the text
''' into tokens against the known item names and checks brackets and operator placement. On failure
''' the box turns red; on success the stored token rows are rewritten, and leaving a box saves
''' again.
''' </summary>
Public Class CalcRuleDlg
    ''' <summary>
    ''' Read on Load as the pid filter for both the item tree and the count combo, so it must be set
    ''' before the form is shown.
    ''' </summary>
    Public graphyID As Integer = 0
    ''' <summary>
    ''' Token list of the last valid rule text; each element is a two-string array of item id and
    ''' item name or literal number. It is Nothing while the rule box is empty or invalid.
    ''' </summary>
    Dim CalRule As Collection = Nothing '计算规则
    ''' <summary>
    ''' Same token form as CalRule, built from the condition text after "&gt;=" and "&lt;=" become
    ''' "A" and "B".
    ''' </summary>
    Dim Calcondition As Collection = Nothing '计算条件
    ''' <summary>
    ''' Only the MouseDown handlers change this, so focusing a box by keyboard leaves button and
    ''' tree inserts going to the box clicked before.
    ''' </summary>
    Dim txtFlag As Integer = 1   '1表示在txtcalRule中插入,2表示在txtcondition里面插入
    Dim txtInsertIndex As Integer = 0
    ''' <summary>
    ''' Maps count name (key) to count id. Every save looks it up with the combo text, so saves are
    ''' skipped whenever that text is not a loaded name.
    ''' </summary>
    Dim CalcCol As New Collection
    Private Sub CalcRuleDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tree loads first, then the counts; selecting the first count raises
        ' SelectedIndexChanged, which loads that count's rule, condition and remark.
        LoadCountItem()
        LoadCalCount()
    End Sub
    Private Sub LoadCountItem()
        ' Lists the items whose pid is graphyID as root nodes; double-clicking one inserts it into
        ' the active box.
        TreeViewCountItem.Nodes.Clear()
        Dim dsitems As DataSet = Nothing
        Dim sql As String = ""
        sql = "select id,name from pub_cpt_countrule_Proper where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyID)
        g_db.QueryInterfacePara(sql, dsitems, "")
        If dsitems.Tables(0).Rows.Count = 0 Then
            Return
        Else
            For i = 0 To dsitems.Tables(0).Rows.Count - 1
                Dim node As New TreeNode
                node.Text = dsitems.Tables(0).Rows(i).Item("name")
                ' The id is kept twice, as an Integer in Tag and as a string in Name.
                node.Tag = CInt(dsitems.Tables(0).Rows(i).Item("id"))
                node.Name = dsitems.Tables(0).Rows(i).Item("id")
                TreeViewCountItem.Nodes.Add(node)
            Next
        End If
    End Sub
    Private Sub LoadCalCount()
        Dim dsitems As DataSet = Nothing
        Dim sql As String = Nothing
        sql = "select id,name from pub_cpt_count  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyID)
        g_db.QueryInterfacePara(sql, dsitems, "")
        ' With no rows this returns before the clears below, so the combo and CalcCol keep their
        ' earlier contents.
        If dsitems.Tables(0).Rows.Count = 0 Then
            Return
        End If
        cmbCalcCount.Items.Clear()
        CalcCol.Clear()
        For i = 0 To dsitems.Tables(0).Rows.Count - 1
            Dim itemName As String = dsitems.Tables(0).Rows(i).Item("name")
            Dim ID As Integer = dsitems.Tables(0).Rows(i).Item("id")
            cmbCalcCount.Items.Add(itemName)
            ' The name is the key, so two counts with the same name make Collection.Add raise an
            ' error.
            CalcCol.Add(ID, itemName)
        Next
        If cmbCalcCount.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which loads the first count's stored
            ' rule.
            cmbCalcCount.SelectedIndex = 0
        End If
    End Sub
    Private Sub cmbCalcCount_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCalcCount.SelectedIndexChanged
        ' Ignores selections whose text is not a loaded count name.
        If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
        Dim id As Integer = CalcCol(cmbCalcCount.Text)
        LoadCurCountItemRule(id)
    End Sub
    Private Function IsRightRule() As Boolean
        ' Validity is read from the red backgrounds set by the TextChanged handlers rather than by
        ' parsing the text again.
        If txtcalRule.BackColor = Color.Red Or txtcondition.BackColor = Color.Red Then
            Return False
        End If
        Return True
    End Function
    Private Sub LoadCurCountItemRule(ByVal id As Integer)
        ' Each loader assigns box text, which raises TextChanged; the rule and condition are
        ' therefore validated again and written back for the selected count as they load.
        LoadTextItemRule(id)
        LoadCalCondition(id)
        LoadCalRemark(id)
    End Sub
    Private Sub LoadCalRemark(ByVal id As Integer)
        txtremark.Text = ""
        Dim dsRes As DataSet = Nothing
        ' The remark lives in the CalcRule column of pub_cpt_count_proper, the same column
        ' Updatepub_cpt_count_proper writes.
        Dim strSQL As String = "select CalcRule from pub_cpt_count_proper where CountID=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(strSQL, dsRes, "")
        If dsRes.Tables(0).Rows.Count = 0 Then Return
        Dim remark As String = dsRes.Tables(0).Rows(0).Item("CalcRule")
        txtremark.Text = remark
    End Sub
    Private Sub LoadCalCondition(ByVal id As Integer)
        txtcondition.Text = ""
        Dim dsitems As DataSet = Nothing
        Dim sql As String = Nothing
        ' Fetches the condition tokens of count id, keeping only global items (pid 0) or items of
        ' the graphy that owns the count, ordered by a.id. Both placeholders take the same id.
        sql = "select b.name,a.value from pub_cpt_condition a,pub_cpt_countrule_Proper b where a.pid=? and a.flid=b.id and ( b.pid=0 or b.pid in (select b.id from pub_cpt_count a,pub_cpt_graphy b where a.id=? and a.pid=b.id )) order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, dsitems, "")
        If dsitems.Tables(0).Rows.Count = 0 Then
            txtcondition.BackColor = System.Drawing.SystemColors.Window
            Return
        End If
        For i = 0 To dsitems.Tables(0).Rows.Count - 1
            Dim itemName As String = dsitems.Tables(0).Rows(i).Item("name")
            ' Numbers are stored under the numeric item with the literal in value, so the literal
            ' is shown instead of the item name to rebuild the typed text.
            If itemName = "数值(默认为1)" Then
                txtcondition.Text += CStr(dsitems.Tables(0).Rows(i).Item("value"))
            Else
                txtcondition.Text += itemName
            End If

        Next
        txtcondition.BackColor = System.Drawing.SystemColors.Window
    End Sub
    Private Sub LoadTextItemRule(ByVal id As Integer)
        txtcalRule.Text = ""
        Dim dsitems As DataSet = Nothing
        Dim sql As String = Nothing
        ' Fetches the rule tokens of count id, keeping only items that are global or share the
        ' count's pid, ordered by a.id.
        sql = "select b.name,a.value from pub_cpt_countrule a,pub_cpt_countrule_Proper b,pub_cpt_count c where  a.pid=c.id and a.flid=b.id and c.id=? and (c.pid=b.pid or b.pid=0) order by a.id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, dsitems, "")
        If dsitems.Tables(0).Rows.Count = 0 Then
            txtcondition.BackColor = System.Drawing.SystemColors.Window
            Return
        End If
        Dim strRule As String = ""
        ' Concatenates the tokens without separators; for example, stored rows "(", X, "+",
        ' numeric 2, ")" give "(X+2)".
        For i = 0 To dsitems.Tables(0).Rows.Count - 1
            Dim itemName As String = dsitems.Tables(0).Rows(i).Item("name")
            If itemName = "数值(默认为1)" Then
                strRule += CStr(dsitems.Tables(0).Rows(i).Item("value"))
            Else
                strRule += itemName
            End If
        Next
        ' A single assignment raises TextChanged once for the whole rebuilt rule instead of once
        ' per token.
        txtcalRule.Text = strRule
        txtcalRule.BackColor = System.Drawing.SystemColors.Window
    End Sub
    Private Sub TreeViewCountItem_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewCountItem.NodeMouseDoubleClick
        Dim id As Integer = e.Node.Tag
        Dim itemName As String = e.Node.Text
        Dim strValue As String = ""
        ' The numeric item inserts the literal "1", its default value, rather than its name.
        If itemName = "数值(默认为1)" Then
            strValue = "1"
        Else
            strValue = e.Node.Text
        End If
        UpdateText(txtFlag, txtInsertIndex, strValue)
    End Sub
    ''' <summary>
    ''' Accepts text with exactly one "&gt;" or "&lt;" that is neither the first nor the last
    ''' character. The whole text, comparison included, must then pass IsRightCalRule.
    ''' </summary>
    Private Function IsRightCalCondition(ByVal formal As String, ByRef CalCondition As Collection) As Boolean
        If formal Is Nothing Then Return False
        If formal.Contains(">") = False And formal.Contains("<") = False Then
            Return False
        End If
        Dim leftCalRule As String
        Dim leftStr As String = ""
        Dim rightStr As String = ""
        If formal.Contains(">") Then    '选取第一个>或者<，不能为开头和结尾字符
            Dim index = formal.IndexOf(">")
            ' Rejects a sign at either end, for example ">X" or "X<".
            If index = 0 Or index = formal.Length - 1 Then
                Return False
            End If
            leftStr = formal.Substring(0, index)
            rightStr = formal.Substring(index + 1, formal.Length - index - 1)
            ' A second comparison sign on either side rejects the text, so "X>Y>Z" and "X<Y>Z"
            ' both fail.
            If leftStr.Contains(">") Or leftStr.Contains("<") Then
                Return False
            End If
            If rightStr.Contains(">") Or rightStr.Contains("<") Then
                Return False
            End If
        Else
            ' Reached only when there is no ">", so this is the first "<".
            Dim index = formal.IndexOf("<")
            If index = 0 Or index = formal.Length - 1 Then
                Return False
            End If
            leftStr = formal.Substring(0, index)
            rightStr = formal.Substring(index + 1, formal.Length - index - 1)
            If leftStr.Contains(">") Or leftStr.Contains("<") Then
                Return False
            End If
            If rightStr.Contains(">") Or rightStr.Contains("<") Then
                Return False
            End If
        End If
        leftCalRule = formal
        ' Two-character signs become single letters that ResolveFormal treats as separators. For
        ' example, "X>=5" is split at ">" into "X" and "=5", passes, becomes "XA5" and then yields
        ' the tokens X, A, 5.
        leftCalRule = leftCalRule.Replace(">=", "A")
        leftCalRule = leftCalRule.Replace("<=", "B")
        Return IsRightCalRule(leftCalRule, CalCondition)
    End Function
    '从运行展开字符串可以判断，一般包含4种类型：],[,(,),数字(算进和运行表达式的数字),计算项，+,-,*,×,/,>,<,>=,<=
    '停止符，运算符，计算项，
    Private Function IsRightCalRule(ByVal formal As String, ByRef CalRule As Collection) As Boolean
        If ResolveFormal(formal, CalRule) = False Then Return False
        If CalRule Is Nothing Then Return False
        If CalRule.Count = 0 Then Return False
        Dim iless As Integer = 0   '{ }
        Dim jless As Integer = 0  '[ ]
        Dim kless As Integer = 0  '( )
        Dim i As Integer
        Dim items() As String
        Dim itemName As String
        Dim PreItemName As String = ""
        For i = 1 To CalRule.Count
            ' Each element is the {id, name-or-value} pair from ResolveFormal; the check uses only
            ' the text part.
            items = CalRule(i)
            itemName = items(1)
            Select Case itemName
                Case "{"
                    iless += 1
                    PreItemName = itemName
                Case "["
                    jless += 1
                    PreItemName = itemName
                Case "("
                    kless += 1
                    PreItemName = itemName
                Case "}"
                    ' A closing bracket with no open one of its kind rejects at once, so ")X("
                    ' fails at its first token.
                    If iless = 0 Then Return False
                    iless = iless - 1
                    ' A closing bracket right after its opener means an empty pair; for example,
                    ' "()" is rejected.
                    If PreItemName = "{" Then Return False
                    PreItemName = itemName
                Case "]"
                    If jless = 0 Then Return False
                    jless = jless - 1
                    If PreItemName = "[" Then Return False
                    PreItemName = itemName
                Case ")"
                    If kless = 0 Then Return False
                    kless = kless - 1
                    If PreItemName = "(" Then Return False
                    PreItemName = itemName
                ' Square root and square may not follow an operator or comparison. They do not
                ' update PreItemName, so later checks still see the token before them.
                Case "平方根", "平方"
                    If PreItemName = "+" Or PreItemName = "-" Or PreItemName = "*" Or PreItemName = "×" Or _
                        PreItemName = "/" Or PreItemName = ">" Or PreItemName = "<" Or PreItemName = "A" Or PreItemName = "B" Then
                        Return False
                    End If
                Case Else
                    PreItemName = itemName
            End Select
        Next
        ' Unbalanced brackets fail; for example, "(X+Y" ends with kless = 1.
        If iless <> 0 Or jless <> 0 Or kless <> 0 Then
            Return False
        End If
        ' The rule may not end on an operator or comparison. For example, "X+" fails because the
        ' last recorded token is "+".
        If PreItemName = "+" Or PreItemName = "-" Or PreItemName = "*" Or PreItemName = "×" Or _
            PreItemName = "/" Or PreItemName = ">" Or PreItemName = "<" Or PreItemName = "A" Or PreItemName = "B" Or PreItemName = "平方根" Or PreItemName = "平方" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Splits formale at single-character separators, then resolves each piece to an item id from
    ''' GetCalCountItem. For example, "(X+2)*Y" gives "(", X, "+", 2, ")", "*", Y. Every separator
    ''' must itself be a known item name, or resolution fails.
    ''' </summary>
    Private Function ResolveFormal(ByVal formale As String, ByRef ReCalRule As Collection) As Boolean
        If formale = "" Then
            Return False
        End If
        Dim col As New Collection
        Dim SingItem As String = ""
        Dim beforeSing As String = ""
        For i = 0 To formale.Length - 1
            SingItem = formale.Substring(i, 1)
            ' "A" and "B" are separators because they stand for ">=" and "<=" after the
            ' replacement in IsRightCalCondition.
            If SingItem = "[" Or SingItem = "]" Or SingItem = "(" Or SingItem = ")" Or SingItem = "+" Or SingItem = "-" Or SingItem = "*" Or SingItem = "×" Or SingItem = "/" Or _
                SingItem = ">" Or SingItem = "<" Or SingItem = "A" Or SingItem = "B" Then
                ' A separator first flushes the text gathered since the previous separator, which
                ' keeps the order of the pieces.
                If beforeSing = "" Then
                    col.Add(SingItem)
                Else
                    col.Add(beforeSing)
                    col.Add(SingItem)
                End If
                beforeSing = ""
            Else
                beforeSing += SingItem
            End If
        Next
        ' Trailing text after the last separator, such as Y in "X*Y", is flushed here.
        If beforeSing <> "" Then
            col.Add(beforeSing)
        End If
        Dim calCount As Collection = Nothing
        GetCalCountItem(calCount)
        Dim str As String = ""
        ' ReCalRule is replaced before any failure return, so a failing caller gets an empty or
        ' partial collection, never the previous one.
        ReCalRule = New Collection
        If calCount Is Nothing Then Return False
        Dim id As Integer
        Dim name As String
        For Each item In col
            str = item
            ' The lookup is by item name; the stored text part is the name itself.
            If calCount.Contains(str) = True Then
                id = calCount(str)
                name = str
                Dim rule(1) As String
                rule(0) = id
                rule(1) = name
                ReCalRule.Add(rule)
            Else
                If IsNumeric(str) = True Then
                    ' Any numeric piece maps to the id of the item named "数值(默认为1)", which must be
                    ' in calCount, and keeps its literal as the text part.
                    id = calCount("数值(默认为1)")
                    Dim strValue As String = str
                    Dim rule(1) As String
                    rule(0) = id
                    rule(1) = strValue
                    ReCalRule.Add(rule)
                Else
                    ' Any piece that is neither a known name nor numeric fails the whole text.
                    Return False
                End If
            End If
        Next
        Return True
    End Function
    '获取配置规则和配置条件中的项目名称及ID值
    Private Sub GetCalCountItem(ByRef calCount As Collection)
        If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
        Dim ItemID As Integer = CalcCol(cmbCalcCount.Text)
        Dim dsCountItem As DataSet = Nothing
        Dim sql As String = "select id,name from pub_cpt_countrule_Proper where pid=0"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, dsCountItem, "")
        If dsCountItem.Tables(0).Rows.Count = 0 Then Return
        calCount = New Collection
        For i = 0 To dsCountItem.Tables(0).Rows.Count - 1
            Dim strValue As String = dsCountItem.Tables(0).Rows(i).Item("name")
            ' The stored ">=" and "<=" names are keyed as "A" and "B" to match the tokens
            ' ResolveFormal produces.
            If strValue = ">=" Then
                strValue = "A"
            ElseIf strValue = "<=" Then
                strValue = "B"
            End If
            ' The name is the key, so a repeated global name makes Collection.Add raise an error.
            calCount.Add(CStr(dsCountItem.Tables(0).Rows(i).Item("id")), strValue)
        Next
        ' Fetches the items whose pid equals the pid of the selected count.
        sql = "select a.id,a.name from pub_cpt_countrule_Proper a, pub_cpt_count b where b.id=? and b.pid=a.pid "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ItemID)
        g_db.QueryInterfacePara(sql, dsCountItem, "")
        If dsCountItem.Tables(0).Rows.Count = 0 Then Return
        For i = 0 To dsCountItem.Tables(0).Rows.Count - 1
            Dim strValue As String = dsCountItem.Tables(0).Rows(i).Item("name")
            ' Names already present are skipped, so a global item keeps priority over a same-named
            ' item of the count's parent.
            If calCount.Contains(strValue) = True Then
                Continue For
            End If
            calCount.Add(CStr(dsCountItem.Tables(0).Rows(i).Item("id")), strValue)
        Next
    End Sub
    ''' <summary>
    ''' Writes the remark as an upsert keyed by countid: it inserts a full row when none exists, and
    ''' otherwise updates only CalcRule.
    ''' </summary>
    Private Sub Updatepub_cpt_count_proper(ByVal countid As Integer, ByVal Remark As String)
        Dim dsCountItem As DataSet = Nothing
        Dim sql As String = "select * from pub_cpt_count_proper where countid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(countid)
        g_db.QueryInterfacePara(sql, dsCountItem, "")
        If dsCountItem Is Nothing Then Return
        If dsCountItem.Tables(0).Rows.Count = 0 Then
            ' Values are positional: a constant 1, countid, two empty strings, the remark in fifth
            ' place and an empty sixth.
            sql = "insert into pub_cpt_count_proper values(?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(1)
            g_db.SqlParameters.Add(countid)
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add(Remark)
            g_db.SqlParameters.Add("")
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Else
            sql = "update pub_cpt_count_proper set CalcRule=? where countid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Remark)
            g_db.SqlParameters.Add(countid)
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        End If
    End Sub
    Private Sub Updatepub_cpt_condition(ByVal pid As Integer, ByVal calcodition As Collection)
        ' Old condition rows are always deleted first, so a Nothing or empty collection just
        ' clears the stored condition.
        Dim sql As String = "delete  from pub_cpt_condition where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        If calcodition Is Nothing Then Return
        If calcodition.Count = 0 Then Return
        sql = "insert into pub_cpt_condition values(?,?,?,?)"
        For i = 1 To calcodition.Count
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            ' Each row gets its 1-based position i, then the item id and the name or literal value
            ' from the token pair.
            g_db.SqlParameters.Add(i)
            Dim strArr() As String = calcodition(i)
            g_db.SqlParameters.Add(strArr(0))
            g_db.SqlParameters.Add(strArr(1))
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub
    Private Sub UpdatePub_cpt_countrule(ByVal pid As Integer, ByVal CalRule As Collection)
        ' Replaces the rule rows the same way as Updatepub_cpt_condition: delete all for pid, then
        ' insert each token with its 1-based position.
        Dim sql As String = "delete  from pub_cpt_countrule where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        If CalRule Is Nothing Then Return
        If CalRule.Count = 0 Then Return
        sql = "insert into pub_cpt_countrule values(?,?,?,?)"
        For i = 1 To CalRule.Count
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(i)
            Dim strArr() As String = CalRule(i)
            g_db.SqlParameters.Add(strArr(0))
            g_db.SqlParameters.Add(strArr(1))
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub
    Private Sub txtcalRule_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcalRule.TextChanged
        ' An empty box counts as valid but holds no tokens; nothing is saved here, although
        ' leaving the box will clear the stored rule.
        If txtcalRule.Text = "" Then
            txtcalRule.BackColor = System.Drawing.SystemColors.Window
            CalRule = Nothing
            Return

        End If
        ' Runs on every edit, so each keystroke that leaves a valid rule rewrites the database
        ' rows at once.
        If IsRightCalRule(txtcalRule.Text, CalRule) = False Then
            txtcalRule.BackColor = Color.Red
            ' Clearing the tokens on failure makes a later Leave delete the stored rule rather
            ' than keep stale rows.
            CalRule = Nothing
        Else
            txtcalRule.BackColor = System.Drawing.SystemColors.Window
            If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
            Dim id As Integer = CalcCol(cmbCalcCount.Text)
            UpdatePub_cpt_countrule(id, CalRule)
        End If
    End Sub
    Private Sub txtcondition_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcondition.TextChanged
        If txtcondition.Text = "" Then
            txtcondition.BackColor = System.Drawing.SystemColors.Window
            Calcondition = Nothing
            Return
        End If

        ' Applies the same validation, colouring and saving to the condition, using the
        ' one-comparison check.
        If IsRightCalCondition(txtcondition.Text, Calcondition) = False Then
            txtcondition.BackColor = Color.Red
            Calcondition = Nothing
        Else
            txtcondition.BackColor = System.Drawing.SystemColors.Window
            If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
            Dim id As Integer = CalcCol(cmbCalcCount.Text)
            Updatepub_cpt_condition(id, Calcondition)
        End If
    End Sub

    Private Sub txtcalRule_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcalRule.Leave
        If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
        Dim id As Integer = CalcCol(cmbCalcCount.Text)
        ' Saves whatever CalRule holds on leaving; when the text is empty or invalid, CalRule is
        ' Nothing and the stored rule rows are only deleted.
        UpdatePub_cpt_countrule(id, CalRule)
    End Sub
    Private Sub txtcondition_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcondition.Leave
        If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
        Dim id As Integer = CalcCol(cmbCalcCount.Text)
        ' Saves the condition on leaving, with the same delete-only effect when Calcondition is
        ' Nothing.
        Updatepub_cpt_condition(id, Calcondition)
    End Sub
    Private Sub txtremark_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtremark.Leave
        If CalcCol.Contains(cmbCalcCount.Text) = False Then Return
        Dim id As Integer = CalcCol(cmbCalcCount.Text)
        ' The remark is saved only here, since it has no TextChanged handler.
        Updatepub_cpt_count_proper(id, txtremark.Text)
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        ' Every operator and bracket button inserts its own caption, so captions must match item
        ' names that ResolveFormal can resolve.
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnReduction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReduction.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnMultiply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMultiply.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDivide.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnBracketsLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBracketsLeft.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnBracketsRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBracketsRight.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnLeftZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLeftZ.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnRightZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRightZ.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btndyh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndyh.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnxyh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnxyh.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btndydy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndydy.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnxydy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnxydy.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub BtnPf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPf.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub

    Private Sub Btnpfg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnpfg.Click
        UpdateText(txtFlag, txtInsertIndex, CType(sender, Button).Text)
    End Sub
    ''' <summary>
    ''' Replaces the current selection of the target box with Value. For example, text "X+Y" with
    ''' SelectionStart 2 and SelectionLength 1 plus Value "Z" gives "X+" + "Z" + "" = "X+Z".
    ''' Assigning Text raises TextChanged, so every insert is validated and may be saved.
    ''' </summary>
    Private Sub UpdateText(ByVal txtFlag As Integer, ByVal txtInsertIndex As Integer, ByVal Value As String)
        If txtFlag = 1 Then
            Dim length As Integer = Me.txtcalRule.Text.Length
            Dim index As Integer = Me.txtcalRule.SelectionStart
            Dim endindex As Integer = index + Me.txtcalRule.SelectionLength
            Dim beforStr As String = Me.txtcalRule.Text.Substring(0, index)
            Dim endStr As String = Me.txtcalRule.Text.Substring(endindex, length - endindex)
            Dim resStr As String = beforStr + Value + endStr
            Me.txtcalRule.Text = resStr

            ' Puts the caret just after the inserted text (3 in the example) and returns focus, so
            ' the next button or tree insert follows it.
            Me.txtcalRule.SelectionStart = index + Value.Length
            Me.txtcalRule.Focus()
        ElseIf txtFlag = 2 Then
            Dim length As Integer = Me.txtcondition.Text.Length
            Dim index As Integer = Me.txtcondition.SelectionStart
            Dim endindex As Integer = index + Me.txtcondition.SelectionLength
            Dim beforStr As String = Me.txtcondition.Text.Substring(0, index)
            Dim endStr As String = Me.txtcondition.Text.Substring(endindex, length - endindex)
            Dim resStr As String = beforStr + Value + endStr
            Me.txtcondition.Text = resStr

            Me.txtcondition.SelectionStart = index + Value.Length
            Me.txtcondition.Focus()
        End If
    End Sub

    Private Sub txtcalRule_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcalRule.MouseDown
        ' Marks the rule box as the target for later button and tree inserts.
        txtFlag = 1
    End Sub
    Private Sub txtcondition_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcondition.MouseDown
        ' Marks the condition box as the target for later button and tree inserts.
        txtFlag = 2
    End Sub
End Class
