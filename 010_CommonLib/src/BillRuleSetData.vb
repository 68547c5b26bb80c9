' Holds one bill row's rule settings and writes most edits straight to the database through the
' shared g_db connection, so assigning a property is itself a database write. Setters cascade:
' Specialty clears the rule value and goes through ElementSort, which clears CalcItem and relinks
' this detail row's rule, and CalcItem rebuilds the extra-parameter string. Rule rows in
' pub_calc_template can be shared by several sys_zdy_template_detail rows through their pid, so a
' rule is deleted only when no other row still points at it. The shared fields g_db, tableKey,
' dicElementId and _dicQdFx must be assigned before any setter runs.
Imports SqlDB
Imports AutoZ

Public Class BillRuleSetData

    ''' <summary>
    ''' Suffix for table names. When it is "_AZ", the detail, rule and extra-parameter tables switch
    ''' to their suffixed copies; pub_qdk and pub_fb always get whatever this holds appended.
    ''' </summary>
    Public Shared tableKey As String = ""

    ''' <summary>
    ''' Maps an integer sort code to bill sort text; UpdateBillSort searches it by value. It starts
    ''' as Nothing, so setting BillSort before it is assigned throws.
    ''' </summary>
    Public Shared _dicQdFx As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Element ids keyed by "specialty:elementSort", for example specialty "A" and element sort "B"
    ''' give key "A:B". Rule and calc-item lookups index it directly, so a missing key throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Shared dicElementId As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Shared connection whose SqlParameters list is positional and reused by every call here,
    ''' which is why each statement clears it before adding its values in placeholder order.
    ''' </summary>
    Public Shared g_db As DbClass

    ''' <summary>
    ''' When True, new pub_fb rows get negative ids from GetMinTableNextID instead of max(id)+1.
    ''' </summary>
    Public Shared IsJz As Boolean = False

    ''' <summary>
    ''' Id of this row in sys_zdy_template_detail, used in every WHERE on that table; -1 until
    ''' assigned.
    ''' </summary>
    Private _id As Integer = -1
    Private _qd_no As String = ""
    Private _qd_name As String = ""
    Private _character As String = ""
    Private _unit As String = ""
    Private _specialty As String = ""
    Private _elementSort As String = ""
    Private _calcItem As String = ""
    Private _addparam As String = ""
    Private _ruleName As String = ""
    Private _ruleValue As String = ""
    Private _fbName As String = ""
    Private _billSort As String = ""

    ''' <summary>
    ''' Leaves every field at its default; Copy builds on this.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Fills only the bill columns; specialty, element, calc item and rule fields stay empty.
    ''' Fields are set directly, so nothing is written to the database.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal billNum As String, ByVal billName As String, ByVal character As String, ByVal unit As String, ByVal fbName As String, ByVal billItem As String)
        _id = id
        _qd_no = billNum
        _qd_name = billName
        _character = character
        _unit = unit
        _fbName = fbName
        _billSort = billItem
    End Sub

    ''' <summary>
    ''' Sets every field directly, bypassing the setters, so loading a row this way triggers no
    ''' cascade and no database write.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal qd_no As String, ByVal qd_name As String, ByVal character As String, ByVal unit As String,
                   ByVal specialty As String, ByVal elementSort As String, ByVal calcItem As String, ByVal addparam As String,
                   ByVal ruleName As String, ByVal ruleValue As String, ByVal fbName As String, ByVal billSort As String)

        _id = id
        _qd_no = qd_no
        _qd_name = qd_name
        _character = character
        _unit = unit
        _specialty = specialty
        _elementSort = elementSort
        _calcItem = calcItem
        _addparam = addparam
        _ruleName = ruleName
        _ruleValue = ruleValue
        _fbName = fbName
        _billSort = billSort
    End Sub

    ''' <summary>
    ''' Same as the full constructor but without an id or extra parameters, so _id stays -1 and
    ''' _addparam stays empty.
    ''' </summary>
    Public Sub New(ByVal qd_no As String, ByVal qd_name As String, ByVal character As String, ByVal unit As String,
                   ByVal specialty As String, ByVal elementSort As String, ByVal calcItem As String, ByVal ruleName As String,
                   ByVal ruleValue As String, ByVal fbName As String, ByVal billSort As String)

        _qd_no = qd_no
        _qd_name = qd_name
        _character = character
        _unit = unit
        _specialty = specialty
        _elementSort = elementSort
        _calcItem = calcItem
        _ruleName = ruleName
        _ruleValue = ruleValue
        _fbName = fbName
        _billSort = billSort
    End Sub

    Public Property id As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Property qd_no As String
        Get
            Return _qd_no
        End Get
        Set(ByVal value As String)
            _qd_no = value
        End Set
    End Property

    Public Property qd_name As String
        Get
            Return _qd_name
        End Get
        Set(ByVal value As String)
            _qd_name = value
        End Set
    End Property

    Public Property Character As String
        Get
            Return _character
        End Get
        Set(ByVal value As String)
            _character = value
        End Set
    End Property

    Public Property Unit As String
        Get
            Return _unit
        End Get
        Set(ByVal value As String)
            _unit = value
            ' Runs on every assignment, even when the value is unchanged.
            UpdataUnit()
        End Set
    End Property

    ''' <summary>
    ''' Updates the unit in sys_zdy_template_detail (qd_dw) and in pub_qdk (dw) for every row
    ''' sharing this qd_no, not only the row with this _id.
    ''' </summary>
    Private Sub UpdataUnit()
        Dim strSql As String
        If tableKey = "_AZ" Then
            strSql = " Update sys_zdy_template_detail" & tableKey & " SET qd_dw=? WHERE qd_no = ?"
        Else
            strSql = " Update sys_zdy_template_detail SET qd_dw=? WHERE qd_no = ?"
        End If

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_unit)
        g_db.SqlParameters.Add(qd_no)
        g_db.ExecSQLPara(strSql, True, "更新构件计算项目出错！")

        If tableKey = "_AZ" Then
            strSql = " Update pub_qdk" & tableKey & " SET dw=? WHERE qd_no = ?"
        Else
            strSql = " Update pub_qdk" & tableKey & " SET dw=? WHERE qd_no = ?"
        End If

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_unit)
        g_db.SqlParameters.Add(qd_no)
        g_db.ExecSQLPara(strSql, True, "更新单位出错！")
    End Sub

    Public Property Specialty As String
        Get
            Return _specialty
        End Get
        Set(ByVal value As String)
            _specialty = value
            ' The rule value is cleared through the field, while ElementSort is cleared through
            ' its property so that its cascade and database updates run.
            _ruleValue = ""
            ElementSort = ""
        End Set
    End Property

    Public Property ElementSort As String
        Get
            ' Without a specialty the element sort reads empty, and through it CalcItem, Addparam
            ' and RuleValue read empty too.
            If String.IsNullOrEmpty(Specialty) Then
                Return ""
            End If
            Return _elementSort
        End Get
        Set(ByVal value As String)
            _elementSort = value
            ' Going through the CalcItem setter writes an empty count item and addstr for this
            ' row; InitAddstr is skipped because the item is empty.
            CalcItem = ""
            _addparam = ""
            ' The rule link changes only when the row has a rule name. With a linked rule: an
            ' empty element unlinks the row and deletes the rule if no other row uses it; a new
            ' element either gets this row a rule of its own (rule shared) or moves the existing
            ' rule to the new element. With no linked rule and a nonempty element, a rule is
            ' created.
            If Not String.IsNullOrEmpty(_ruleName) Then
                Dim currentRuleId As Integer = RuleId
                If currentRuleId <> -1 Then
                    Dim lisBillIds As List(Of Integer) = New List(Of Integer)
                    GetBillToRule(currentRuleId, lisBillIds)
                    If String.IsNullOrEmpty(_elementSort) Then
                        '取消构件
                        UpdateBillRuleId(-1)
                        ' The list includes this row itself, so a count of at most one means no
                        ' other row refers to the rule.
                        If lisBillIds.Count <= 1 Then
                            DeleteRuleValue(currentRuleId)
                        End If
                    Else
                        ' For example, if three rows share rule 7, this row gets a new rule and
                        ' rule 7 stays with the other two unchanged.
                        If lisBillIds.Count > 1 Then
                            AddRuleData()
                        Else
                            UpdateRuleValue(currentRuleId)
                        End If
                    End If
                Else
                    If Not String.IsNullOrEmpty(_elementSort) Then
                        AddRuleData()
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Moves an existing rule to the current element by setting its pid to the element id for
    ''' "specialty:elementSort".
    ''' </summary>
    Private Sub UpdateRuleValue(calcRuleId As Integer)
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            strSql = "update pub_calc_template" & tableKey & " set pid =? where id = ? "
        Else
            strSql = "update pub_calc_template set pid =? where id = ? "
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dicElementId(_specialty & ":" & _elementSort))
        g_db.SqlParameters.Add(calcRuleId)
        g_db.ExecSQLPara(strSql, True, "更新规则数据出错！")
    End Sub

    '计算项目
    Public Property CalcItem As String
        Get
            ' Reads empty whenever ElementSort reads empty, even if a calc item is stored.
            If String.IsNullOrEmpty(ElementSort) Then
                Return ""
            End If
            Return _calcItem
        End Get
        Set(ByVal value As String)
            _calcItem = value
            ' The extra-parameter string is cleared and, for a nonempty item, rebuilt before
            ' UpdateCalcItem, so the database receives the addstr that matches the new item.
            _addparam = ""
            If Not String.IsNullOrEmpty(_calcItem) Then
                _addparam = InitAddstr()
            End If
            UpdateCalcItem()
        End Set
    End Property

    ''' <summary>
    ''' Writes the calc item and extra-parameter string for row _id and blanks its express column.
    ''' </summary>
    Private Sub UpdateCalcItem()
        Dim strSql As String
        If tableKey = "_AZ" Then
            strSql = "update sys_zdy_template_detail" & tableKey & " set countitem=? , addstr=? ,express=?  where id=?"

        Else
            strSql = "update sys_zdy_template_detail set countitem=? , addstr=? ,express=?  where id=?"
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_calcItem)
        g_db.SqlParameters.Add(_addparam)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(_id)
        g_db.ExecSQLPara(strSql, True, "更新构件计算项目出错！")
    End Sub

    ''' <summary>
    ''' Deletes this row's sys_zdy_template_detail_add rows, then formats any rows found for it.
    ''' Otherwise it copies the template parameters of the current element and calc item from
    ''' pub_cpt_addparam into new detail rows. Either way it returns "name(value)" pairs joined by
    ''' commas, e.g. rows L=100 and W=20 give "L(100),W(20)".
    ''' </summary>
    Private Function InitAddstr() As String
        Dim strSql As String
        ' Element id used to find the calc item's template parameters; throws if the
        ' specialty/element pair is not in dicElementId.
        Dim n_pid As Integer = CType(dicElementId(_specialty & ":" & _elementSort), Integer)
        If tableKey = "_AZ" Then
            strSql = "delete from sys_zdy_template_detail_add" & tableKey & "  where pid=?"
        Else
            strSql = "delete from sys_zdy_template_detail_add  where pid=?"
        End If
        Dim ds As DataSet = New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_id)
        g_db.ExecSQLPara(strSql, True, "删除sys_zdy_template_detail_add" & tableKey & "出错！")
        Dim n_add As Integer = 0
        Dim n_pub_add As Integer = 0
        Dim addname As String = ""
        Dim value As String = ""
        Dim addstr As String = ""
        ds.Clear()
        If tableKey = "_AZ" Then
            strSql = "select * from sys_zdy_template_detail_add" & tableKey & " where pid=?"
        Else

            strSql = "select * from sys_zdy_template_detail_add where pid=?"
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_id)
        g_db.QueryInterfacePara(strSql, ds, "")
        If ds.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                addname = ds.Tables(0).Rows(i)("name")
                value = ds.Tables(0).Rows(i)("value")
                ' Only the first pair goes without a leading comma.
                If i <> 0 Then
                    addstr = addstr & "," & addname & "(" & value & ")"
                Else
                    addstr = addstr & addname & "(" & value & ")"
                End If
            Next
        Else
            If tableKey = "_AZ" Then
                ' Joins parameters to their calc item by pub_cpt_count.id = pub_cpt_addparam.pid,
                ' restricted to the element id and the calc item name.
                strSql = "select a.pid,a.id,a.name ,a.value from pub_cpt_addparam" & tableKey & " a, pub_cpt_count" & tableKey & " b where b.pid=? and b.id=a.pid and b.name=? "
            Else
                strSql = "select a.pid,a.id,a.name ,a.value from pub_cpt_addparam a, pub_cpt_count b where b.pid=? and b.id=a.pid and b.name=? "
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(n_pid)
            g_db.SqlParameters.Add(_calcItem)
            g_db.QueryInterfacePara(strSql, ds, "")
            ' With no result table the empty string is returned; an empty table also yields an
            ' empty string, since the loop does not run.
            If ds.Tables.Count = 0 Then
                Return addstr
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim sql_id As Integer
                If tableKey = "_AZ" Then
                    ' The next id is read again for each insert, so consecutive inserts get ids
                    ' that rise by one.
                    sql_id = GetTableNextID("sys_zdy_template_detail_add" & tableKey & "")
                Else
                    sql_id = GetTableNextID("sys_zdy_template_detail_add")
                End If

                If tableKey = "_AZ" Then
                    strSql = "insert into sys_zdy_template_detail_add" & tableKey & " values(?,?,?,?)"
                Else

                    strSql = "insert into sys_zdy_template_detail_add values(?,?,?,?)"
                End If

                addname = ds.Tables(0).Rows(i)("name")

                value = ds.Tables(0).Rows(i)("value")
                If i <> 0 Then
                    addstr = addstr & "," & addname & "(" & value & ")"
                Else
                    addstr = addstr & addname & "(" & value & ")"
                End If
                g_db.SqlParameters.Clear()
                ' Values go in table column order: this row's id, the new id, the parameter name
                ' and its value.
                g_db.SqlParameters.Add(id)
                g_db.SqlParameters.Add(sql_id)
                g_db.SqlParameters.Add(addname)
                g_db.SqlParameters.Add(value)
                g_db.ExecSQLPara(strSql, True, "插入构件实例附加尺寸出错！")
            Next
        End If
        Return addstr
    End Function

    Public Property Addparam As String
        Get
            ' Reads empty whenever CalcItem reads empty. The setter only stores the value and
            ' writes nothing.
            If String.IsNullOrEmpty(CalcItem) Then
                Return ""
            End If
            Return _addparam
        End Get
        Set(ByVal value As String)
            _addparam = value
        End Set
    End Property

    ''' <summary>
    ''' Reads this row's current pid from the database on every access rather than caching it.
    ''' Returns -1 when the row is not found, which matches the -1 that UpdateBillRuleId stores for
    ''' an unlinked row.
    ''' </summary>
    Public ReadOnly Property RuleId As Integer
        Get
            Dim strSql As String
            If tableKey = "_AZ" Then
                strSql = "select pid from sys_zdy_template_detail" & tableKey & " where id = ?"
            Else
                strSql = "select pid from sys_zdy_template_detail where id = ?"
            End If

            Dim ds As DataSet = New DataSet
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.QueryInterfacePara(strSql, ds, "")
            If ds.Tables(0).Rows.Count <> 0 Then
                Return ds.Tables(0).Rows(0)(0)
            End If
            Return -1
        End Get
    End Property

    Public Property RuleName As String
        Get
            Return _ruleName
        End Get
        Set(ByVal value As String)
            _ruleName = value
            UpdateRuleName()
        End Set
    End Property

    ''' <summary>
    ''' For a linked row, the old rule is dropped if only this row uses it. An empty name then
    ''' unlinks the row; otherwise a rule with the same element, name and value is reused, or a new
    ''' one is created. An unlinked row gets a rule only when both element and name are set.
    ''' </summary>
    Private Sub UpdateRuleName()
        Dim currentRuleId As Integer = RuleId
        If currentRuleId <> -1 Then
            Dim lisBillIds As List(Of Integer) = New List(Of Integer)
            GetBillToRule(currentRuleId, lisBillIds)
            '取消构件
            If lisBillIds.Count <= 1 Then
                ' The rule is deleted before the relink below, so the detail row briefly points at
                ' a removed id until UpdateBillRuleId or AddRuleData runs.
                DeleteRuleValue(currentRuleId)
            End If
            If String.IsNullOrEmpty(_ruleName) Then
                UpdateBillRuleId(-1)
            Else
                Dim newRuleId As String = GetRuleId()
                If String.IsNullOrEmpty(newRuleId) Then
                    AddRuleData()
                Else
                    UpdateBillRuleId(CType(newRuleId, Integer))
                End If
            End If
        Else
            If Not String.IsNullOrEmpty(_elementSort) AndAlso Not String.IsNullOrEmpty(_ruleName) Then
                Dim newRuleId As String = GetRuleId()
                If String.IsNullOrEmpty(newRuleId) Then
                    AddRuleData()
                Else
                    UpdateBillRuleId(CType(newRuleId, Integer))
                End If
            End If
        End If
    End Sub

    Private Function GetRuleId() As String
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            ' ruleValue is cast to nvarchar(4000) before the equality test, so only its first 4000
            ' characters take part in the match.
            strSql = "select id from pub_calc_template" & tableKey & "  where pid = ? and name = ? and cast(ruleValue as nvarchar(4000)) = ?"

        Else
            strSql = "select id from pub_calc_template  where pid = ? and name = ? and cast(ruleValue as nvarchar(4000)) = ?"
        End If

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dicElementId(_specialty & ":" & _elementSort))
        g_db.SqlParameters.Add(_ruleName)
        g_db.SqlParameters.Add(_ruleValue)
        ' A failed query and no match both return "", so callers create a new rule in either case.
        If Not g_db.QueryInterfacePara(strSql, ds, "查询计算项目表不成功！") Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        If IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return ""
        End If
        ' Returns the first match's id as a string; callers turn it back into an Integer with
        ' CType.
        Return ds.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Removes only the rule row; detail rows keep whatever pid they had.
    ''' </summary>
    Private Sub DeleteRuleValue(calcRuleId As Integer)
        Dim strSql As String
        If tableKey = "_AZ" Then
            strSql = "delete from pub_calc_template" & tableKey & " where id = ? "
        Else

            strSql = "delete from pub_calc_template where id = ? "
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(calcRuleId)
        g_db.ExecSQLPara(strSql, True, "")
    End Sub

    ''' <summary>
    ''' Creates a rule for the current element with id max(id)+1 and links this row to it. Throws if
    ''' the specialty/element pair is not in dicElementId.
    ''' </summary>
    Private Sub AddRuleData()
        Dim dicElement As Integer = CType(dicElementId(_specialty & ":" & _elementSort), Integer)
        Dim n_pub_add As Integer
        If tableKey = "_AZ" Then
            n_pub_add = GetTableNextID("pub_calc_template" & tableKey & "")
        Else
            n_pub_add = GetTableNextID("pub_calc_template")
        End If

        ' May append "-1" to _ruleName before the insert, so the stored name can differ from the
        ' one assigned. For example, if "Wall" already exists on this element, the rule is
        ' inserted as "Wall-1". The check runs once per call.
        GetNewRuleName(dicElement)
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            strSql = " insert into pub_calc_template" & tableKey & " values(?,?,?,?,?)"

        Else

            strSql = " insert into pub_calc_template values(?,?,?,?,?)"
        End If

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(n_pub_add)
        g_db.SqlParameters.Add(dicElement)
        g_db.SqlParameters.Add(_ruleName)
        g_db.SqlParameters.Add(_ruleValue)
        ' The new id fills both the first and the fifth column of the inserted row.
        g_db.SqlParameters.Add(n_pub_add)
        g_db.ExecSQLPara(strSql, True, "")
        UpdateBillRuleId(n_pub_add)
    End Sub

    '获得当前规则所对应的构件id
    Private Sub GetBillToRule(calcRuleId As Integer, ByRef lisBillId As List(Of Integer))
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            strSql = "select id from sys_zdy_template_detail" & tableKey & " where pid = ?"
        Else
            strSql = "select id from sys_zdy_template_detail where pid = ?"
        End If

        Dim ds As DataSet = New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(calcRuleId)
        g_db.QueryInterfacePara(strSql, ds, "")

        For Each dr As DataRow In ds.Tables(0).Rows
            lisBillId.Add(dr(0))
        Next
    End Sub

    ''' <summary>
    ''' Points this row's pid at the given rule; -1 marks the row as having no rule.
    ''' </summary>
    Private Sub UpdateBillRuleId(calcRuleId As Integer)
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            strSql = "update sys_zdy_template_detail" & tableKey & " set pid=? where id=" & _id & ""

        Else

            strSql = "update sys_zdy_template_detail set pid=? where id=" & _id & ""
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(calcRuleId)
        g_db.ExecSQLPara(strSql, True, "")
    End Sub

    Private Sub GetNewRuleName(pid As Integer)
        Dim strSql As String = ""
        If tableKey = "_AZ" Then
            strSql = "select count(*) from pub_calc_template" & tableKey & " where pid = ? and name = ?"
        Else
            strSql = "select count(*) from pub_calc_template where pid = ? and name = ?"

        End If

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(_ruleName)
        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(strSql, ds, "")
        ' A nonzero count means the element already has a rule with this name.
        If ds.Tables(0).Rows(0)(0) <> 0 Then
            _ruleName = _ruleName & "-1"
        End If
    End Sub

    Public Property RuleValue As String
        Get
            ' Reads empty unless both ElementSort and RuleName are set; the setter likewise
            ' ignores assignments until both exist.
            If String.IsNullOrEmpty(ElementSort) OrElse String.IsNullOrEmpty(RuleName) Then
                Return ""
            End If
            Return _ruleValue
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(ElementSort) OrElse String.IsNullOrEmpty(RuleName) Then
                Return
            End If
            _ruleValue = value
            UpdateRuleValue()
        End Set
    End Property

    ''' <summary>
    ''' Drops the current rule if no other row uses it, then reuses a rule with the same element,
    ''' name and new value, or creates one. Sharing rows therefore keep the old rule while this row
    ''' moves.
    ''' </summary>
    Private Sub UpdateRuleValue()
        Dim currentRuleId As Integer = RuleId
        Dim lisBillIds As List(Of Integer) = New List(Of Integer)
        GetBillToRule(currentRuleId, lisBillIds)
        If lisBillIds.Count <= 1 Then
            DeleteRuleValue(currentRuleId)
        End If
        Dim newRuleId As String
        newRuleId = GetRuleId()
        If String.IsNullOrEmpty(newRuleId) Then
            AddRuleData()
        Else
            UpdateBillRuleId(CType(newRuleId, Integer))
        End If

    End Sub

    Public Property fbName As String
        Get
            Return _fbName
        End Get
        Set(ByVal value As String)
            ' An empty name shows a message and keeps the previous name, with no database write.
            If String.IsNullOrEmpty(value) Then
                MessageBox.Show("分部名称不能为空")
                Return
            End If
            _fbName = value
            UpdateDbFenbu()
        End Set
    End Property

    ''' <summary>
    ''' Finds the division (pub_fb) by name, creating it when absent, then points every pub_qdk row
    ''' with this qd_no at it. Returns the division id, or -1 without updating anything if the
    ''' lookup query fails.
    ''' </summary>
    Private Function UpdateDbFenbu() As Integer
        Dim fbid As Integer = -1
        Dim strSql As String = "select id from pub_fb" & tableKey & " where name =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(_fbName)
        Dim ds As DataSet = Nothing
        If Not g_db.QueryInterfacePara(strSql, ds, "查询分部信息出错！") Then
            Return fbid

        End If
        If Not ds Is Nothing AndAlso Not ds.Tables(0) Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            fbid = ds.Tables(0).Rows(0)("id")
        Else
            ' A new division gets a negative id below the existing ones when IsJz is set;
            ' otherwise it gets max(id)+1, raised to at least 1 so a failed id query (0) still
            ' gives a usable id.
            If IsJz Then
                fbid = GetMinTableNextID("pub_fb" & tableKey & "")
            Else
                fbid = GetTableNextID("pub_fb" & tableKey & "")
                If fbid < 1 Then fbid = 1
            End If

            strSql = "insert into pub_fb" & tableKey & " (id,name,orderid) values(?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(fbid)
            g_db.SqlParameters.Add(fbName)
            ' The new division's order is set equal to its id.
            g_db.SqlParameters.Add(fbid)
            g_db.ExecSQLPara(strSql, True, "新增分部信息出错！")
        End If

        strSql = "update pub_qdk" & tableKey & " set pid = ? where qd_no = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbid)
        g_db.SqlParameters.Add(_qd_no)
        g_db.ExecSQLPara(strSql, True, "更新清单分部信息出错！")
        Return fbid
    End Function

    Public Property BillSort As String
        Get
            Return _billSort
        End Get
        Set(ByVal value As String)
            _billSort = value
            UpdateBillSort()
        End Set
    End Property

    Private Sub UpdateBillSort()
        Dim sort As Integer
        ' Finds the code whose text matches; unknown text leaves sort at 0, and 0 is written. For
        ' example, with {1:"X"} the text "X" writes 1.
        If _dicQdFx.ContainsValue(_billSort) Then
            sort = _dicQdFx.FirstOrDefault(Function(kv) kv.Value.Equals(_billSort)).Key
        End If
        Dim strSql As String = "update pub_qdk" & tableKey & " set is_cs =? where qd_no = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(sort)
        g_db.SqlParameters.Add(_qd_no)
        g_db.ExecSQLPara(strSql, True, "更新清单库出错！")
    End Sub

    ''' <summary>
    ''' Copies the fields directly, so no setter cascade or database write runs. _id and _character
    ''' are not copied; the copy keeps _id -1 and an empty character.
    ''' </summary>
    Public Function Copy() As BillRuleSetData
        Dim newBillRuleSetData As BillRuleSetData = New BillRuleSetData
        newBillRuleSetData._qd_no = _qd_no
        newBillRuleSetData._qd_name = _qd_name
        newBillRuleSetData._unit = _unit
        newBillRuleSetData._specialty = _specialty
        newBillRuleSetData._elementSort = _elementSort
        newBillRuleSetData._calcItem = _calcItem
        newBillRuleSetData._addparam = _addparam
        newBillRuleSetData._ruleName = _ruleName
        newBillRuleSetData._ruleValue = _ruleValue
        newBillRuleSetData._fbName = _fbName
        newBillRuleSetData._billSort = _billSort
        Return newBillRuleSetData
    End Function

    ''' <summary>
    ''' Returns max(id)+1, e.g. a max of 41 gives 42. An empty table or a NULL max gives 1; a failed
    ''' query gives 0.
    ''' </summary>
    Private Function GetTableNextID(ByVal tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim strGetMaxID As String = "select max(id) from " & tableName
        Dim new_id As Integer
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strGetMaxID, ds, "获取下一个id出错") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return 1
        End If
        Dim m_value = ds.Tables(0).Rows(0)(0)
        If Convert.IsDBNull(m_value) Then
            ds.Dispose()
            ds = Nothing
            Return 1
        End If
        new_id = CInt(m_value) + 1
        ds.Dispose()
        ds = Nothing
        Return new_id
    End Function

    ''' <summary>
    ''' Returns the lowest negative id minus one, e.g. a minimum of -3 gives -4. With no negative
    ''' ids, or on query failure, it returns -1.
    ''' </summary>
    Private Function GetMinTableNextID(ByVal tableName As String) As Integer
        Dim ds As DataSet = Nothing
        Dim strGetMaxID As String = "select min(id) from " & tableName & " where id<0"
        Dim new_id As Integer
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strGetMaxID, ds, "获取下一个id出错") Then
            Return -1
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return -1
        End If
        Dim m_value = ds.Tables(0).Rows(0)(0)
        If Convert.IsDBNull(m_value) Then
            ds.Dispose()
            ds = Nothing
            Return -1
        End If
        new_id = CInt(m_value) - 1
        ' Keeps the result negative.
        If new_id > 0 Then
            new_id = -1
        End If
        ds.Dispose()
        ds = Nothing
        Return new_id
    End Function

End Class
