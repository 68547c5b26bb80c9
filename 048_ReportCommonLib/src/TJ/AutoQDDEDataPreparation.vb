' Reads rule templates, calculation results and default template rows from the database through
' the shared g_db helper and arranges each set into nested dictionaries for lookup.
' GetCalculationResult is the combining entry point: it creates one dictionary and passes it to
' the TJ loader, the rebar loader or both, as chosen by the ResultMode flags. Both loaders key
' entries by class id and then by count item name, so their rows merge into the same lists.
' GetMatchRule and GetDefaultQDDE stand alone. Every method runs a fresh query on each call and
' keeps no state between calls.
Imports SqlDbOperating.SqlPublicModule

Namespace TJ

    ''' <summary>
    ''' Has no fields, so one instance can serve any number of calls. Each method reflects the
    ''' database as it is at call time.
    ''' </summary>
    Public Class AutoQDDEDataPreparation
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Returns template rows grouped first by pid and then by id. For example, rows (id 5, pid
        ''' 1) and (id 7, pid 1) end up as result(1)(5) and result(1)(7).
        ''' </summary>
        Public Function GetMatchRule() As Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
            Dim sql As String = "select * from pub_calc_template"

            Dim ds As DataSet = Nothing
            ' Clears any parameters left on the shared g_db so that none are attached to this
            ' statement, which takes no parameters.
            g_db.SqlParameters.Clear()
            ' On query failure this returns Nothing rather than an empty dictionary, so callers
            ' must test for Nothing before indexing.
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return Nothing
            End If
            Dim dic_pid_id_ruleData As New Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
            Dim dic_id_ruleData As Dictionary(Of Integer, RuleData) = Nothing
            Dim ruleData As RuleData = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                ruleData = New RuleData
                ' id and pid are assigned without a DBNull check, unlike name and ruleValue, so a
                ' row must carry both values for the conversion to Integer to succeed.
                ruleData.id = dr.Item("id")
                ruleData.pid = dr.Item("pid")
                If Not IsDBNull(dr.Item("name")) Then
                    ruleData.name = dr.Item("name")
                End If
                If Not IsDBNull(dr.Item("ruleValue")) Then
                    ruleData.ruleValue = dr.Item("ruleValue")
                End If
                ' Creates the inner dictionary the first time a pid appears and reuses it for
                ' later rows with the same pid.
                If dic_pid_id_ruleData.ContainsKey(ruleData.pid) Then
                    dic_id_ruleData = dic_pid_id_ruleData.Item(ruleData.pid)
                Else
                    dic_id_ruleData = New Dictionary(Of Integer, RuleData)
                    dic_pid_id_ruleData.Add(ruleData.pid, dic_id_ruleData)
                End If
                ' When id repeats within one pid, the first row read is kept and later rows with
                ' that id are dropped.
                If Not dic_id_ruleData.ContainsKey(ruleData.id) Then
                    dic_id_ruleData.Add(ruleData.id, ruleData)
                End If
            Next
            ' The DataSet is no longer needed once every row has been copied into RuleData
            ' objects.
            ds.Dispose()
            ds = Nothing
            Return dic_pid_id_ruleData
        End Function '获取清单定额匹配规则
        ''' <summary>
        ''' 获取计算书分类结果
        ''' </summary>
        ''' <param name="isQDRule">True表示规则是清单，否则是定额规则</param>
        ''' <returns></returns>
        Public Function GetCalculationResult(ByVal isQDRule As Boolean, ByVal Mode As ResultMode) As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))

            ' One dictionary is shared by both loaders, which add to it in place. Its outer key is
            ' the class id and its inner key is the count item name.
            Dim dicCalculationResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))
            ' Mode is tested as a bit set. A Mode of ResultMode.TJ Or ResultMode.Rebar runs both
            ' loaders, TJ first, so a list under the same class id and count item holds TJ entries
            ' followed by rebar entries.
            If (Mode And ResultMode.TJ) = ResultMode.TJ Then '加载土建计算项
                GetTJCalculationResult(isQDRule, dicCalculationResult)
            End If
            If (Mode And ResultMode.Rebar) = ResultMode.Rebar Then '加载钢筋计算项
                ' Runs independently of the TJ step. If the TJ queries fail, rebar rows are still
                ' added to the same dictionary.
                GetRebarCalculationResult(isQDRule, dicCalculationResult)
            End If

            Return dicCalculationResult
        End Function
        ''' <summary>
        ''' Works in two passes over ins_compute_enterprise_result joined to pub_cpt_class on
        ''' cptclass = typename. The first pass takes rows with pid &gt; 0 and groups them under
        ''' their own countitem. The second pass takes rows with pid = 0 and groups them all under
        ''' "revit属性项". Rows without a matching class produce nothing.
        ''' </summary>
        Private Sub GetTJCalculationResult(ByVal isQDRule As Boolean, ByRef dicCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))))
            Dim sql As String = ""
            ' isQDRule selects rows whose property is '清单' (True) or '定额' (False). The same filter
            ' is applied again in the second pass.
            If isQDRule Then
                sql = "select a.*,b.id as classid from ins_compute_enterprise_result as a,pub_cpt_class as b
 where a.cptclass=b.typename and a.pid>0 and a.property='清单'"
            Else
                sql = "select a.*,b.id as classid from ins_compute_enterprise_result as a,pub_cpt_class as b
 where a.cptclass=b.typename and a.pid>0 and a.property='定额'"
            End If
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return
            End If
            Dim dic_fl_group As Dictionary(Of String, List(Of DataResluts)) = Nothing
            Dim lst_entity As List(Of DataResluts) = Nothing
            Dim entity As New DataResluts
            For Each dr As DataRow In ds.Tables(0).Rows
                entity = New DataResluts
                ' FlId stays 0 when classid is DBNull. The check below treats that the same as a
                ' missing class and skips the row.
                Dim FlId As Integer = 0
                If Not IsDBNull(dr.Item("qd_dw")) Then
                    entity.dw = dr.Item("qd_dw")
                End If
                If Not IsDBNull(dr.Item("classid")) Then
                    FlId = dr.Item("classid")
                End If
                ' The join already needs a class row, so this only drops rows whose class id is
                ' null or literally 0.
                If FlId = 0 Then
                    Continue For
                End If
                If Not IsDBNull(dr.Item("floorfrom")) Then
                    entity.floorfrom = dr.Item("floorfrom")
                End If
                If Not IsDBNull(dr.Item("floorto")) Then
                    entity.floorto = dr.Item("floorto")
                End If
                If Not IsDBNull(dr.Item("papername")) Then
                    entity.papername = dr.Item("papername")
                End If
                If Not IsDBNull(dr.Item("cptclass")) Then
                    entity.cptclass = dr.Item("cptclass")
                End If
                ' fno is always 0 for these entries, and the row's fid fills both Gj_id and fid.
                entity.fno = 0
                If Not IsDBNull(dr.Item("fid")) Then
                    entity.Gj_id = dr.Item("fid")
                    entity.fid = dr.Item("fid")
                End If
                If Not IsDBNull(dr.Item("name")) Then
                    entity.Gj_name = dr.Item("name")
                End If
                If Not IsDBNull(dr.Item("position")) Then
                    entity.position = dr.Item("position")
                End If
                If Not IsDBNull(dr.Item("formula")) Then
                    entity.formula = dr.Item("formula")
                End If
                ' A non-numeric result, such as text, is silently ignored, and entity.result keeps
                ' the default set by DataResluts.
                If Not IsDBNull(dr.Item("result")) Then
                    If IsNumeric(dr.Item("result")) Then
                        entity.result = dr.Item("result")
                    End If
                End If
                If Not IsDBNull(dr.Item("pfid")) Then
                    entity.pfid = dr.Item("pfid")
                End If
                If Not IsDBNull(dr.Item("orderid")) Then
                    entity.ps_orderid = dr.Item("orderid")
                End If
                If Not IsDBNull(dr.Item("characteristics")) Then
                    entity.remark = dr.Item("characteristics")
                End If
                If Not IsDBNull(dr.Item("TQD")) Then
                    entity.TQD = dr.Item("TQD")
                End If
                If Not IsDBNull(dr.Item("countitem")) Then
                    entity.countitem = dr.Item("countitem")
                End If
                If Not IsDBNull(dr.Item("caption")) Then
                    entity.caption = dr.Item("caption")
                End If
                If Not IsDBNull(dr.Item("addstr")) Then
                    entity.addstr = dr.Item("addstr")
                End If
                If Not IsDBNull(dr.Item("guid")) Then
                    entity.gj_guid = dr.Item("guid")
                End If
                If Not IsDBNull(dr.Item("individualName")) Then
                    entity.individualName = dr.Item("individualName")
                End If

                If Not IsDBNull(dr.Item("projectName")) Then
                    entity.projectName = dr.Item("projectName")
                End If

                ' This finds or creates the inner dictionary for the class id, then below finds or
                ' creates the list for countitem. Entries already added by an earlier loader are
                ' appended to, not replaced.
                If dicCalculationResult.ContainsKey(FlId) Then
                    dic_fl_group = dicCalculationResult.Item(FlId)
                Else
                    dic_fl_group = New Dictionary(Of String, List(Of DataResluts))
                    dicCalculationResult.Add(FlId, dic_fl_group)
                End If
                If dic_fl_group.ContainsKey(entity.countitem) Then
                    lst_entity = dic_fl_group.Item(entity.countitem)
                Else
                    lst_entity = New List(Of DataResluts)
                    dic_fl_group.Add(entity.countitem, lst_entity)
                End If
                lst_entity.Add(entity)
            Next
            '添加非计算书结果 即序号为0的项 添加到“revit属性项”类别下
            If isQDRule Then
                ' Second pass: pid = 0 rows, which, per the comment above, are not
                ' calculation-sheet results.
                sql = "select a.*,b.id as classid from ins_compute_enterprise_result as a,pub_cpt_class as b where a.cptclass=b.typename and a.pid=0 and a.property = '清单'"
            Else
                sql = "select a.*,b.id as classid from ins_compute_enterprise_result as a,pub_cpt_class as b where a.cptclass=b.typename and a.pid=0 and a.property = '定额'"
            End If
            ' ds is rebound by the next query. The first pass's rows have already been copied into
            ' entities.
            ds = Nothing
            g_db.SqlParameters.Clear()
            ' A failure here returns with the first-pass entries still in dicCalculationResult, so
            ' the caller gets partial TJ data and no error.
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                entity = New DataResluts
                ' countitem is fixed before any field is read, and the row's own countitem and
                ' qd_dw columns are not used in this pass. Every pid = 0 row of a class therefore
                ' lands in a single "revit属性项" list.
                entity.countitem = "revit属性项"
                Dim FlId As Integer = 0
                If Not IsDBNull(dr.Item("classid")) Then
                    FlId = dr.Item("classid")
                End If
                If FlId = 0 Then
                    Continue For
                End If
                If Not IsDBNull(dr.Item("floorfrom")) Then
                    entity.floorfrom = dr.Item("floorfrom")
                End If
                If Not IsDBNull(dr.Item("floorto")) Then
                    entity.floorto = dr.Item("floorto")
                End If
                If Not IsDBNull(dr.Item("papername")) Then
                    entity.papername = dr.Item("papername")
                End If
                If Not IsDBNull(dr.Item("cptclass")) Then
                    entity.cptclass = dr.Item("cptclass")
                End If
                entity.fno = 0
                If Not IsDBNull(dr.Item("fid")) Then
                    entity.Gj_id = dr.Item("fid")
                    entity.fid = dr.Item("fid")
                End If
                If Not IsDBNull(dr.Item("name")) Then
                    entity.Gj_name = dr.Item("name")
                End If
                If Not IsDBNull(dr.Item("position")) Then
                    entity.position = dr.Item("position")
                End If
                If Not IsDBNull(dr.Item("formula")) Then
                    entity.formula = dr.Item("formula")
                End If
                If Not IsDBNull(dr.Item("result")) Then
                    If IsNumeric(dr.Item("result")) Then
                        entity.result = dr.Item("result")
                    End If
                End If
                If Not IsDBNull(dr.Item("pfid")) Then
                    entity.pfid = dr.Item("pfid")
                End If
                If Not IsDBNull(dr.Item("orderid")) Then
                    entity.ps_orderid = dr.Item("orderid")
                End If
                If Not IsDBNull(dr.Item("characteristics")) Then
                    entity.remark = dr.Item("characteristics")
                End If
                If Not IsDBNull(dr.Item("TQD")) Then
                    entity.TQD = dr.Item("TQD")
                End If
                If Not IsDBNull(dr.Item("caption")) Then
                    entity.caption = dr.Item("caption")
                End If
                If Not IsDBNull(dr.Item("addstr")) Then
                    entity.addstr = dr.Item("addstr")
                End If
                If Not IsDBNull(dr.Item("guid")) Then
                    entity.gj_guid = dr.Item("guid")
                End If
                '20210330 添加分部分项和项目特征名称 
                If Not IsDBNull(dr.Item("individualName")) Then
                    entity.individualName = dr.Item("individualName")
                End If
                If Not IsDBNull(dr.Item("projectName")) Then
                    entity.projectName = dr.Item("projectName")
                End If
                ' Same grouping as the first pass. Under one class id, the "revit属性项" list sits
                ' beside the first pass's countitem lists.
                If dicCalculationResult.ContainsKey(FlId) Then
                    dic_fl_group = dicCalculationResult.Item(FlId)
                Else
                    dic_fl_group = New Dictionary(Of String, List(Of DataResluts))
                    dicCalculationResult.Add(FlId, dic_fl_group)
                End If
                If dic_fl_group.ContainsKey(entity.countitem) Then
                    lst_entity = dic_fl_group.Item(entity.countitem)
                Else
                    lst_entity = New List(Of DataResluts)
                    dic_fl_group.Add(entity.countitem, lst_entity)
                End If
                lst_entity.Add(entity)
            Next
        End Sub
        ''' <summary>
        ''' Builds rebar entries in two queries. The first maps each rebar class typename to its
        ''' class id and to the count names defined for it. The second reads gj_compute_result,
        ''' splits each row's gjlx into typenames and emits one entity per count name of each
        ''' matched typename, computing result from the row's numeric columns.
        ''' </summary>
        Private Sub GetRebarCalculationResult(ByVal isQDRule As Boolean, ByRef dicCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))))
            Dim sql As String = ""

            Dim pcount As Integer = 0
            Dim ds As DataSet = Nothing
            Dim dicClassName As New Dictionary(Of String, Integer)
            ' Restricts the lookup to classes whose parent type is '钢筋'. It yields one row per
            ' count name, so a class with three count names appears three times.
            sql = "select a.cpttype,b.typename,b.id,c.name from pub_cpt_type as a,pub_cpt_class as b,pub_cpt_count as c where a.cpttype='钢筋' and a.id=b.pid and b.id=c.pid"
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return
            End If
            Dim dic_type_clssNames As New Dictionary(Of String, List(Of String))
            Dim lst_classNames As List(Of String) = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim classtype As String = dr.Item("typename")
                Dim classid As Integer = dr.Item("id")
                ' A typename that appears under several ids keeps the first id read.
                If Not dicClassName.ContainsKey(classtype) Then
                    dicClassName.Add(classtype, classid)
                End If
                Dim name As String = dr.Item("name")
                If dic_type_clssNames.ContainsKey(classtype) Then
                    lst_classNames = dic_type_clssNames.Item(classtype)
                Else
                    lst_classNames = New List(Of String)
                    dic_type_clssNames.Add(classtype, lst_classNames)
                End If
                ' Count names are appended in row order without de-duplication. A name listed
                ' twice for a class therefore produces two entities per result row.
                lst_classNames.Add(name)
            Next
            '获取计算结果
            sql = "select * from gj_compute_result"
            ds = Nothing
            g_db.SqlParameters.Clear()
            ' If the result query fails, the method returns after building only the lookups, and
            ' the shared dictionary is left unchanged by this loader.
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return
            End If
            Dim dic_fl_group As Dictionary(Of String, List(Of DataResluts)) = Nothing
            Dim lst_entity As List(Of DataResluts) = Nothing
            Dim entity As New DataResluts
            ' entity is replaced for every emitted item, so each list element is a distinct
            ' object.
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim gjlx As String = ""
                If Not IsDBNull(dr.Item("gjlx")) Then
                    gjlx = dr.Item("gjlx")
                End If
                ' Rows with an empty or null gjlx cannot be mapped to any class and are skipped.
                If String.IsNullOrWhiteSpace(gjlx) Then
                    Continue For
                End If
                ' gjlx can name several classes joined by "∑". For example, "A∑B" yields "A" and
                ' "B", and the same row is then emitted under each matching class id.
                Dim arr_type() = gjlx.Split("∑")
                If arr_type Is Nothing OrElse arr_type.Length = 0 Then
                    Continue For
                End If
                For Each type In arr_type
                    If String.IsNullOrWhiteSpace(type) Then
                        Continue For
                    End If
                    Dim FlId As Integer = 0
                    ' A typename missing from the '钢筋' lookup leaves FlId at 0 and is skipped.
                    If dicClassName.ContainsKey(type) Then
                        FlId = dicClassName(type)
                    End If
                    If FlId = 0 Then
                        Continue For
                    End If
                    Dim type_type As String = ""
                    If Not IsDBNull(dr.Item("type")) Then
                        ' The "type" column is passed through GetValue, which turns it into a
                        ' number before it is stored in floorfrom and floorto. For example,
                        ' "12.5abc" becomes 12.5.
                        type_type = GetValue(dr.Item("type"))
                    End If
                    Dim value_type As String = ""
                    If Not IsDBNull(dr.Item("type")) Then
                        value_type = GetValue(dr.Item("type"))
                    End If
                    ' gjid, pfid and id default to -1 when their columns are null. This marks them
                    ' apart from real ids in the entity.
                    Dim gjid = -1
                    If Not IsDBNull(dr.Item("fid")) Then
                        gjid = dr.Item("fid")
                    End If
                    Dim gjgz As String = ""
                    If Not IsDBNull(dr.Item("th")) Then
                        gjgz = dr.Item("th")
                    End If
                    Dim gjlc As String = ""
                    If Not IsDBNull(dr.Item("location")) Then
                        gjlc = dr.Item("location")
                    End If
                    Dim gjcc As String = ""
                    If Not IsDBNull(dr.Item("jsj")) Then
                        gjcc = dr.Item("jsj")
                    End If
                    Dim pfid = -1
                    If Not IsDBNull(dr.Item("fid")) Then
                        pfid = dr.Item("fid")
                    End If
                    Dim id = -1
                    If Not IsDBNull(dr.Item("id")) Then
                        id = dr.Item("id")
                    End If
                    Dim featureType As String = ""
                    If Not IsDBNull(dr.Item("featureType")) Then
                        featureType = dr.Item("featureType")
                    End If
                    Dim GjBz As String = ""
                    GjBz = type
                    ' The class-name lookup and this count-name lookup are built from the same
                    ' rows, so a type found in dicClassName is normally found here too.
                    If String.IsNullOrWhiteSpace(GjBz) OrElse dic_type_clssNames.ContainsKey(GjBz) = False Then
                        Continue For
                    End If
                    Dim lst_gjNames As List(Of String) = dic_type_clssNames(GjBz)
                    If lst_gjNames Is Nothing OrElse lst_gjNames.Count = 0 Then
                        Continue For
                    End If
                    Dim th As String = ""
                    If Not IsDBNull(dr.Item("th")) Then
                        th = dr.Item("th")
                    End If
                    ' One entity is produced per count name of the class. Only names handled by
                    ' the Select blocks below receive a computed result; the others keep
                    ' DataResluts' default.
                    For Each gjName As String In lst_gjNames
                        entity = New DataResluts
                        entity.papername = ""
                        entity.fno = 0
                        entity.TQD = ""
                        entity.caption = ""
                        entity.floorfrom = type_type
                        entity.floorto = value_type
                        entity.cptclass = type
                        entity.Gj_id = gjid
                        entity.fid = gjid
                        entity.Gj_name = gjgz
                        entity.position = gjlc
                        entity.formula = gjcc
                        entity.pfid = pfid
                        entity.ps_orderid = id
                        entity.remark = featureType
                        If Not String.IsNullOrWhiteSpace(gjName) Then
                            entity.countitem = gjName
                        End If
                        entity.projectName = ""
                        entity.individualName = ""
                        entity.gj_guid = ""
                        Dim result As Double = 0
                        Select Case GjBz
                            ' For "植筋" and "预埋件", a "个数" item needs a non-blank th and a numeric
                            ' gs. For example, with th containing "两" and gs = 3, result is 6.
                            Case "植筋", "预埋件"
                                Select Case gjName
                                    Case "个数"
                                        If Not String.IsNullOrWhiteSpace(th) AndAlso
                                            Not IsDBNull(dr.Item("gs")) AndAlso
                                           IsNumeric(dr.Item("gs")) Then
                                            ' "一" is tested before "两", so a th containing both
                                            ' characters keeps gs unchanged. A th containing
                                            ' neither also keeps gs unchanged.
                                            If th.Contains("一") Then
                                                entity.result = dr.Item("gs")
                                            ElseIf th.Contains("两") Then
                                                entity.result = CDbl(dr.Item("gs")) * 2
                                            Else
                                                entity.result = dr.Item("gs")
                                            End If
                                        End If
                                End Select
                            ' For "钢筋接头", the count comes from jtgs instead of gs.
                            Case "钢筋接头"
                                Select Case gjName
                                    Case "个数"
                                        If Not IsDBNull(dr.Item("jtgs")) AndAlso
                                           IsNumeric(dr.Item("jtgs")) Then
                                            entity.result = dr.Item("jtgs")
                                        End If
                                End Select
                            Case "措施筋"
                                Select Case gjName
                                    Case "个数"
                                        If Not IsDBNull(dr.Item("gs")) AndAlso
                                           IsNumeric(dr.Item("gs")) Then
                                            entity.result = dr.Item("gs")
                                        End If
                                End Select
                        End Select
                        ' This block applies to every class, and the names it matches differ from
                        ' "个数", so it never overwrites a result set above. Both weight and length
                        ' need numeric values in gs.
                        Select Case gjName
                            Case "重量"
                                If Not IsDBNull(dr.Item("dgzl")) AndAlso
                                           IsNumeric(dr.Item("dgzl")) AndAlso
                                   Not IsDBNull(dr.Item("gs")) AndAlso
                                           IsNumeric(dr.Item("gs")) Then
                                    ' Unit weight times count, divided by 1000. For example, dgzl
                                    ' = 1500 and gs = 4 give 1500 * 4 / 1000 = 6.
                                    entity.result = CDbl(dr.Item("dgzl")) * CDbl(dr.Item("gs")) / 1000.0
                                End If
                            Case "长度"
                                If Not IsDBNull(dr.Item("dgcd")) AndAlso
                                           IsNumeric(dr.Item("dgcd")) AndAlso
                                   Not IsDBNull(dr.Item("gs")) AndAlso
                                           IsNumeric(dr.Item("gs")) Then
                                    ' Unit length times count, with no scaling. For example, dgcd
                                    ' = 2.5 and gs = 4 give 10.
                                    entity.result = CDbl(dr.Item("dgcd")) * CDbl(dr.Item("gs"))
                                End If
                        End Select
                        ' Rebar entries join the same class-id and count-name lists that the TJ
                        ' loader may already have filled.
                        If dicCalculationResult.ContainsKey(FlId) Then
                            dic_fl_group = dicCalculationResult.Item(FlId)
                        Else
                            dic_fl_group = New Dictionary(Of String, List(Of DataResluts))
                            dicCalculationResult.Add(FlId, dic_fl_group)
                        End If
                        If dic_fl_group.ContainsKey(entity.countitem) Then
                            lst_entity = dic_fl_group.Item(entity.countitem)
                        Else
                            lst_entity = New List(Of DataResluts)
                            dic_fl_group.Add(entity.countitem, lst_entity)
                        End If
                        lst_entity.Add(entity)
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Returns the whole string as a Double when it is numeric. Otherwise it returns the first
        ''' number found inside it.
        ''' </summary>
        Private Function GetValue(ByVal str As String) As Double
            If IsNumeric(str) Then
                Return CDbl(str)
            Else
                ' Decimal forms come before integer forms in the alternation, so "B-2.5x" yields
                ' -2.5 rather than -2. A lone "0" is matched last, so "a007b" yields 0, because
                ' "007" matches no earlier branch.
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(str, "(-?[1-9]\d*\.\d+|-?0\.\d+|-?[1-9]\d*|0)")
                ' When nothing matches, the function ends without a Return and VB yields the
                ' Double default of 0.
                If m.Success Then
                    Return CDbl(m.Value)
                End If
            End If
        End Function
        '获取默认清单定额项
        Public Function GetDefaultQDDE() As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
            ' Loads default template rows and groups them by pid, used as the rule id, and then by
            ' countitem. It then links every row to its parent row by matching parent_id against
            ' id across all rows. Returns Nothing when the query fails.
            Dim sql As String = ""
            sql = "select * from sys_zdy_template_detail"


            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") Then
                Return Nothing
            End If
            Dim dic_RuleId_FlId_group As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
            Dim dic_FlId_group As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
            Dim lst_entity As List(Of AutoQDDEData) = Nothing
            Dim lst_all As New List(Of AutoQDDEData)
            Dim entity As AutoQDDEData = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                entity = New AutoQDDEData
                Dim RuleId As Integer = 0
                If Not IsDBNull(dr.Item("pid")) Then
                    RuleId = dr.Item("pid")
                End If
                ' A null or zero pid means the row belongs to no rule, so the row is neither
                ' grouped nor eligible as a parent.
                If RuleId = 0 Then
                    Continue For
                End If
                entity.ruleId = RuleId
                If Not IsDBNull(dr.Item("id")) Then
                    entity.id = dr.Item("id")
                End If
                If Not IsDBNull(dr.Item("parent_id")) Then
                    entity.parent_id = dr.Item("parent_id")
                End If
                If Not IsDBNull(dr.Item("qd_no")) Then
                    entity.qd_no = dr.Item("qd_no")
                End If
                If Not IsDBNull(dr.Item("qd_name")) Then
                    entity.qd_name = dr.Item("qd_name")
                End If
                If Not IsDBNull(dr.Item("qd_dw")) Then
                    entity.qd_dw = dr.Item("qd_dw")
                End If
                If Not IsDBNull(dr.Item("countitem")) Then
                    entity.countitem = dr.Item("countitem")
                End If
                If Not IsDBNull(dr.Item("property")) Then
                    entity.prop = dr.Item("property")
                End If
                If Not IsDBNull(dr.Item("addstr")) Then
                    entity.addstr = dr.Item("addstr")
                End If
                If Not IsDBNull(dr.Item("calcrule")) Then
                    entity.calcrule = dr.Item("calcrule")
                End If
                If Not IsDBNull(dr.Item("express")) Then
                    entity.express = dr.Item("express")
                End If

                ' Grouping mirrors the calculation results: a rule id maps to lists keyed by
                ' countitem, and each row is appended to the list for its key.
                If dic_RuleId_FlId_group.ContainsKey(RuleId) Then
                    dic_FlId_group = dic_RuleId_FlId_group.Item(RuleId)
                Else
                    dic_FlId_group = New Dictionary(Of String, List(Of AutoQDDEData))
                    dic_RuleId_FlId_group.Add(RuleId, dic_FlId_group)
                End If
                If dic_FlId_group.ContainsKey(entity.countitem) Then
                    lst_entity = dic_FlId_group.Item(entity.countitem)
                Else
                    lst_entity = New List(Of AutoQDDEData)
                    dic_FlId_group.Add(entity.countitem, lst_entity)
                End If
                lst_entity.Add(entity)
                ' lst_all holds every grouped row in read order, so parent lookup can search
                ' across all rules and count items.
                lst_all.Add(entity)
            Next

            ' Parent linking runs only after all rows are read, so a parent that comes later in
            ' the table is still found. The nested scan costs rows squared comparisons.
            For Each dd As AutoQDDEData In lst_all
                If Not String.IsNullOrEmpty(dd.parent_id) Then
                    For Each d As AutoQDDEData In lst_all
                        ' The inner loop does not stop at the first match, so when several rows
                        ' share the parent's id, the last one read becomes the parent. A parent_id
                        ' with no matching id leaves parent unset.
                        If d.id = dd.parent_id Then
                            dd.parent = d
                        End If
                    Next
                End If
            Next
            ' The same objects appear in the returned dictionary and in lst_all, so the parent
            ' links set above are visible through the result.
            Return dic_RuleId_FlId_group
        End Function
    End Class
End Namespace
