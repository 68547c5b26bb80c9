' Loads rule rows, computed quantity results and default QDDE rows from the global g_db
' connection, and reshapes each set into nested dictionaries keyed first by an integer group id
' and then by a countitem string. Every query clears g_db.SqlParameters and then runs through
' QueryInterfacePara. A failed query makes the public loaders return Nothing and makes the private
' fillers return early. GetCalculationResult fills one shared dictionary, first from the TJ query
' rows and then from rebar rows, depending on the ResultMode flags. The rebar codes are resolved
' through code-to-id and code-to-name lookups that a separate query builds first.
Imports System.Text.RegularExpressions
Imports SqlDbOperating
Imports ReportCommonLib

''' <summary>
''' Holds no fields of its own; each method works only through g_db and returns newly built
''' collections, so the methods can be called in any order.
''' </summary>
Public Class AutoQDDEDataPreparation
    '======查询工程量设置
    Public Function GetMatchRule() As Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
        ' Builds a two-level map with parent_id as the outer key and id as the inner key, so all
        ' children of one parent are looked up together; rows (id 5, parent 1) and (id 6, parent
        ' 1) end up as ruleMatch(1) holding keys 5 and 6.
        Dim sql As String = GetRuleSql()
        Dim dataSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' A failed query returns Nothing rather than an empty map, so callers can tell a failed
        ' query apart from a query that returned no rules.
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return Nothing
        Dim ruleMatch As New Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
        Dim dic As Dictionary(Of Integer, RuleData) = Nothing
        Dim rule As RuleData = Nothing
        For Each row As DataRow In dataSet.Tables(0).Rows
            rule = New RuleData()
            ' id and parent_id are read without a DBNull check, so the query must supply both;
            ' name and ruleValue keep their RuleData defaults when the cell is null.
            rule.id = row("id")
            rule.pid = row("parent_id")
            If Not IsDBNull(row("name")) Then rule.name = row("name")
            If Not IsDBNull(row("rule_value")) Then rule.ruleValue = row("rule_value")
            If ruleMatch.ContainsKey(rule.pid) Then
                dic = ruleMatch(rule.pid)
            Else
                dic = New Dictionary(Of Integer, RuleData)()
                ruleMatch.Add(rule.pid, dic)
            End If
            ' When the same id appears twice under one parent, the first row is kept and later
            ' ones are dropped without notice.
            If Not dic.ContainsKey(rule.id) Then
                dic.Add(rule.id, rule)
            End If
        Next
        dataSet.Dispose()
        dataSet = Nothing
        Return ruleMatch
    End Function

    ''' <summary>
    ''' The outer key is the cptclassno group id, the inner key is the countitem string, and each
    ''' list holds the result rows for that pair. Mode is tested bit by bit, so a value with both TJ
    ''' and GJ set runs both fillers into the same dictionary, TJ first. Lists under a shared key
    ''' then hold TJ rows followed by rebar rows. With neither bit set, an empty dictionary is
    ''' returned.
    ''' </summary>
    Public Function GetCalculationResult(isQDRule As Boolean, Mode As ResultMode) As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))
        Dim dicCalculationResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))()
        If Mode And ResultMode.TJ Then
            GetTJCalculationResult(isQDRule, dicCalculationResult)
        End If
        If Mode And ResultMode.GJ Then
            GetRebarCalculationResult(isQDRule, dicCalculationResult)
        End If
        Return dicCalculationResult
    End Function


    Private Sub GetTJCalculationResult(isQDRule As Boolean, ByRef dicCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))))
        Dim sql As String = ""
        ' isQDRule True selects GetDGJZXdgjfb and False selects GetQDJZXdgjfb; the second pass
        ' below makes the same choice again.
        If isQDRule Then
            sql = GetDGJZXdgjfb()
        Else
            sql = GetQDJZXdgjfb()
        End If
        Dim dataSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' On failure the shared dictionary is left as it was, and GetCalculationResult gets no
        ' signal of the error.
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return
        Dim dicItem As Dictionary(Of String, List(Of DataResluts)) = Nothing
        Dim itemList As List(Of DataResluts) = Nothing
        Dim itemData As New DataResluts
        For Each row As DataRow In dataSet.Tables(0).Rows
            itemData = New DataResluts
            Dim sort As Integer = 0
            If Not IsDBNull(row("qd_dw")) Then itemData.dw = row("qd_dw")
            ' sort stays 0 when cptclassno is DBNull, so null and zero group ids are both skipped
            ' by the next line.
            If Not IsDBNull(row("cptclassno")) Then sort = row("cptclassno")
            If sort = 0 Then Continue For
            If Not IsDBNull(row("qy")) Then itemData.floorfrom = row("qy")
            If Not IsDBNull(row("ch")) Then itemData.floorto = row("ch")
            If Not IsDBNull(row("papername")) Then itemData.papername = row("papername")
            If Not IsDBNull(row("cptclass")) Then itemData.cptclass = row("cptclass")
            ' fno is always 0 for these rows, and fid mirrors gj_id; fid keeps its default when
            ' gj_id is DBNull.
            itemData.fno = 0
            If Not IsDBNull(row("gj_id")) Then
                itemData.Gj_id = row("gj_id")
                itemData.fid = row("gj_id")
            End If

            If Not IsDBNull(row("name")) Then itemData.Gj_name = row("name")
            If Not IsDBNull(row("position")) Then itemData.position = row("position")
            If Not IsDBNull(row("formula")) Then itemData.formula = row("formula")
            ' result is copied only when the cell is numeric, so a text value leaves result at its
            ' default instead of failing the implicit conversion.
            If Not IsDBNull(row("result")) AndAlso IsNumeric(row("result")) Then itemData.result = row("result")
            If Not IsDBNull(row("pfid")) Then itemData.pfid = row("pfid")
            If Not IsDBNull(row("ps_orderid")) Then itemData.ps_orderid = CInt(row("ps_orderid"))
            If Not IsDBNull(row("remark")) Then itemData.remark = row("remark")
            If Not IsDBNull(row("tqd")) Then itemData.TQD = row("tqd")
            If Not IsDBNull(row("countitem")) Then itemData.countitem = row("countitem")
            If Not IsDBNull(row("caption")) Then itemData.caption = row("caption")
            If Not IsDBNull(row("addstr")) Then itemData.addstr = row("addstr")
            If Not IsDBNull(row("gj_guid")) Then itemData.gj_guid = row("gj_guid")

            If Not IsDBNull(row("individualName")) Then itemData.individualName = row("individualName")
            If Not IsDBNull(row("projectName")) Then itemData.projectName = row("projectName")

            ' Finds or creates the inner dictionary for this group, then the list for this
            ' countitem, and appends; item order inside a list follows the query's row order.
            If dicCalculationResult.ContainsKey(sort) Then
                dicItem = dicCalculationResult(sort)
            Else
                dicItem = New Dictionary(Of String, List(Of DataResluts))()
                dicCalculationResult.Add(sort, dicItem)
            End If
            If dicItem.ContainsKey(itemData.countitem) Then
                itemList = dicItem(itemData.countitem)
            Else
                itemList = New List(Of DataResluts)()
                dicItem.Add(itemData.countitem, itemList)
            End If
            itemList.Add(itemData)
        Next
        ' In the second pass the query chosen the same way is run again, and every kept row is
        ' added a second time under the fixed countitem key "d", without qd_dw and without reading
        ' the row's own countitem. Each group thus gets its per-countitem lists plus one "d" list.
        If isQDRule Then
            sql = GetDGJZXdgjfb()
        Else
            sql = GetQDJZXdgjfb()
        End If
        dataSet = Nothing
        g_db.SqlParameters.Clear()
        ' If this query fails, the rows added by the first pass stay in the dictionary.
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return

        For Each row As DataRow In dataSet.Tables(0).Rows
            itemData = New DataResluts
            itemData.countitem = "d"
            Dim sort As Integer = 0
            If Not IsDBNull(row("cptclassno")) Then sort = row("cptclassno")
            If sort = 0 Then Continue For
            If Not IsDBNull(row("qy")) Then itemData.floorfrom = row("qy")
            If Not IsDBNull(row("ch")) Then itemData.floorto = row("ch")
            If Not IsDBNull(row("papername")) Then itemData.papername = row("papername")
            If Not IsDBNull(row("cptclass")) Then itemData.cptclass = row("cptclass")
            itemData.fno = 0
            If Not IsDBNull(row("gj_id")) Then
                itemData.Gj_id = row("gj_id")
                itemData.fid = row("gj_id")
            End If

            If Not IsDBNull(row("name")) Then itemData.Gj_name = row("name")
            If Not IsDBNull(row("position")) Then itemData.position = row("position")
            If Not IsDBNull(row("formula")) Then itemData.formula = row("formula")
            If Not IsDBNull(row("result")) AndAlso IsNumeric(row("result")) Then itemData.result = row("result")
            If Not IsDBNull(row("pfid")) Then itemData.pfid = row("pfid")
            If Not IsDBNull(row("ps_orderid")) Then itemData.ps_orderid = CInt(row("ps_orderid"))
            If Not IsDBNull(row("remark")) Then itemData.remark = row("remark")
            If Not IsDBNull(row("tqd")) Then itemData.TQD = row("tqd")
            If Not IsDBNull(row("caption")) Then itemData.caption = row("caption")
            If Not IsDBNull(row("addstr")) Then itemData.addstr = row("addstr")
            If Not IsDBNull(row("gj_guid")) Then itemData.gj_guid = row("gj_guid")

            If Not IsDBNull(row("individualName")) Then itemData.individualName = row("individualName")
            If Not IsDBNull(row("projectName")) Then itemData.projectName = row("projectName")
            If dicCalculationResult.ContainsKey(sort) Then
                dicItem = dicCalculationResult(sort)
            Else
                dicItem = New Dictionary(Of String, List(Of DataResluts))()
                dicCalculationResult.Add(sort, dicItem)
            End If
            If dicItem.ContainsKey(itemData.countitem) Then
                itemList = dicItem(itemData.countitem)
            Else
                itemList = New List(Of DataResluts)()
                dicItem.Add(itemData.countitem, itemList)
            End If
            itemList.Add(itemData)
        Next

    End Sub

    ''' <summary>
    ''' Each rebar row carries a zdy_option string of codes; each code maps to a group id and a list
    ''' of item names, and one DataResluts is produced for every pair of code and item name.
    ''' </summary>
    Private Sub GetRebarCalculationResult(isQDRule As Boolean, ByRef dicCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))))
        Dim sql As String = ""
        Dim dataSet As DataSet = Nothing
        Dim dicQCode As New Dictionary(Of String, Integer)
        sql = GetTjsetStrNameSql()
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return
        Dim dicQdCode As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))()
        Dim ltQdCode As List(Of String) = Nothing
        ' The first query links a code to a group id and an item name, with code, id and name read
        ' without null checks. dicQCode keeps the first id seen for a code, while dicQdCode
        ' collects every name, duplicates included. For example, rows (A,7,x) and (A,9,y) give
        ' dicQCode(A)=7 and dicQdCode(A)=[x,y].
        For Each row As DataRow In dataSet.Tables(0).Rows
            Dim zdy_option As String = row("code") '代码
            Dim cptclassno As Integer = row("id")
            If Not dicQCode.ContainsKey(zdy_option) Then dicQCode.Add(zdy_option, cptclassno)
            Dim tjset As String = row("name") '构件名
            If dicQdCode.ContainsKey(zdy_option) Then
                ltQdCode = dicQdCode(zdy_option)
            Else
                ltQdCode = New List(Of String)()
                dicQdCode.Add(zdy_option, ltQdCode)
            End If
            ltQdCode.Add(tjset)
        Next
        sql = GetRebarResultsSQL()
        dataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return
        Dim dicItem As Dictionary(Of String, List(Of DataResluts)) = Nothing
        Dim itemList As List(Of DataResluts) = Nothing
        Dim itemData As New DataResluts
        For Each row As DataRow In dataSet.Tables(0).Rows
            Dim zdy_option As String = ""
            If Not IsDBNull(row("zdy_option")) Then zdy_option = row("zdy_option")
            If String.IsNullOrWhiteSpace(zdy_option) Then Continue For
            ' zdy_option may list several codes separated by '∑'; "c1∑∑c2" splits into c1, an
            ' empty piece and c2, and the empty piece is skipped below.
            Dim arrayCode() As String = zdy_option.Split("∑"c)
            If arrayCode Is Nothing OrElse arrayCode.Length = 0 Then Continue For
            For Each code As String In arrayCode
                If String.IsNullOrWhiteSpace(code) Then Continue For
                Dim cptclassno As Integer = 0
                If dicQCode.ContainsKey(code) Then
                    cptclassno = dicQCode(code)
                End If
                ' A code missing from the first query, or mapped to id 0, produces no items.
                If cptclassno = 0 Then Continue For
                Dim floorfrom As String = ""
                ' Floor values pass through GetValue and are stored back as text, so a qy of "3F"
                ' becomes "3".
                If Not IsDBNull(row("qy")) Then floorfrom = GetValue(row("qy"))
                Dim floorto As String = ""
                If Not IsDBNull(row("ch")) Then floorto = GetValue(row("ch"))
                Dim gj_id As Integer = -1
                If Not IsDBNull(row("gj_id")) Then gj_id = row("gj_id")
                Dim gj_name As String = ""
                If Not IsDBNull(row("gj_name")) Then gj_name = row("gj_name")
                Dim position As String = ""
                If Not IsDBNull(row("position")) Then position = row("position")
                Dim formula As String = ""
                If Not IsDBNull(row("formula")) Then formula = row("formula")
                Dim pfid As Integer = -1
                ' pfid is filled from gj_id too, and ps_orderid comes from the row's id; -1 marks
                ' a DBNull source.
                If Not IsDBNull(row("gj_id")) Then pfid = row("gj_id")
                Dim ps_orderid As Long = -1
                If Not IsDBNull(row("id")) Then ps_orderid = row("id")
                Dim remark As String = ""
                If Not IsDBNull(row("remark")) Then remark = row("remark")

                '需要处理的code
                Dim needDoCode As String = ""
                needDoCode = code
                If String.IsNullOrWhiteSpace(needDoCode) Then Continue For
                If dicQdCode.ContainsKey(needDoCode) = False Then Continue For
                Dim ltGJ As List(Of String) = dicQdCode(needDoCode)
                If ltGJ Is Nothing OrElse ltGJ.Count = 0 Then Continue For

                Dim isGJZJ As String = ""
                ' isGJZJ repeats the component name and is used only to choose the multiplier for
                ' the lap codes below.
                If Not IsDBNull(row("gj_name")) Then isGJZJ = row("gj_name")
                ' Every item made from this row shares the same copied fields and differs only in
                ' countitem and result.
                For Each gj As String In ltGJ
                    itemData = New DataResluts()
                    itemData.papername = ""
                    itemData.fno = 0
                    itemData.TQD = ""
                    itemData.caption = ""

                    itemData.floorfrom = floorfrom
                    itemData.floorto = floorto

                    itemData.cptclass = code
                    itemData.Gj_id = gj_id
                    itemData.fid = gj_id

                    itemData.Gj_name = gj_name
                    itemData.position = position
                    itemData.formula = formula

                    itemData.pfid = pfid
                    itemData.ps_orderid = ps_orderid
                    itemData.remark = remark
                    ' A blank name leaves countitem at its DataResluts default, and that value is
                    ' then used as the grouping key below.
                    If Not String.IsNullOrWhiteSpace(gj) Then
                        itemData.countitem = gj
                    End If

                    '处理工程量
                    Dim count As Double = 0
                    ' For the two lap codes, only the "修正工程量" item gets a value. It is taken as is
                    ' when gj_name contains "搭接", doubled when gj_name contains "锚固" (450 gives
                    ' 900), and taken as is otherwise. A blank gj_name or a non-numeric value
                    ' leaves result unset.
                    If needDoCode = "@钢筋搭接~count" OrElse needDoCode = "@钢筋搭接长度~count" Then
                        If gj = "修正工程量" Then
                            If Not String.IsNullOrWhiteSpace(isGJZJ) AndAlso Not IsDBNull(row("value")) AndAlso IsNumeric(row("value")) Then
                                If isGJZJ.Contains("搭接") Then
                                    itemData.result = row("value")
                                ElseIf isGJZJ.Contains("锚固") Then
                                    itemData.result = CDbl(row("value")) * 2
                                Else
                                    itemData.result = row("value")
                                End If
                            End If
                        End If
                    ElseIf needDoCode = "@" OrElse needDoCode = "@base~count" Then
                        If gj = "修正工程量" Then
                            If Not IsDBNull(row("value")) AndAlso IsNumeric(row("value")) Then
                                itemData.result = row("value")
                            End If
                        End If
                    End If
                    ' These two names are computed under every code. "单根长度" is value1 × value /
                    ' 1000, so 4 and 2500 give 10. "重量" is lzsurface × value, so 0.888 and 12 give
                    ' 10.656. If either operand is missing or non-numeric, result keeps its
                    ' default.
                    If gj = "单根长度" Then
                        If Not IsDBNull(row("value1")) AndAlso IsNumeric(row("value1")) AndAlso
                            Not IsDBNull(row("value")) AndAlso IsNumeric(row("value")) Then
                            itemData.result = CDbl(row("value1")) * CDbl(row("value")) / 1000
                        End If
                    ElseIf gj = "重量" Then
                        If Not IsDBNull(row("lzsurface")) AndAlso IsNumeric(row("lzsurface")) AndAlso
                            Not IsDBNull(row("value")) AndAlso IsNumeric(row("value")) Then
                            itemData.result = CDbl(row("lzsurface")) * CDbl(row("value"))
                        End If
                    End If


                    ' Groups by the code's id from the first query, then by item name; lists the
                    ' TJ pass already created under the same keys are appended to.
                    If dicCalculationResult.ContainsKey(cptclassno) Then
                        dicItem = dicCalculationResult(cptclassno)
                    Else
                        dicItem = New Dictionary(Of String, List(Of DataResluts))()
                        dicCalculationResult.Add(cptclassno, dicItem)
                    End If
                    If dicItem.ContainsKey(itemData.countitem) Then
                        itemList = dicItem(itemData.countitem)
                    Else
                        itemList = New List(Of DataResluts)()
                        dicItem.Add(itemData.countitem, itemList)
                    End If
                    itemList.Add(itemData)
                Next
            Next


        Next
    End Sub

    ''' <summary>
    ''' 提取数值
    ''' </summary>
    ''' <param name="str">字符串</param>
    ''' <returns></returns>
    Private Function GetValue(str As String) As Double
        ' Numeric text converts directly; otherwise the first run of digits is taken, so "3F"
        ' gives 3 and "B-2" gives 2, losing the sign. Text with no digit returns 0, the Double
        ' default.
        Dim resValue As Double
        If IsNumeric(str) Then
            resValue = CDbl(str)
        Else
            Dim match As Match = Regex.Match(str, "[0-9]\d*")
            If match.Success = True Then
                ' match.Value is a digit-only string and converts implicitly to Double.
                resValue = match.Value
            End If
        End If

        Return resValue
    End Function


    ''' <summary>
    ''' Groups default QDDE rows by parent_id, stored as ruleId, and then by countitem. Nothing is
    ''' de-duplicated, so a repeated row appears twice in its list.
    ''' </summary>
    Public Function GetDefaultQDDE() As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
        Dim sql As String = ""
        sql = GetAllQDDESQL()
        Dim dataSet As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' Returns Nothing when the query fails, while a successful query with no usable rows
        ' returns an empty dictionary.
        If Not g_db.QueryInterfacePara(sql, dataSet) Then Return Nothing
        Dim ltDe As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))()
        Dim dicItem As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        Dim qddeList As List(Of AutoQDDEData) = Nothing
        Dim qdde As AutoQDDEData = Nothing
        For Each row As DataRow In dataSet.Tables(0).Rows
            qdde = New AutoQDDEData()
            Dim ruleId As Integer = 0
            If Not IsDBNull(row("parent_id")) Then ruleId = row("parent_id")
            ' Rows whose parent_id is DBNull or 0 leave ruleId at 0 and are skipped.
            If ruleId = 0 Then Continue For
            qdde.ruleId = ruleId
            If Not IsDBNull(row("id")) Then qdde.id = row("id")
            ' The item's own parent_id is read from the parent_id_zj column, while the parent_id
            ' column is kept separately as ruleId; the pro column is stored in prop.
            If Not IsDBNull(row("parent_id_zj")) Then qdde.parent_id = row("parent_id_zj")
            If Not IsDBNull(row("qd_no")) Then qdde.qd_no = row("qd_no")
            If Not IsDBNull(row("qd_name")) Then qdde.qd_name = row("qd_name")
            If Not IsDBNull(row("qd_dw")) Then qdde.qd_dw = row("qd_dw")
            If Not IsDBNull(row("countitem")) Then qdde.countitem = row("countitem")
            If Not IsDBNull(row("pro")) Then qdde.prop = row("pro")
            If Not IsDBNull(row("addstr")) Then qdde.addstr = row("addstr")
            If Not IsDBNull(row("calcrule")) Then qdde.calcrule = row("calcrule")
            If Not IsDBNull(row("express")) Then qdde.express = row("express")
            If ltDe.ContainsKey(ruleId) Then
                dicItem = ltDe(ruleId)
            Else
                dicItem = New Dictionary(Of String, List(Of AutoQDDEData))()
                ltDe.Add(ruleId, dicItem)
            End If
            If dicItem.ContainsKey(qdde.countitem) Then
                qddeList = dicItem(qdde.countitem)
            Else
                qddeList = New List(Of AutoQDDEData)()
                dicItem.Add(qdde.countitem, qddeList)
            End If
            qddeList.Add(qdde)
        Next
        Return ltDe
    End Function

End Class
